' Generates random practice items in which one monomial is divided by two others. Each Siki
' routine builds the question, a worked step and the answer as display strings. Every routine
' calls syoki, sets miti(1) and the prompt in monst(0), and then writes four values: monst0 holds
' the expression, stkota0 the division rewritten as multiplication by reciprocals, and mkota0 the
' answer, which is copied into stkota1 while stkota2 is cleared. Coefficients come from the shared
' rnd and are redrawn until a size limit of under 100 holds. A coin flip picks the order of the
' two divisors, and the working line follows that same order. Siki76 uses integer coefficients,
' while Siki77 to Siki79 use fractions reduced by searching for the largest common divisor.
Partial Public Class Form101
    Inherits Form

    ''' <summary>
    ''' Builds the item from integer coefficients a, b and c. The answer string keeps only sIJI
    ''' after the coefficient, and that coefficient is a³/(b·c).
    ''' </summary>
    Sub Siki76()
        '文字式
        Call syoki()
        miti(1) = 1
        '問題文の表示
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim sEIJI0 As String = ""
        Dim sEIJI1 As String = ""
        Dim sIJI As String = ""
        Dim EIJI1 As String = ""
        Dim EIJI2 As String = ""
        Dim sEIJI2 As String = ""
        Dim sEIJI3 As String = ""
        Dim sEIJI4 As String = ""
        Dim sEIJI5 As String = ""
        Dim sEIJI6 As String = ""
        Dim sEIJI8 As String = ""
        Dim sEIJI9 As String = ""
        Dim sEIJI10 As String = ""

        ' 文字選択
        Select Case rnd.Next(0, 9)
            Case 0, 1, 2, 3, 4, 5, 6, 7
                sIJI = "x"
                EIJI1 = "y"
                EIJI2 = "z"
            Case 8
                sIJI = "a"
                EIJI1 = "b"
                EIJI2 = "c"
        End Select

        ' Redraws until b·c divides a³, so the answer coefficient is an integer, and until that
        ' quotient is under 100 in magnitude. For example, a = 6, b = -3, c = 8 gives 216 / -24 =
        ' -9 and is accepted. None of a, b, c can be 0, so the Mod divisor is never zero.
        Do
            ' a
            a = rnd.Next(1, 100)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            ' b
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            ' c
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
        Loop Until a * a * a Mod (b * c) = 0 And Math.Abs((a * a * a) / b / c) < 100

        ' a is never 0, so the four arms cover every value. A coefficient of ±1 is written as a
        ' bare sign or left out, and negative coefficients are parenthesized. sEIJI4 spells the
        ' cube of a out as three factors for the working line.
        Select Case a
            Case Is < -1
                sEIJI0 = "(" & a.ToString & sIJI & EIJI1 & ")~"
                sEIJI4 = "(" & a.ToString & ")×(" & a.ToString & ")×(" & a.ToString & ")×" & sIJI & "~" & EIJI1 & "~"
            Case -1
                sEIJI0 = "(-" & sIJI & EIJI1 & ")~"
                sEIJI4 = "(-1)×(-1)×(-1)×" & sIJI & "~" & EIJI1 & "~"
            Case 1
                sEIJI0 = "(" & sIJI & EIJI1 & ")~"
                sEIJI4 = sIJI & "~" & EIJI1 & "~"
            Case Is > 1
                sEIJI0 = "(" & a.ToString & sIJI & EIJI1 & ")~"
                sEIJI4 = a.ToString & "×" & a.ToString & "×" & a.ToString & "×" & sIJI & "~" & EIJI1 & "~"
        End Select

        Select Case b
            Case Is < -1
                sEIJI1 = "(" & b.ToString & sIJI & EIJI1 & "^)"
            Case -1
                sEIJI1 = "(-" & sIJI & EIJI1 & "^)"
            Case 1
                sEIJI1 = sIJI & EIJI1 & "^"
            Case Is > 1
                sEIJI1 = b.ToString & sIJI & EIJI1 & "^"
        End Select
        Select Case c
            Case Is < -1
                sEIJI3 = "(" & c.ToString & sIJI & EIJI1 & ")"
            Case -1
                sEIJI3 = "(-" & sIJI & EIJI1 & ")"
            Case 1
                sEIJI3 = sIJI & EIJI1
            Case Is > 1
                sEIJI3 = c.ToString & sIJI & EIJI1
        End Select

        ' These are the reciprocals of the divisors for the working line. 1/|b| sits between #
        ' markers, and a negative value gets a leading minus inside the Í…Ì pair. When |b| = 1,
        ' only the letters form the denominator.
        Select Case b
            Case Is < -1
                sEIJI8 = "Í-#1/" & (-1 * b).ToString & sIJI & EIJI1 & "^#Ì"
            Case -1
                sEIJI8 = "Í-#1/" & sIJI & EIJI1 & "^#Ì"
            Case 1
                sEIJI8 = "#1/" & sIJI & EIJI1 & "^#"
            Case Is > 1
                sEIJI8 = "#1/" & b.ToString & sIJI & EIJI1 & "^#"
        End Select

        Select Case c
            Case Is < -1
                sEIJI10 = "Í-#1/" & (-1 * c).ToString & sIJI & EIJI1 & "#Ì"
            Case -1
                sEIJI10 = "Í-#1/" & sIJI & EIJI1 & "#Ì"
            Case 1
                sEIJI10 = "#1/" & sIJI & EIJI1 & "#"
            Case Is > 1
                sEIJI10 = "#1/" & c.ToString & sIJI & EIJI1 & "#"
        End Select

        ' The working line lists the reciprocals in the same order as the divisors in the
        ' question, so each factor matches a divisor.
        If rnd.Next(0, 2) < 1 Then
            monst0 = sEIJI0 & "÷" & sEIJI1 & "÷" & sEIJI3
            stkota0 = sEIJI4 & "×" & sEIJI8 & "×" & sEIJI10
        Else
            monst0 = sEIJI0 & "÷" & sEIJI3 & "÷" & sEIJI1
            stkota0 = sEIJI4 & "×" & sEIJI10 & "×" & sEIJI8
        End If

        ' The result is exact because the loop guaranteed that b·c divides a³. The example above
        ' gives d = -9.
        d = ((a * a * a) / b / c)
        ' 1と-1の取り扱いにのみ注意して
        Select Case d
            Case Is < -1
                sEIJI2 = d.ToString
            Case -1
                sEIJI2 = "-"
            Case 1
                sEIJI2 = ""
            Case Is > 1
                sEIJI2 = d.ToString
        End Select
        mkota0 = sEIJI2 & sIJI
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Fraction version with terms (a/e)·sIJI EIJI1, (b/f)·EIJI1 and (c/h)·sIJI. The letters
    ''' cancel, so the answer is the bare reduced number a·h·f / (e·c·b).
    ''' </summary>
    Sub Siki77()

        '文字式
        Call syoki()
        miti(1) = 1
        '問題文の表示
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim h As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim sEIJI0 As String = ""
        Dim EIJI1 As String = ""
        Dim sIJI As String = ""
        Dim EIJI2 As String = ""
        Dim sEIJI2 As String = ""
        Dim sEIJI3 As String = ""
        Dim sEIJI4 As String = ""
        Dim sEIJI5 As String = ""
        Dim sEIJI6 As String = ""
        Dim sEIJI7 As String = ""
        Dim sEIJI8 As String = ""
        Dim sEIJI9 As String = ""
        Dim sEIJI10 As String = ""

        ' 文字選択
        Select Case rnd.Next(0, 9)
            Case 0, 1, 2, 3, 4, 5, 6, 7
                sIJI = "x"
                EIJI1 = "y"
                EIJI2 = "z"
            Case 8
                sIJI = "a"
                EIJI1 = "b"
                EIJI2 = "c"
        End Select

        ' a, b and c are signed numerators from 1 to 9, and e, f and h are positive denominators
        ' from 1 to 9. Drawing repeats until the reduced answer fraction has both its numerator
        ' and denominator below 100 in magnitude.
        Do
            ' a/e
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            e = rnd.Next(1, 10)
            ' b/f
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            f = rnd.Next(1, 10)
            ' c/h
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            h = rnd.Next(1, 10)
            j = a * h * f
            k = e * c * b
            l = 1
            ' Keeps the largest i up to 100 that divides both j and k. VB's Mod takes the sign of
            ' the dividend, so a zero remainder is still detected when j or k is negative.
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            j = j / l
            k = k / l
            ' 約分後
            l = 1
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            j = j / l
            k = k / l
        Loop While Math.Abs(j) >= 100 Or Math.Abs(k) >= 100

        ' Each coefficient fraction is reduced separately before display. Searching divisors up to
        ' 10 is enough because both parts are at most 9. Reducing keeps each ratio, so the answer
        ' computed later is unchanged.
        j = a
        k = e
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        a = j / l
        e = k / l
        ' A denominator of 1 prints as an integer coefficient, with ±1 collapsed and negatives
        ' parenthesized. Otherwise |a|/e goes between # markers, and a negative value adds the
        ' minus and the Í…Ì pair.
        If e = 1 Then
            Select Case a
                Case Is < -1
                    sEIJI3 = "(" & a.ToString & sIJI & EIJI1 & ")"
                Case -1
                    sEIJI3 = "(-" & sIJI & EIJI1 & ")"
                Case 1
                    sEIJI3 = sIJI & EIJI1
                Case Is > 1
                    sEIJI3 = a.ToString & sIJI & EIJI1
            End Select
        Else
            If a < 0 Then
                sEIJI3 = "Í-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & sIJI & EIJI1 & "Ì"
            Else
                sEIJI3 = "#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & sIJI & EIJI1
            End If
        End If

        j = b
        k = f
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        b = j / l
        f = k / l
        ' The middle term carries only EIJI1, and the same display rules apply to it.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    sEIJI4 = "(" & b.ToString & EIJI1 & ")"
                Case -1
                    sEIJI4 = "(-" & EIJI1 & ")"
                Case 1
                    sEIJI4 = EIJI1
                Case Is > 1
                    sEIJI4 = b.ToString & EIJI1
            End Select
        Else
            If b < 0 Then
                sEIJI4 = "Í-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & EIJI1 & "Ì"
            Else
                sEIJI4 = "#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & EIJI1
            End If
        End If
        j = c
        k = h
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        c = j / l
        h = k / l
        ' The last term carries only sIJI, which is what cancels the remaining letter of the first
        ' term.
        If h = 1 Then
            Select Case c
                Case Is < -1
                    sEIJI5 = "(" & c.ToString & sIJI & ")"
                Case -1
                    sEIJI5 = "(-" & sIJI & ")"
                Case 1
                    sEIJI5 = sIJI
                Case Is > 1
                    sEIJI5 = c.ToString & sIJI
            End Select
        Else
            If c < 0 Then
                sEIJI5 = "Í-#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & sIJI & "Ì"
            Else
                sEIJI5 = "#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & sIJI
            End If
        End If
        ' The reciprocal of b/f for the working line is f/|b|, with the letter in the denominator.
        ' When |b| is 1, only the letter sits below the fraction bar.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    sEIJI8 = "Í-#1/" & (-1 * b).ToString & EIJI1 & "#Ì"
                Case -1
                    sEIJI8 = "Í-#1/" & EIJI1 & "#Ì"
                Case 1
                    sEIJI8 = "#1/" & EIJI1 & "#"
                Case Is > 1
                    sEIJI8 = "#1/" & b.ToString & EIJI1 & "#"
            End Select
        Else
            If b < 0 Then
                sEIJI8 = "Í-#" & f.ToString & "/" & Math.Abs(b).ToString & EIJI1 & "#Ì"
                If Math.Abs(b) = 1 Then
                    sEIJI8 = "Í-#" & f.ToString & "/" & EIJI1 & "#Ì"
                End If
            Else
                sEIJI8 = "#" & f.ToString & "/" & Math.Abs(b).ToString & EIJI1 & "#"
                If Math.Abs(b) = 1 Then
                    sEIJI8 = "#" & f.ToString & "/" & EIJI1 & "#"
                End If
            End If
        End If
        ' The reciprocal of c/h is built the same way, as h/|c| with sIJI.
        If h = 1 Then
            Select Case c
                Case Is < -1
                    sEIJI10 = "Í-#1/" & (-1 * c).ToString & sIJI & "#Ì"
                Case -1
                    sEIJI10 = "Í-#1/" & sIJI & "#Ì"
                Case 1
                    sEIJI10 = "#1/" & sIJI & "#"
                Case Is > 1
                    sEIJI10 = "#1/" & c.ToString & sIJI & "#"
            End Select
        Else
            If c < 0 Then
                sEIJI10 = "Í-#" & h.ToString & "/" & Math.Abs(c).ToString & sIJI & "#Ì"
                If Math.Abs(c) = 1 Then
                    sEIJI10 = "Í-#" & h.ToString & "/" & sIJI & "#Ì"
                End If
            Else
                sEIJI10 = "#" & h.ToString & "/" & Math.Abs(c).ToString & sIJI & "#"
                If Math.Abs(c) = 1 Then
                    sEIJI10 = "#" & h.ToString & "/" & sIJI & "#"
                End If
            End If
        End If
        If rnd.Next(0, 2) < 1 Then
            monst0 = sEIJI3 & "÷" & sEIJI4 & "÷" & sEIJI5
            stkota0 = sEIJI3 & "×" & sEIJI8 & "×" & sEIJI10
        Else
            monst0 = sEIJI3 & "÷" & sEIJI5 & "÷" & sEIJI4
            stkota0 = sEIJI3 & "×" & sEIJI10 & "×" & sEIJI8
        End If

        ' Recomputes the answer from the reduced parts. Flipping both signs when k is negative
        ' keeps the denominator positive, so the sign ends up on d. Example: a/e = -4/3, b/f =
        ' 2/5, c/h = -6/7 gives j = -140 and k = -36, which flip to 140/36 and reduce by 4 to
        ' 35/9.
        j = a * h * f
        k = e * c * b
        If k < 0 Then
            j = -1 * j
            k = -1 * k
        End If
        l = 1
        For i = 1 To 100
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        j = j / l
        k = k / l
        ' 約分後
        l = 1
        For i = 1 To 100
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        ' i, which was the loop counter, is reused here to hold the reduced denominator.
        d = j / l
        i = k / l

        ' 1と-1の取り扱いにのみ注意して
        If i = 1 Then
            Select Case d
                Case Is < -1
                    sEIJI2 = d.ToString
                Case -1
                    sEIJI2 = "-1"
                Case 1
                    sEIJI2 = "1"
                Case Is > 1
                    sEIJI2 = d.ToString
            End Select
        Else
            If d < 0 Then
                sEIJI2 = "-#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            Else
                sEIJI2 = "#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            End If
        End If
        mkota0 = sEIJI2
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Same scheme as Siki77, but the first term puts ~ between its letters and the middle term
    ''' carries both letters. The answer is the reduced a·h·f / (e·c·b) followed by sIJI.
    ''' </summary>
    Sub Siki78()
        '文字式
        Call syoki()
        miti(1) = 1
        '問題文の表示
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim h As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim sEIJI0 As String = ""
        Dim EIJI1 As String = ""
        Dim sIJI As String = ""
        Dim EIJI2 As String = ""
        Dim sEIJI2 As String = ""
        Dim sEIJI3 As String = ""
        Dim sEIJI4 As String = ""
        Dim sEIJI5 As String = ""
        Dim sEIJI6 As String = ""
        Dim sEIJI7 As String = ""
        Dim sEIJI8 As String = ""
        Dim sEIJI9 As String = ""
        Dim sEIJI10 As String = ""

        ' 文字選択
        Select Case rnd.Next(0, 9)
            Case 0, 1, 2, 3, 4, 5, 6, 7
                sIJI = "x"
                EIJI1 = "y"
                EIJI2 = "z"
            Case 8
                sIJI = "a"
                EIJI1 = "b"
                EIJI2 = "c"
        End Select

        ' Draws until the reduced answer fraction has its numerator and denominator under 100,
        ' using the same two-pass common-divisor search as Siki77.
        Do
            ' a/e
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            e = rnd.Next(1, 10)
            ' b/f
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            f = rnd.Next(1, 10)
            ' c/h
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            h = rnd.Next(1, 10)
            j = a * h * f
            k = e * c * b
            l = 1
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            j = j / l
            k = k / l
            ' 約分後
            l = 1
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            j = j / l
            k = k / l
        Loop While Math.Abs(j) >= 100 Or Math.Abs(k) >= 100

        ' The first coefficient is reduced by a common divisor up to 10. If its denominator
        ' becomes 1, it prints as an integer; otherwise it prints as a marked fraction.
        j = a
        k = e
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        a = j / l
        e = k / l
        If e = 1 Then
            Select Case a
                Case Is < -1
                    sEIJI3 = "(" & a.ToString & sIJI & "~" & EIJI1 & ")"
                Case -1
                    sEIJI3 = "(-" & sIJI & "~" & EIJI1 & ")"
                Case 1
                    sEIJI3 = sIJI & "~" & EIJI1
                Case Is > 1
                    sEIJI3 = a.ToString & sIJI & "~" & EIJI1
            End Select
        Else
            If a < 0 Then
                sEIJI3 = "Í-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & sIJI & "~" & EIJI1 & "Ì"
            Else
                sEIJI3 = "#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & sIJI & "~" & EIJI1
            End If
        End If

        j = b
        k = f
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        b = j / l
        f = k / l
        ' The middle term here uses both letters, so its reciprocal below also puts sIJI EIJI1 in
        ' the denominator.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    sEIJI4 = "(" & b.ToString & sIJI & EIJI1 & ")"
                Case -1
                    sEIJI4 = "(-" & sIJI & EIJI1 & ")"
                Case 1
                    sEIJI4 = sIJI & EIJI1
                Case Is > 1
                    sEIJI4 = b.ToString & sIJI & EIJI1
            End Select
        Else
            If b < 0 Then
                sEIJI4 = "Í-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & sIJI & EIJI1 & "Ì"
            Else
                sEIJI4 = "#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & sIJI & EIJI1
            End If
        End If
        j = c
        k = h
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        c = j / l
        h = k / l
        If h = 1 Then
            Select Case c
                Case Is < -1
                    sEIJI5 = "(" & c.ToString & sIJI & ")"
                Case -1
                    sEIJI5 = "(-" & sIJI & ")"
                Case 1
                    sEIJI5 = sIJI
                Case Is > 1
                    sEIJI5 = c.ToString & sIJI
            End Select
        Else
            If c < 0 Then
                sEIJI5 = "Í-#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & sIJI & "Ì"
            Else
                sEIJI5 = "#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & sIJI
            End If
        End If
        ' f/|b| becomes the reciprocal, and the numeral is dropped when |b| is 1. Negative values
        ' get the leading minus inside Í…Ì.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    sEIJI8 = "Í-#1/" & (-1 * b).ToString & sIJI & EIJI1 & "#Ì"
                Case -1
                    sEIJI8 = "Í-#1/" & sIJI & EIJI1 & "#Ì"
                Case 1
                    sEIJI8 = "#1/" & sIJI & EIJI1 & "#"
                Case Is > 1
                    sEIJI8 = "#1/" & b.ToString & sIJI & EIJI1 & "#"
            End Select
        Else
            If b < 0 Then
                sEIJI8 = "Í-#" & f.ToString & "/" & Math.Abs(b).ToString & sIJI & EIJI1 & "#Ì"
                If Math.Abs(b) = 1 Then
                    sEIJI8 = "Í-#" & f.ToString & "/" & sIJI & EIJI1 & "#Ì"
                End If
            Else
                sEIJI8 = "#" & f.ToString & "/" & Math.Abs(b).ToString & sIJI & EIJI1 & "#"
                If Math.Abs(b) = 1 Then
                    sEIJI8 = "#" & f.ToString & "/" & sIJI & EIJI1 & "#"
                End If
            End If
        End If
        If h = 1 Then
            Select Case c
                Case Is < -1
                    sEIJI10 = "Í-#1/" & (-1 * c).ToString & sIJI & "#Ì"
                Case -1
                    sEIJI10 = "Í-#1/" & sIJI & "#Ì"
                Case 1
                    sEIJI10 = "#1/" & sIJI & "#"
                Case Is > 1
                    sEIJI10 = "#1/" & c.ToString & sIJI & "#"
            End Select
        Else
            If c < 0 Then
                sEIJI10 = "Í-#" & h.ToString & "/" & Math.Abs(c).ToString & sIJI & "#Ì"
                If Math.Abs(c) = 1 Then
                    sEIJI10 = "Í-#" & h.ToString & "/" & sIJI & "#Ì"
                End If
            Else
                sEIJI10 = "#" & h.ToString & "/" & Math.Abs(c).ToString & sIJI & "#"
                If Math.Abs(c) = 1 Then
                    sEIJI10 = "#" & h.ToString & "/" & sIJI & "#"
                End If
            End If
        End If
        If rnd.Next(0, 2) < 1 Then
            monst0 = sEIJI3 & "÷" & sEIJI4 & "÷" & sEIJI5
            stkota0 = sEIJI3 & "×" & sEIJI8 & "×" & sEIJI10
        Else
            monst0 = sEIJI3 & "÷" & sEIJI5 & "÷" & sEIJI4
            stkota0 = sEIJI3 & "×" & sEIJI10 & "×" & sEIJI8
        End If

        ' The answer sign moves onto the numerator, and the fraction is reduced in two passes as
        ' in Siki77.
        j = a * h * f
        k = e * c * b
        If k < 0 Then
            j = -1 * j
            k = -1 * k
        End If
        l = 1
        For i = 1 To 100
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        j = j / l
        k = k / l
        ' 約分後
        l = 1
        For i = 1 To 100
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        d = j / l
        i = k / l

        ' 1と-1の取り扱いにのみ注意して
        If i = 1 Then
            Select Case d
                Case Is < -1
                    sEIJI2 = d.ToString
                Case -1
                    sEIJI2 = "-"
                Case 1
                    sEIJI2 = ""
                Case Is > 1
                    sEIJI2 = d.ToString
            End Select
        Else
            If d < 0 Then
                sEIJI2 = "-#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            Else
                sEIJI2 = "#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            End If
        End If
        mkota0 = sEIJI2 & sIJI
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Divides (a/e)·sIJI~EIJI1^ by a powered term built from b/f and sIJI and by (c/h)·EIJI1. The
    ''' answer is the reduced a·h·f² / (e·c·b²) followed by both letters.
    ''' </summary>
    Sub Siki79()
        '文字式
        Call syoki()
        miti(1) = 1
        '問題文の表示
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim h As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim sEIJI0 As String = ""
        Dim EIJI1 As String = ""
        Dim sIJI As String = ""
        Dim EIJI2 As String = ""
        Dim sEIJI2 As String = ""
        Dim sEIJI3 As String = ""
        Dim sEIJI4 As String = ""
        Dim sEIJI5 As String = ""
        Dim sEIJI6 As String = ""
        Dim sEIJI7 As String = ""
        Dim sEIJI8 As String = ""
        Dim sEIJI9 As String = ""
        Dim sEIJI10 As String = ""

        ' 文字選択
        Select Case rnd.Next(0, 9)
            Case 0, 1, 2, 3, 4, 5, 6, 7
                sIJI = "x"
                EIJI1 = "y"
                EIJI2 = "z"
            Case 8
                sIJI = "a"
                EIJI1 = "b"
                EIJI2 = "c"
        End Select

        ' b/f and c/h are reduced first. Then a is set to b²·c·m, with m from 1 to 5, and e to
        ' f²·h, which makes the answer coefficient equal m. Reducing a/e keeps that ratio. Drawing
        ' repeats until the reduced a and e are both under 100.
        Do
            ' b/f
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            f = rnd.Next(1, 10)
            j = b
            k = f
            l = 1
            For i = 1 To 10
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            b = j / l
            f = k / l
            ' c/h
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            h = rnd.Next(1, 10)
            j = c
            k = h
            l = 1
            For i = 1 To 10
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            c = j / l
            h = k / l

            ' Example: b = -2, f = 3, c = 3, h = 4 and m = 2 give a = 24 and e = 36, which reduce
            ' by 12 to 2/3.
            a = b * c * b * rnd.Next(1, 6)
            e = f * f * h
            j = a
            k = e
            l = 1
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            j = j / l
            k = k / l
            ' 約分後
            l = 1
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            a = j / l
            e = k / l
        Loop Until Math.Abs(a) < 100 And Math.Abs(e) < 100

        ' A further reduction by a divisor up to 10 keeps the ratio. The first term always ends
        ' with ^ after EIJI1, whether the coefficient is an integer or a fraction.
        j = a
        k = e
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        a = j / l
        e = k / l
        If e = 1 Then
            Select Case a
                Case Is < -1
                    sEIJI3 = "(" & a.ToString & sIJI & "~" & EIJI1 & "^)"
                Case -1
                    sEIJI3 = "(-" & sIJI & "~" & EIJI1 & "^)"
                Case 1
                    sEIJI3 = sIJI & "~" & EIJI1 & "^"
                Case Is > 1
                    sEIJI3 = a.ToString & sIJI & "~" & EIJI1 & "^"
            End Select
        Else
            If a < 0 Then
                sEIJI3 = "Í-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & sIJI & "~" & EIJI1 & "^Ì"
            Else
                sEIJI3 = "#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & sIJI & "~" & EIJI1 & "^"
            End If
        End If

        j = b
        k = f
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        b = j / l
        f = k / l
        ' With f = 1 and b other than 1, the coefficient and the letter are parenthesized before
        ' ^, even when b is positive. With f above 1, the fraction and the letter go inside Í…Ì,
        ' followed by Ò.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    sEIJI4 = "(" & b.ToString & sIJI & ")^"
                Case -1
                    sEIJI4 = "(-" & sIJI & ")^"
                Case 1
                    sEIJI4 = sIJI & "^"
                Case Is > 1
                    sEIJI4 = "(" & b.ToString & sIJI & ")^"
            End Select
        Else
            If b < 0 Then
                sEIJI4 = "Í-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & sIJI & "ÌÒ"
            Else
                sEIJI4 = "Í#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & sIJI & "ÌÒ"
            End If
        End If
        j = c
        k = h
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        c = j / l
        h = k / l
        ' The last divisor carries only EIJI1 and uses the same integer-or-fraction display as the
        ' other terms.
        If h = 1 Then
            Select Case c
                Case Is < -1
                    sEIJI5 = "(" & c.ToString & EIJI1 & ")"
                Case -1
                    sEIJI5 = "(-" & EIJI1 & ")"
                Case 1
                    sEIJI5 = EIJI1
                Case Is > 1
                    sEIJI5 = c.ToString & EIJI1
            End Select
        Else
            If c < 0 Then
                sEIJI5 = "Í-#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & EIJI1 & "Ì"
            Else
                sEIJI5 = "#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & EIJI1
            End If
        End If
        ' The reciprocal of the powered term is f² over b², with no sign because both squares are
        ' positive. When |b| is 1, only sIJI^ remains in the denominator.
        If f = 1 Then
            sEIJI8 = "#1/" & (b * b).ToString & sIJI & "^#"
            If Math.Abs(b) = 1 Then
                sEIJI8 = "#1/" & sIJI & "^#"
            End If
        Else
            sEIJI8 = "#" & (f * f).ToString & "/" & (b * b).ToString & sIJI & "^#"
            If Math.Abs(b) = 1 Then
                sEIJI8 = "#" & (f * f).ToString & "/" & sIJI & "^#"
            End If
        End If
        ' The reciprocal of c/h is h/|c| with EIJI1. A negative value takes the minus and the Í…Ì
        ' pair.
        If h = 1 Then
            Select Case c
                Case Is < -1
                    sEIJI10 = "Í-#1/" & (-1 * c).ToString & EIJI1 & "#Ì"
                Case -1
                    sEIJI10 = "Í-#1/" & EIJI1 & "#Ì"
                Case 1
                    sEIJI10 = "#1/" & EIJI1 & "#"
                Case Is > 1
                    sEIJI10 = "#1/" & c.ToString & EIJI1 & "#"
            End Select
        Else
            If c < 0 Then
                sEIJI10 = "Í-#" & h.ToString & "/" & Math.Abs(c).ToString & EIJI1 & "#Ì"
                If Math.Abs(c) = 1 Then
                    sEIJI10 = "Í-#" & h.ToString & "/" & EIJI1 & "#Ì"
                End If
            Else
                sEIJI10 = "#" & h.ToString & "/" & Math.Abs(c).ToString & EIJI1 & "#"
                If Math.Abs(c) = 1 Then
                    sEIJI10 = "#" & h.ToString & "/" & EIJI1 & "#"
                End If
            End If
        End If
        If rnd.Next(0, 2) < 1 Then
            monst0 = sEIJI3 & "÷" & sEIJI4 & "÷" & sEIJI5
            stkota0 = sEIJI3 & "×" & sEIJI8 & "×" & sEIJI10
        Else
            monst0 = sEIJI3 & "÷" & sEIJI5 & "÷" & sEIJI4
            stkota0 = sEIJI3 & "×" & sEIJI10 & "×" & sEIJI8
        End If

        ' Both f and b appear squared, matching the reciprocal above. In the example, j = 2·4·9 =
        ' 72 and k = 3·3·4 = 36, so k is already positive.
        j = a * h * f * f
        k = e * c * b * b
        If k < 0 Then
            j = -1 * j
            k = -1 * k
        End If
        l = 1
        ' After the sign flip k is positive, so scanning i from 1 to k finds the full common
        ' divisor in one pass. In the example this is 36, giving d = 2 and i = 1.
        For i = 1 To k
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        j = j / l
        k = k / l
        ' 約分後
        l = 1
        For i = 1 To 100
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        d = j / l
        i = k / l

        ' 1と-1の取り扱いにのみ注意して
        If i = 1 Then
            Select Case d
                Case Is < -1
                    sEIJI2 = d.ToString
                Case -1
                    sEIJI2 = "-"
                Case 1
                    sEIJI2 = ""
                Case Is > 1
                    sEIJI2 = d.ToString
            End Select
        Else
            If d < 0 Then
                sEIJI2 = "-#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            Else
                sEIJI2 = "#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            End If
        End If
        mkota0 = sEIJI2 & sIJI & EIJI1
        stkota1 = mkota0
        stkota2 = ""
    End Sub

End Class
