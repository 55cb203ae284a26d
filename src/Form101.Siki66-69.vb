' Four routines each build one random exercise in multiplying and dividing three monomials with
' fractional coefficients, written in the program's own text markup, and store the problem, a
' rewritten step and the answer in form fields. Each routine picks a variable pair, draws three
' signed fractions, and retries until the reduced value fits below 100 in numerator and
' denominator. It then reduces and formats each term and picks one of four orderings of the same
' product. The divisor term is also formatted as its reciprocal, so the step string shows the
' division turned into a multiplication. Option Strict Off lets the Double result of '/' be stored
' back into Integer variables, and every such division here is exact because the divisor is a
' common factor.
Option Strict Off

Partial Public Class Form101
    Inherits Form

    ''' <summary>
    ''' Terms are a coefficient with sitei, ysitei and the "^" marker, a coefficient with sitei (the
    ''' divisor), and a coefficient with ysitei. The sitei parts cancel, so the answer's variable
    ''' part is ysitei with the "~" marker.
    ''' </summary>
    Public Sub Siki66()
        syoki()
        miti(1) = 1

        ' The fixed instruction means "Calculate the following."; the expression itself goes to
        ' monst0 further down.
        monst(0) = "次の計算をしなさい。"

        ' kx and ky are the numerator and denominator of each coefficient, and kx4/ky4 those of
        ' the answer. ka and m are a working numerator and denominator, l is the common divisor
        ' found and k is the trial divisor.
        Dim kx1, kx2, kx3, kx4, ky1, ky2, ky3, ky4, ka, m, l, k As Integer
        Dim siki1, siki2, siki3 As String
        siki1 = ""
        siki2 = ""
        siki3 = ""
        Dim s1, s11, s2 As String
        s1 = ""
        s11 = ""
        s2 = ""

        Dim sitei, ysitei As String
        sitei = ""
        ysitei = ""

        ' rnd.Next(0, 10) yields 0..9, so each variable set is picked with equal odds.
        Select Case rnd.Next(0, 10)
            Case 0 To 4
                sitei = "x"
                ysitei = "y"
                s1 = "z"

            Case 5 To 9
                sitei = "a"
                ysitei = "b"
                s1 = "c"

        End Select

        ' Each trial draws numerators in -9..-1 or 1..9, with the sign from a 50/50 draw, and
        ' denominators in 1..9. No coefficient and no denominator can be zero, and denominators
        ' start out positive.
        Do
            kx1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kx1 = -1 * kx1
            ky1 = rnd.Next(1, 10)
            kx2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kx2 = -1 * kx2
            ky2 = rnd.Next(1, 10)
            kx3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kx3 = -1 * kx3
            ky3 = rnd.Next(1, 10)
            ' Dividing by kx2/ky2 multiplies by ky2/kx2, so ka/m is (kx1/ky1) ÷ (kx2/ky2) ×
            ' (kx3/ky3) as a single fraction.
            ka = kx1 * kx3 * ky2
            m = ky1 * ky3 * kx2
            l = 1
            ' Trial division keeps the largest k that divides both values. 1000 exceeds the
            ' largest possible magnitude 9*9*9 = 729, so l is the full greatest common divisor. A
            ' negative value gives remainder zero exactly when k divides it, so signs do not
            ' disturb the test.
            For k = 1 To 1000
                If ka Mod k = 0 And m Mod k = 0 Then
                    l = k
                End If
            Next
            ' After dividing by l the fraction is in lowest terms. The loop retries until both
            ' parts are below 100 in magnitude, so 729/1 (from 9, 1, 9 over 1, 9, 1) would be
            ' rejected.
            ka = ka / l
            m = m / l
        Loop Until Math.Abs(ka) < 100 And Math.Abs(m) < 100

        ' Each term is reduced on its own. Trial divisors 1..10 cover every common factor of
        ' values of magnitude at most 9, so -6/4 finds l = 2 and becomes -3/2.
        ka = kx1
        m = ky1
        l = 1
        For k = 1 To 10
            If ka Mod k = 0 And m Mod k = 0 Then
                l = k
            End If
        Next
        kx1 = ka / l
        ky1 = m / l

        ' A denominator of 1 means an integer coefficient. A negative one is wrapped in
        ' parentheses, -1 shows only a minus sign and 1 shows no digit, so -3 with x and y gives
        ' "(-3xy^)".
        If ky1 = 1 Then
            Select Case kx1
                Case Is < -1
                    siki1 = "(" & kx1.ToString & sitei & ysitei & "^)"
                Case -1
                    siki1 = "(-" & sitei & ysitei & "^)"
                Case 1
                    siki1 = sitei & ysitei & "^"
                Case Is > 1
                    siki1 = kx1.ToString & sitei & ysitei & "^"
            End Select
        Else
            ' Otherwise the coefficient is written as "#numerator/denominator#" from the absolute
            ' numerator, and a negative term is enclosed between "Í-" and "Ì". For example, -3/2
            ' gives "Í-#3/2#xy^Ì".
            If kx1 < 0 Then
                siki1 = "Í-#" & Math.Abs(kx1).ToString & "/" & ky1.ToString & "#" & sitei & ysitei & "^" & "Ì"
            Else
                siki1 = "#" & Math.Abs(kx1).ToString & "/" & ky1.ToString & "#" & sitei & ysitei & "^"
            End If
        End If

        ka = kx2
        m = ky2
        l = 1
        For k = 1 To 10
            If ka Mod k = 0 And m Mod k = 0 Then
                l = k
            End If
        Next

        kx2 = ka / l
        ky2 = m / l
        If ky2 = 1 Then
            Select Case kx2
                Case Is < -1
                    siki2 = "(" & kx2.ToString & sitei & ")"
                Case -1
                    siki2 = "(-" & sitei & ")"
                Case 1
                    siki2 = sitei
                Case Is > 1
                    siki2 = kx2.ToString & sitei
            End Select
        Else
            If kx2 < 0 Then
                siki2 = "Í-#" & Math.Abs(kx2).ToString & "/" & ky2.ToString & "#" & sitei & "Ì"
            Else
                siki2 = "#" & Math.Abs(kx2).ToString & "/" & ky2.ToString & "#" & sitei

            End If
        End If

        ' s11 is the reciprocal of the divisor siki2, with the variable moved under the bar. 3/2
        ' with x becomes "#2/3x#", and the integer -4 becomes "Í-#1/4x#Ì".
        If ky2 = 1 Then
            Select Case kx2
                Case Is < -1
                    s11 = "Í-#1/" & (-1 * kx2).ToString & sitei & "#Ì"
                Case -1
                    s11 = "Í-#1/" & sitei & "#Ì"
                Case 1
                    s11 = "#1/" & sitei & "#"
                Case Is > 1
                    s11 = "#1/" & kx2.ToString & sitei & "#"
            End Select
        Else
            If kx2 < 0 Then
                s11 = "Í-#" & (ky2).ToString & "/" & Math.Abs(kx2).ToString & sitei & "#Ì"
                ' The general form is built first and replaced when the numerator's magnitude is
                ' 1, so that no "1" digit sits beside the variable. For example, -1/5 gives
                ' "Í-#5/x#Ì".
                If Math.Abs(kx2) = 1 Then
                    s11 = "Í-#" & (ky2).ToString & "/" & sitei & "#Ì"
                End If
            Else
                s11 = "#" & (ky2).ToString & "/" & Math.Abs(kx2).ToString & sitei & "#"
                If Math.Abs(kx2) = 1 Then
                    s11 = "#" & (ky2).ToString & "/" & sitei & "#"
                End If
            End If
        End If

        ka = kx3
        m = ky3
        l = 1
        For k = 1 To 10
            If ka Mod k = 0 And m Mod k = 0 Then
                l = k
            End If
        Next
        kx3 = ka / l
        ky3 = m / l

        ' The third term uses ysitei with the same integer and fraction formatting as the first
        ' two.
        If ky3 = 1 Then
            Select Case kx3
                Case Is < -1
                    s2 = "(" & kx3.ToString & ysitei & ")"
                Case -1
                    s2 = "(-" & ysitei & ")"
                Case 1
                    s2 = ysitei
                Case Is > 1
                    s2 = kx3.ToString & ysitei
            End Select
        Else
            If kx3 < 0 Then
                s2 = "Í-#" & Math.Abs(kx3).ToString & "/" & ky3.ToString & "#" & ysitei & "Ì"
            Else
                s2 = "#" & Math.Abs(kx3).ToString & "/" & ky3.ToString & "#" & ysitei
            End If
        End If

        ' All four orderings evaluate to siki1 × s2 ÷ siki2, so the answer below does not depend
        ' on the pick. stkota0 keeps the same order with "÷ siki2" replaced by "× s11".
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = siki1 & "÷" & siki2 & "×" & s2
                stkota0 = siki1 & "×" & s11 & "×" & s2
            Case 1
                monst0 = siki1 & "×" & s2 & "÷" & siki2
                stkota0 = siki1 & "×" & s2 & "×" & s11
            Case 2
                monst0 = s2 & "÷" & siki2 & "×" & siki1
                stkota0 = s2 & "×" & s11 & "×" & siki1
            Case 3
                monst0 = s2 & "×" & siki1 & "÷" & siki2
                stkota0 = s2 & "×" & siki1 & "×" & s11
        End Select

        ' The answer is recomputed from the reduced terms. Its value equals the fraction accepted
        ' by the retry loop, so both reduced parts are again below 100. A negative sign on m is
        ' moved to ka so the denominator is positive for the formatting below.
        ka = kx1 * kx3 * ky2
        m = ky1 * ky3 * kx2
        If m < 0 Then
            ka = -1 * ka
            m = -1 * m
        End If
        l = 1
        ' Worked example: terms -3/2, 3/2 and 5 give ka = -3*5*2 = -30 and m = 2*1*3 = 6. That
        ' makes l = 6, so kx4 = -5 and ky4 = 1.
        For k = 1 To 1000
            If ka Mod k = 0 And m Mod k = 0 Then
                l = k
            End If
        Next
        kx4 = ka / l
        ky4 = m / l
        ' For the answer coefficient, 1 is omitted and -1 becomes a lone "-". Negative integers
        ' get no parentheses, and a negative fraction is written "-#a/b#" without the Í/Ì markers.
        If ky4 = 1 Then
            Select Case kx4
                Case Is < -1
                    siki3 = kx4.ToString
                Case -1
                    siki3 = "-"
                Case 1
                    siki3 = ""
                Case Is > 1
                    siki3 = kx4.ToString
            End Select
        Else
            If kx4 < 0 Then
                siki3 = "-#" & Math.Abs(kx4).ToString & "/" & ky4.ToString & "#"
            Else
                siki3 = "#" & Math.Abs(kx4).ToString & "/" & ky4.ToString & "#"
            End If
        End If

        ' With the example above, the answer text is "-5y~". The same text is copied into stkota1,
        ' and stkota2 is set empty.
        mkota0 = siki3 & ysitei & "~"

        stkota1 = mkota0

        stkota2 = ""
    End Sub

    ''' <summary>
    ''' This is the same generation and checks as Siki66 with different variable parts. The terms
    ''' are sitei ysitei with "~", the divisor sitei ysitei, and sitei, so the answer's variable
    ''' part is sitei ysitei with "^".
    ''' </summary>
    Public Sub Siki67()
        Call syoki()
        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        Dim kx1, kx2, kx3, kx4, ky1, ky2, ky3, ky4, ka, m, l, k As Integer
        Dim siki1, siki2, siki3 As String
        siki1 = ""
        siki2 = ""
        siki3 = ""
        Dim s1, s11, s2 As String
        s1 = ""
        s11 = ""
        s2 = ""

        Dim sitei, ysitei As String
        sitei = ""
        ysitei = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 4
                sitei = "x"
                ysitei = "y"
                s1 = "z"

            Case 5 To 9
                sitei = "a"
                ysitei = "b"
                s1 = "c"

        End Select

        Do
            kx1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kx1 = -1 * kx1
            ky1 = rnd.Next(1, 10)
            kx2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kx2 = -1 * kx2
            ky2 = rnd.Next(1, 10)
            kx3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kx3 = -1 * kx3
            ky3 = rnd.Next(1, 10)
            ' As in Siki66, siki2 is the divisor, so ky2 joins the numerator and kx2 the
            ' denominator.
            ka = kx1 * kx3 * ky2
            m = ky1 * ky3 * kx2
            l = 1
            For k = 1 To 1000
                If ka Mod k = 0 And m Mod k = 0 Then
                    l = k
                End If
            Next
            ka = ka / l
            m = m / l
        Loop Until Math.Abs(ka) < 100 And Math.Abs(m) < 100

        ka = kx1
        m = ky1
        l = 1
        For k = 1 To 10
            If ka Mod k = 0 And m Mod k = 0 Then
                l = k
            End If
        Next
        kx1 = ka / l
        ky1 = m / l

        If ky1 = 1 Then
            Select Case kx1
                Case Is < -1
                    ' The integer forms carry the "~" marker: kx1 = 2 gives "2xy~", and kx1 = -2
                    ' gives "(-2xy~)".
                    siki1 = "(" & kx1.ToString & sitei & ysitei & "~)"
                Case -1
                    siki1 = "(-" & sitei & ysitei & "~)"
                Case 1
                    siki1 = sitei & ysitei & "~"
                Case Is > 1
                    siki1 = kx1.ToString & sitei & ysitei & "~"
            End Select
        Else
            If kx1 < 0 Then
                siki1 = "Í-#" & Math.Abs(kx1).ToString & "/" & ky1.ToString & "#" & sitei & ysitei & "~" & "Ì"
            Else
                siki1 = "#" & Math.Abs(kx1).ToString & "/" & ky1.ToString & "#" & sitei & ysitei & "~"
            End If
        End If

        ka = kx2
        m = ky2
        l = 1
        For k = 1 To 10
            If ka Mod k = 0 And m Mod k = 0 Then
                l = k
            End If
        Next

        kx2 = ka / l
        ky2 = m / l
        If ky2 = 1 Then
            Select Case kx2
                Case Is < -1
                    siki2 = "(" & kx2.ToString & sitei & ysitei & ")"
                Case -1
                    siki2 = "(-" & sitei & ysitei & ")"
                Case 1
                    siki2 = sitei & ysitei
                Case Is > 1
                    siki2 = kx2.ToString & sitei & ysitei
            End Select
        Else
            If kx2 < 0 Then
                siki2 = "Í-#" & Math.Abs(kx2).ToString & "/" & ky2.ToString & "#" & sitei & ysitei & "Ì"
            Else
                siki2 = "#" & Math.Abs(kx2).ToString & "/" & ky2.ToString & "#" & sitei & ysitei
            End If
        End If

        ' The reciprocal now carries both variables below the bar, so 3/4 with a and b gives
        ' "#4/3ab#".
        If ky2 = 1 Then
            Select Case kx2
                Case Is < -1
                    s11 = "Í-#1/" & (-1 * kx2).ToString & sitei & ysitei & "#Ì"
                Case -1
                    s11 = "Í-#1/" & sitei & ysitei & "#Ì"
                Case 1
                    s11 = "#1/" & sitei & ysitei & "#"
                Case Is > 1
                    s11 = "#1/" & kx2.ToString & sitei & ysitei & "#"
            End Select
        Else
            If kx2 < 0 Then
                s11 = "Í-#" & (ky2).ToString & "/" & Math.Abs(kx2).ToString & sitei & ysitei & "#Ì"
                If Math.Abs(kx2) = 1 Then
                    s11 = "Í-#" & (ky2).ToString & "/" & sitei & ysitei & "#Ì"
                End If
            Else
                s11 = "#" & (ky2).ToString & "/" & Math.Abs(kx2).ToString & sitei & ysitei & "#"
                If Math.Abs(kx2) = 1 Then
                    s11 = "#" & (ky2).ToString & "/" & sitei & ysitei & "#"
                End If
            End If
        End If

        ka = kx3
        m = ky3
        l = 1
        For k = 1 To 10
            If ka Mod k = 0 And m Mod k = 0 Then
                l = k
            End If
        Next
        kx3 = ka / l
        ky3 = m / l

        ' Unlike Siki66, the third term here is built from sitei, not ysitei.
        If ky3 = 1 Then
            Select Case kx3
                Case Is < -1
                    s2 = "(" & kx3.ToString & sitei & ")"
                Case -1
                    s2 = "(-" & sitei & ")"
                Case 1
                    s2 = sitei
                Case Is > 1
                    s2 = kx3.ToString & sitei
            End Select
        Else
            If kx3 < 0 Then
                s2 = "Í-#" & Math.Abs(kx3).ToString & "/" & ky3.ToString & "#" & sitei & "Ì"
            Else
                s2 = "#" & Math.Abs(kx3).ToString & "/" & ky3.ToString & "#" & sitei
            End If
        End If

        ' The orderings mirror Siki66, and stkota0 swaps "÷ siki2" for "× s11".
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = siki1 & "÷" & siki2 & "×" & s2
                stkota0 = siki1 & "×" & s11 & "×" & s2
            Case 1
                monst0 = siki1 & "×" & s2 & "÷" & siki2
                stkota0 = siki1 & "×" & s2 & "×" & s11
            Case 2
                monst0 = s2 & "÷" & siki2 & "×" & siki1
                stkota0 = s2 & "×" & s11 & "×" & siki1
            Case 3
                monst0 = s2 & "×" & siki1 & "÷" & siki2
                stkota0 = s2 & "×" & siki1 & "×" & s11
        End Select

        ' Worked example: terms 2/3, -4 and 3/2 give ka = 2*3*1 = 6 and m = 3*2*(-4) = -24. The
        ' sign moves to give -6/24, then l = 6 leaves -1/4, written "-#1/4#".
        ka = kx1 * kx3 * ky2
        m = ky1 * ky3 * kx2
        If m < 0 Then
            ka = -1 * ka
            m = -1 * m
        End If
        l = 1
        For k = 1 To 1000
            If ka Mod k = 0 And m Mod k = 0 Then
                l = k
            End If
        Next
        kx4 = ka / l
        ky4 = m / l
        If ky4 = 1 Then
            Select Case kx4
                Case Is < -1
                    siki3 = kx4.ToString
                Case -1
                    siki3 = "-"
                Case 1
                    siki3 = ""
                Case Is > 1
                    siki3 = kx4.ToString
            End Select
        Else
            If kx4 < 0 Then
                siki3 = "-#" & Math.Abs(kx4).ToString & "/" & ky4.ToString & "#"
            Else
                siki3 = "#" & Math.Abs(kx4).ToString & "/" & ky4.ToString & "#"
            End If
        End If

        ' With the example above, the answer text is "-#1/4#xy^".
        mkota0 = siki3 & sitei & ysitei & "^"

        stkota1 = mkota0

        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Here the third term s2 is the divisor, and the product is siki1 × siki2 ÷ s2. The retry test
    ''' therefore uses kx1*kx2*ky3 over ky1*ky2*kx3, and the answer's variable part is sitei
    ''' followed by ysitei.
    ''' </summary>
    Public Sub Siki68()
        syoki()
        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        Dim kx1, kx2, kx3, kx4, ky1, ky2, ky3, ky4, ka, m, l, k As Integer
        Dim siki1, siki2, siki3 As String
        siki1 = ""
        siki2 = ""
        siki3 = ""
        ' s22 holds the reciprocal of s2, the role s11 plays in the other routines.
        Dim s1, s2, s22 As String
        s1 = ""
        s2 = ""
        s22 = ""

        Dim sitei, ysitei As String
        sitei = ""
        ysitei = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 4
                sitei = "x"
                ysitei = "y"
                s1 = "z"

            Case 5 To 9
                sitei = "a"
                ysitei = "b"
                s1 = "c"

        End Select

        Do
            kx1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kx1 = -1 * kx1
            ky1 = rnd.Next(1, 10)
            kx2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kx2 = -1 * kx2
            ky2 = rnd.Next(1, 10)
            kx3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kx3 = -1 * kx3
            ky3 = rnd.Next(1, 10)
            ka = kx1 * kx2 * ky3
            m = ky1 * ky2 * kx3
            l = 1
            For k = 1 To 1000
                If ka Mod k = 0 And m Mod k = 0 Then
                    l = k
                End If
            Next
            ka = ka / l
            m = m / l
        Loop Until Math.Abs(ka) < 100 And Math.Abs(m) < 100

        ka = kx1
        m = ky1
        l = 1
        For k = 1 To 10
            If ka Mod k = 0 And m Mod k = 0 Then
                l = k
            End If
        Next
        kx1 = ka / l
        ky1 = m / l

        If ky1 = 1 Then
            Select Case kx1
                Case Is < -1
                    ' The first term puts the "^" marker between the two variables, so kx1 = 5
                    ' gives "5x^y" and kx1 = -5 gives "(-5x^y)".
                    siki1 = "(" & kx1.ToString & sitei & "^" & ysitei & ")"
                Case -1
                    siki1 = "(-" & sitei & "^" & ysitei & ")"
                Case 1
                    siki1 = sitei & "^" & ysitei
                Case Is > 1
                    siki1 = kx1.ToString & sitei & "^" & ysitei
            End Select
        Else
            If kx1 < 0 Then
                siki1 = "Í-#" & Math.Abs(kx1).ToString & "/" & ky1.ToString & "#" & sitei & "^" & ysitei & "Ì"
            Else
                siki1 = "#" & Math.Abs(kx1).ToString & "/" & ky1.ToString & "#" & sitei & "^" & ysitei
            End If
        End If

        ka = kx2
        m = ky2
        l = 1
        For k = 1 To 10
            If ka Mod k = 0 And m Mod k = 0 Then
                l = k
            End If
        Next

        kx2 = ka / l
        ky2 = m / l
        If ky2 = 1 Then
            Select Case kx2
                Case Is < -1
                    ' siki2 here is a multiplier built from ysitei alone, not the divisor.
                    siki2 = "(" & kx2.ToString & ysitei & ")"
                Case -1
                    siki2 = "(-" & ysitei & ")"
                Case 1
                    siki2 = ysitei
                Case Is > 1
                    siki2 = kx2.ToString & ysitei
            End Select
        Else
            If kx2 < 0 Then
                siki2 = "Í-#" & Math.Abs(kx2).ToString & "/" & ky2.ToString & "#" & ysitei & "Ì"
            Else
                siki2 = "#" & Math.Abs(kx2).ToString & "/" & ky2.ToString & "#" & ysitei
            End If
        End If

        ka = kx3
        m = ky3
        l = 1
        For k = 1 To 10
            If ka Mod k = 0 And m Mod k = 0 Then
                l = k
            End If
        Next
        kx3 = ka / l
        ky3 = m / l

        If ky3 = 1 Then
            Select Case kx3
                Case Is < -1
                    ' s2 carries both variables and is the term divided by.
                    s2 = "(" & kx3.ToString & sitei & ysitei & ")"
                Case -1
                    s2 = "(-" & sitei & ysitei & ")"
                Case 1
                    s2 = sitei & ysitei
                Case Is > 1
                    s2 = kx3.ToString & sitei & ysitei
            End Select
        Else
            If kx3 < 0 Then
                s2 = "Í-#" & Math.Abs(kx3).ToString & "/" & ky3.ToString & "#" & sitei & ysitei & "Ì"
            Else
                s2 = "#" & Math.Abs(kx3).ToString & "/" & ky3.ToString & "#" & sitei & ysitei
            End If
        End If

        ' This is the reciprocal of s2 with both variables under the bar. kx3 = -2 with ky3 = 1
        ' gives "Í-#1/2xy#Ì", and 1/3 gives "#3/xy#".
        If ky3 = 1 Then
            Select Case kx3
                Case Is < -1
                    s22 = "Í-#1/" & (-1 * kx3).ToString & sitei & ysitei & "#Ì"
                Case -1
                    s22 = "Í-#1/" & sitei & ysitei & "#Ì"
                Case 1
                    s22 = "#1/" & sitei & ysitei & "#"
                Case Is > 1
                    s22 = "#1/" & kx3.ToString & sitei & ysitei & "#"
            End Select
        Else
            If kx3 < 0 Then
                s22 = "Í-#" & ky3.ToString & "/" & Math.Abs(kx3).ToString & sitei & ysitei & "#Ì"
                If Math.Abs(kx3) = 1 Then
                    s22 = "Í-#" & ky3.ToString & "/" & sitei & ysitei & "#Ì"
                End If
            Else
                s22 = "#" & ky3.ToString & "/" & Math.Abs(kx3).ToString & sitei & ysitei & "#"
                If Math.Abs(kx3) = 1 Then
                    s22 = "#" & ky3.ToString & "/" & sitei & ysitei & "#"
                End If
            End If
        End If


        ' Each ordering divides by s2 once and multiplies by siki1 and siki2, so every pick has
        ' the same value. stkota0 replaces "÷ s2" with "× s22".
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = siki1 & "÷" & s2 & "×" & siki2
                stkota0 = siki1 & "×" & s22 & "×" & siki2
            Case 1
                monst0 = siki1 & "×" & siki2 & "÷" & s2
                stkota0 = siki1 & "×" & siki2 & "×" & s22
            Case 2
                monst0 = siki2 & "÷" & s2 & "×" & siki1
                stkota0 = siki2 & "×" & s22 & "×" & siki1
            Case 3
                monst0 = siki2 & "×" & siki1 & "÷" & s2
                stkota0 = siki2 & "×" & siki1 & "×" & s22
        End Select

        ' Worked example: terms 4, 3 and 6 (all over 1) give ka = 4*3*1 = 12 and m = 1*1*6 = 6.
        ' That makes l = 6 and leaves 2/1.
        ka = kx1 * kx2 * ky3
        m = ky1 * ky2 * kx3
        If m < 0 Then
            ka = -1 * ka
            m = -1 * m
        End If
        l = 1
        For k = 1 To 1000
            If ka Mod k = 0 And m Mod k = 0 Then
                l = k
            End If
        Next
        kx4 = ka / l
        ky4 = m / l
        If ky4 = 1 Then
            Select Case kx4
                Case Is < -1
                    siki3 = kx4.ToString
                Case -1
                    siki3 = "-"
                Case 1
                    siki3 = ""
                Case Is > 1
                    siki3 = kx4.ToString
            End Select
        Else
            If kx4 < 0 Then
                siki3 = "-#" & Math.Abs(kx4).ToString & "/" & ky4.ToString & "#"
            Else
                siki3 = "#" & Math.Abs(kx4).ToString & "/" & ky4.ToString & "#"
            End If
        End If

        ' There is no marker on the answer, so the example above yields "2xy".
        mkota0 = siki3 & sitei & ysitei

        stkota1 = mkota0

        stkota2 = ""
    End Sub

    ''' <summary>
    ''' This has the same structure as Siki66, but the first term is sitei ysitei without a marker.
    ''' The answer's variable part is therefore ysitei with "^" instead of "~".
    ''' </summary>
    Public Sub Siki69()
        Call syoki()
        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        Dim kx1, kx2, kx3, kx4, ky1, ky2, ky3, ky4, ka, m, l, k As Integer
        Dim siki1, siki2, siki3 As String
        siki1 = ""
        siki2 = ""
        siki3 = ""
        Dim s1, s11, s2 As String
        s1 = ""
        s11 = ""
        s2 = ""

        Dim sitei, ysitei As String
        sitei = ""
        ysitei = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 4
                sitei = "x"
                ysitei = "y"
                s1 = "z"

            Case 5 To 9
                sitei = "a"
                ysitei = "b"
                s1 = "c"

        End Select

        Do
            kx1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kx1 = -1 * kx1
            ky1 = rnd.Next(1, 10)
            kx2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kx2 = -1 * kx2
            ky2 = rnd.Next(1, 10)
            kx3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kx3 = -1 * kx3
            ky3 = rnd.Next(1, 10)
            ka = kx1 * kx3 * ky2
            m = ky1 * ky3 * kx2
            l = 1
            For k = 1 To 1000
                If ka Mod k = 0 And m Mod k = 0 Then
                    l = k
                End If
            Next
            ka = ka / l
            m = m / l
        Loop Until Math.Abs(ka) < 100 And Math.Abs(m) < 100

        ka = kx1
        m = ky1
        l = 1
        For k = 1 To 10
            If ka Mod k = 0 And m Mod k = 0 Then
                l = k
            End If
        Next
        kx1 = ka / l
        ky1 = m / l

        ' kx1 = -1 gives "(-xy)", and kx1 = 1 gives plain "xy".
        If ky1 = 1 Then
            Select Case kx1
                Case Is < -1
                    siki1 = "(" & kx1.ToString & sitei & ysitei & ")"
                Case -1
                    siki1 = "(-" & sitei & ysitei & ")"
                Case 1
                    siki1 = sitei & ysitei
                Case Is > 1
                    siki1 = kx1.ToString & sitei & ysitei
            End Select
        Else
            If kx1 < 0 Then
                siki1 = "Í-#" & Math.Abs(kx1).ToString & "/" & ky1.ToString & "#" & sitei & ysitei & "Ì"
            Else
                siki1 = "#" & Math.Abs(kx1).ToString & "/" & ky1.ToString & "#" & sitei & ysitei
            End If
        End If

        ka = kx2
        m = ky2
        l = 1
        For k = 1 To 10
            If ka Mod k = 0 And m Mod k = 0 Then
                l = k
            End If
        Next

        kx2 = ka / l
        ky2 = m / l
        If ky2 = 1 Then
            Select Case kx2
                Case Is < -1
                    siki2 = "(" & kx2.ToString & sitei & ")"
                Case -1
                    siki2 = "(-" & sitei & ")"
                Case 1
                    siki2 = sitei
                Case Is > 1
                    siki2 = kx2.ToString & sitei
            End Select
        Else
            If kx2 < 0 Then
                siki2 = "Í-#" & Math.Abs(kx2).ToString & "/" & ky2.ToString & "#" & sitei & "Ì"
            Else
                siki2 = "#" & Math.Abs(kx2).ToString & "/" & ky2.ToString & "#" & sitei
            End If
        End If

        ' The reciprocal of siki2 has only sitei under the bar, so 3/2 gives "#2/3x#".
        If ky2 = 1 Then
            Select Case kx2
                Case Is < -1
                    s11 = "Í-#1/" & (-1 * kx2).ToString & sitei & "#Ì"
                Case -1
                    s11 = "Í-#1/" & sitei & "#Ì"
                Case 1
                    s11 = "#1/" & sitei & "#"
                Case Is > 1
                    s11 = "#1/" & kx2.ToString & sitei & "#"
            End Select
        Else
            If kx2 < 0 Then
                s11 = "Í-#" & (ky2).ToString & "/" & Math.Abs(kx2).ToString & sitei & "#Ì"
                If Math.Abs(kx2) = 1 Then
                    s11 = "Í-#" & (ky2).ToString & "/" & sitei & "#Ì"
                End If
            Else
                s11 = "#" & (ky2).ToString & "/" & Math.Abs(kx2).ToString & sitei & "#"
                If Math.Abs(kx2) = 1 Then
                    s11 = "#" & (ky2).ToString & "/" & sitei & "#"
                End If
            End If
        End If


        ka = kx3
        m = ky3
        l = 1
        For k = 1 To 10
            If ka Mod k = 0 And m Mod k = 0 Then
                l = k
            End If
        Next
        kx3 = ka / l
        ky3 = m / l

        ' The third term is built from ysitei alone.
        If ky3 = 1 Then
            Select Case kx3
                Case Is < -1
                    s2 = "(" & kx3.ToString & ysitei & ")"
                Case -1
                    s2 = "(-" & ysitei & ")"
                Case 1
                    s2 = ysitei
                Case Is > 1
                    s2 = kx3.ToString & ysitei
            End Select
        Else
            If kx3 < 0 Then
                s2 = "Í-#" & Math.Abs(kx3).ToString & "/" & ky3.ToString & "#" & ysitei & "Ì"
            Else
                s2 = "#" & Math.Abs(kx3).ToString & "/" & ky3.ToString & "#" & ysitei
            End If
        End If

        ' The orderings mirror Siki66, so the answer is siki1 × s2 ÷ siki2 whichever is chosen.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = siki1 & "÷" & siki2 & "×" & s2
                stkota0 = siki1 & "×" & s11 & "×" & s2
            Case 1
                monst0 = siki1 & "×" & s2 & "÷" & siki2
                stkota0 = siki1 & "×" & s2 & "×" & s11
            Case 2
                monst0 = s2 & "÷" & siki2 & "×" & siki1
                stkota0 = s2 & "×" & s11 & "×" & siki1
            Case 3
                monst0 = s2 & "×" & siki1 & "÷" & siki2
                stkota0 = s2 & "×" & siki1 & "×" & s11
        End Select

        ' Worked example: terms -2/3, -4/9 and 6 give ka = -2*6*9 = -108 and m = 3*1*(-4) = -12.
        ' Negating both gives 108/12, and l = 12 leaves 9/1.
        ka = kx1 * kx3 * ky2
        m = ky1 * ky3 * kx2
        If m < 0 Then
            ka = -1 * ka
            m = -1 * m
        End If
        l = 1
        For k = 1 To 1000
            If ka Mod k = 0 And m Mod k = 0 Then
                l = k
            End If
        Next
        kx4 = ka / l
        ky4 = m / l
        If ky4 = 1 Then
            Select Case kx4
                Case Is < -1
                    siki3 = kx4.ToString
                Case -1
                    siki3 = "-"
                Case 1
                    siki3 = ""
                Case Is > 1
                    siki3 = kx4.ToString
            End Select
        Else
            If kx4 < 0 Then
                siki3 = "-#" & Math.Abs(kx4).ToString & "/" & ky4.ToString & "#"
            Else
                siki3 = "#" & Math.Abs(kx4).ToString & "/" & ky4.ToString & "#"
            End If
        End If

        ' With the example above, the answer text is "9y^".
        mkota0 = siki3 & ysitei & "^"

        stkota1 = mkota0

        stkota2 = ""
    End Sub
End Class
