' Generates random drill problems on multiplying and dividing monomials, one per Siki method, each
' a product of three terms where one term is a divisor. Every method follows the same path: it
' calls syoki, sets miti(1) and the instruction text in monst(0), picks a letter set, draws
' nonzero coefficients until the result is whole (or, in Siki65, small once reduced), and formats
' the terms as strings. The results go into shared fields: monst0 holds the problem, stkota0 the
' same expression with the division rewritten as multiplication by a reciprocal, and mkota0 the
' answer, which is copied into stkota1 while stkota2 is cleared. Fractions are written between #
' delimiters, and negative reciprocals and negative fractional terms are wrapped in Í and Ì.
Partial Public Class Form111
    Inherits Form

    'ver 1.0.0.0

    '59~65
    Public Sub Siki59()
        ' Builds a problem where a·kn·kn1 with the ^ marker is divided by b·kn and multiplied by
        ' c·kn1, in one of four orders; the answer keeps only kn1, with coefficient a*c/b and the
        ' ~ marker.
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d As Integer
        Dim m0 As String = ""
        Dim m1 As String = ""
        Dim kn As String = ""
        Dim kn1, kn2 As String
        Dim kn0 As String = ""
        kn1 = ""
        kn2 = ""
        Dim k0 As String = ""
        Dim km As String = ""
        Dim k1 As String = ""
        Dim k2 As String = ""
        Dim k3 As String = ""
        Dim k4 As String = ""
        Dim r1 As String = ""
        ' r2 runs from 0 to 9, so the letter sets x, y, z and a, b, c are each chosen half the
        ' time.
        Dim r2 As Integer = rnd.Next(0, 10)
        If r2 >= 0 AndAlso r2 <= 4 Then
            kn = "x" : kn1 = "y" : kn2 = "z"
        ElseIf r2 >= 5 AndAlso r2 <= 9 Then
            kn = "a" : kn1 = "b" : kn2 = "c"
        End If
        ' Each coefficient is drawn from 1 to 9 and negated half the time, so it is never zero;
        ' that keeps b a valid divisor and d nonzero below. The condition parses as (a*c) Mod b =
        ' 0 because * binds tighter than Mod, so draws repeat until b divides a*c exactly.
        ' Example: a=6, b=-3, c=2 gives 12 Mod -3 = 0 and is accepted.
        Do
            a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = a * -1
            b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = b * -1
            c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = c * -1
        Loop Until (a * c Mod b = 0 And Math.Abs(a * c / b) < 100)
        ' Coefficients other than ±1 are written as digits, 1 leaves the letters bare, -1 becomes
        ' a lone minus, and negative terms are parenthesized so they can follow × or ÷. With a=6
        ' and letters x, y this gives 6xy^.
        Select Case a
            Case Is < -1
                m0 = "(" + a.ToString + kn + kn1 + "^" + ")"
            Case -1
                m0 = "(-" + kn + kn1 + "^" + ")"
            Case 1
                m0 = kn + kn1 + "^"
            Case Is > 1
                m0 = a.ToString + kn + kn1 + "^"
        End Select
        Select Case b
            Case Is < -1
                m1 = "(" + b.ToString + kn + ")"
            Case -1
                m1 = "(-" + kn + ")"
            Case 1
                m1 = kn
            Case Is > 1
                m1 = b.ToString + kn
        End Select
        Select Case c
            Case Is < -1
                kn0 = "(" + c.ToString + kn1 + ")"
            Case -1
                kn0 = "(-" + kn1 + ")"
            Case 1
                kn0 = kn1
            Case Is > 1
                kn0 = c.ToString + kn1
        End Select
        'stkota0
        Select Case b
            ' k1 is the reciprocal of the divisor m1 for stkota0; the sign is moved in front of
            ' the fraction and the negative form is wrapped in Í and Ì. For b=-3 with x:
            ' Í-#1/3x#Ì.
            Case Is < -1
                k1 = "Í-#1/" + (-1 * b).ToString + kn + "#Ì"
            Case -1
                k1 = "Í-#1/" + kn + "#Ì"
            Case 1
                k1 = "#1/" + kn + "#"
            Case Is > 1
                k1 = "#1/" + b.ToString + kn + "#"
        End Select
        '解答式、問題式
        Select Case rnd.Next(0, 4)
            ' Each case puts the terms in a different order; stkota0 keeps the order of monst0
            ' with ÷m1 replaced by ×k1, so the two strings line up term by term. Case 0 with the
            ' example gives 6xy^÷(-3x)×2y and 6xy^×Í-#1/3x#Ì×2y.
            Case 0
                monst0 = m0 + "÷" & m1 + "×" & kn0
                stkota0 = m0 + "×" & k1 + "×" & kn0
            Case 1
                monst0 = m0 + "×" & kn0 + "÷" & m1
                stkota0 = m0 + "×" & kn0 + "×" & k1
            Case 2
                monst0 = kn0 + "÷" & m1 + "×" & m0
                stkota0 = kn0 + "×" & k1 + "×" & m0
            Case 3
                monst0 = kn0 + "×" & m0 + "÷" & m1
                stkota0 = kn0 + "×" & m0 + "×" & k1
        End Select
        ' a*c/b is a Double assigned to an Integer, but the loop above makes the quotient exact,
        ' so nothing is rounded; since no factor is zero, d is never 0 and the four cases cover
        ' every value. Example: 6*2/(-3) = -4.
        d = a * c / b
        Select Case d
            Case Is < -1
                k0 = d.ToString
            Case -1
                ' -1 shrinks to a minus sign and 1 to nothing, because a letter always follows k0
                ' in the answer.
                k0 = "-"
            Case 1
                k0 = ""
            Case Is > 1
                k0 = d.ToString
        End Select
        ' With the example values the answer is -4y~.
        mkota0 = k0 + kn1 + "~"
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Same structure as Siki59 with shifted roles: m0 carries the ~ marker, the divisor m1 is
    ''' b·kn·kn1, kn0 is c·kn, and the answer is (a*c/b) kn kn1 followed by ^. The loop condition
    ''' and the four orders are unchanged.
    ''' </summary>
    Public Sub Siki60()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d As Integer
        Dim m0 As String = ""
        Dim m1 As String = ""
        Dim kn As String = ""
        Dim kn1, kn2 As String
        Dim kn0 As String = ""
        kn1 = ""
        kn2 = ""
        Dim k0 As String = ""
        Dim km As String = ""
        Dim k1 As String = ""
        Dim k2 As String = ""
        Dim k3 As String = ""
        Dim k4 As String = ""
        Dim r1 As String = ""
        Dim r2 As Integer = rnd.Next(0, 10)
        If r2 >= 0 AndAlso r2 <= 4 Then
            kn = "x" : kn1 = "y" : kn2 = "z"
        ElseIf r2 >= 5 AndAlso r2 <= 9 Then
            kn = "a" : kn1 = "b" : kn2 = "c"
        End If
        Do
            a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = a * -1
            b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = b * -1
            c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = c * -1
        Loop Until (a * c Mod b = 0 And Math.Abs(a * c / b) < 100)
        Select Case a
            Case Is < -1
                m0 = "(" + a.ToString + kn + kn1 + "~" + ")"
            Case -1
                m0 = "(-" + kn + kn1 + "~" + ")"
            Case 1
                m0 = kn + kn1 + "~"
            Case Is > 1
                m0 = a.ToString + kn + kn1 + "~"
        End Select
        Select Case b
            Case Is < -1
                m1 = "(" + b.ToString + kn + kn1 + ")"
            Case -1
                m1 = "(-" + kn + kn1 + ")"
            Case 1
                m1 = kn + kn1
            Case Is > 1
                m1 = b.ToString + kn + kn1
        End Select
        'stkota0
        Select Case b
            ' The reciprocal holds both letters to match the two-letter divisor; b=4 with x, y
            ' gives #1/4xy#.
            Case Is < -1
                k1 = "Í-#1/" + (-1 * b).ToString + kn + kn1 + "#Ì"
            Case -1
                k1 = "Í-#1/" + kn + kn1 + "#Ì"
            Case 1
                k1 = "#1/" + kn + kn1 + "#"
            Case Is > 1
                k1 = "#1/" + b.ToString + kn + kn1 + "#"
        End Select
        Select Case c
            Case Is < -1
                kn0 = "(" + c.ToString + kn + ")"
            Case -1
                kn0 = "(-" + kn + ")"
            Case 1
                kn0 = kn
            Case Is > 1
                kn0 = c.ToString + kn
        End Select
        '解答式、問題式
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = m0 + "÷" & m1 + "×" & kn0
                stkota0 = m0 + "×" & k1 + "×" & kn0
            Case 1
                monst0 = m0 + "×" & kn0 + "÷" & m1
                stkota0 = m0 + "×" & kn0 + "×" & k1
            Case 2
                monst0 = kn0 + "÷" & m1 + "×" & m0
                stkota0 = kn0 + "×" & k1 + "×" & m0
            Case 3
                monst0 = kn0 + "×" & m0 + "÷" & m1
                stkota0 = kn0 + "×" & m0 + "×" & k1
        End Select
        d = a * c / b
        Select Case d
            Case Is < -1
                k0 = d.ToString
            Case -1
                k0 = "-"
            Case 1
                k0 = ""
            Case Is > 1
                k0 = d.ToString
        End Select
        ' Example: a=-6, b=2, c=3 gives d=-9 and, with x, y, the answer -9xy^.
        mkota0 = k0 + kn + kn1 + "^"
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Here the divisor is the third term kn0 = c·kn·kn1 rather than m1, so the loop tests whether
    ''' c divides a*b, and the answer (a*b/c) kn kn1 has no marker.
    ''' </summary>
    Public Sub Siki61()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d As Integer
        Dim m0 As String = ""
        Dim m1 As String = ""
        Dim kn As String = ""
        Dim kn1, kn2 As String
        Dim kn0 As String = ""
        kn1 = ""
        kn2 = ""
        Dim k0 As String = ""
        Dim km As String = ""
        Dim k1 As String = ""
        Dim k2 As String = ""
        Dim k3 As String = ""
        Dim k4 As String = ""
        Dim r1 As String = ""
        Dim r2 As Integer = rnd.Next(0, 10)
        If r2 >= 0 AndAlso r2 <= 4 Then
            kn = "x" : kn1 = "y" : kn2 = "z"
        ElseIf r2 >= 5 AndAlso r2 <= 9 Then
            kn = "a" : kn1 = "b" : kn2 = "c"
        End If
        ' The condition parses as (a*b) Mod c = 0; example a=-4, b=6, c=8 gives -24 Mod 8 = 0 and
        ' is accepted.
        Do
            a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = a * -1
            b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = b * -1
            c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = c * -1
        Loop Until (a * b Mod c = 0 And Math.Abs(a * b / c) < 100)
        Select Case a
            Case Is < -1
                ' The ^ marker sits between kn and kn1 here, not after both letters.
                m0 = "(" + a.ToString + kn + "^" + kn1 + ")"
            Case -1
                m0 = "(-" + kn + "^" + kn1 + ")"
            Case 1
                m0 = kn + "^" + kn1
            Case Is > 1
                m0 = a.ToString + kn + "^" + kn1
        End Select
        Select Case b
            Case Is < -1
                m1 = "(" + b.ToString + kn1 + ")"
            Case -1
                m1 = "(-" + kn1 + ")"
            Case 1
                m1 = kn1
            Case Is > 1
                m1 = b.ToString + kn1
        End Select
        Select Case c
            Case Is < -1
                kn0 = "(" + c.ToString + kn + kn1 + ")"
            Case -1
                kn0 = "(-" + kn + kn1 + ")"
            Case 1
                kn0 = kn + kn1
            Case Is > 1
                kn0 = c.ToString + kn + kn1
        End Select
        'stkota0
        Select Case c
            ' k4 is the reciprocal of kn0, written like k1 in the other methods; c=8 with x, y
            ' gives #1/8xy#.
            Case Is < -1
                k4 = "Í-#1/" + (-1 * c).ToString + kn + kn1 + "#Ì"
            Case -1
                k4 = "Í-#1/" + kn + kn1 + "#Ì"
            Case 1
                k4 = "#1/" + kn + kn1 + "#"
            Case Is > 1
                k4 = "#1/" + c.ToString + kn + kn1 + "#"
        End Select
        '解答式、問題式
        Select Case rnd.Next(0, 4)
            ' m0 and m1 are the two factors; kn0 always follows ÷, and k4 takes its place in
            ' stkota0.
            Case 0
                monst0 = m0 + "÷" & kn0 + "×" & m1
                stkota0 = m0 + "×" & k4 + "×" & m1
            Case 1
                monst0 = m0 + "×" & m1 + "÷" & kn0
                stkota0 = m0 + "×" & m1 + "×" & k4
            Case 2
                monst0 = m1 + "÷" & kn0 + "×" & m0
                stkota0 = m1 + "×" & k4 + "×" & m0
            Case 3
                monst0 = m1 + "×" & m0 + "÷" & kn0
                stkota0 = m1 + "×" & m0 + "×" & k4
        End Select
        ' With the example, -24/8 = -3, so the answer is -3xy.
        d = a * b / c
        Select Case d
            Case Is < -1
                k0 = d.ToString
            Case -1
                k0 = "-"
            Case 1
                k0 = ""
            Case Is > 1
                k0 = d.ToString
        End Select
        mkota0 = k0 + kn + kn1
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Same layout as Siki59 except that m0 carries no marker and the answer ends in kn1 followed
    ''' by ^ instead of ~.
    ''' </summary>
    Public Sub Siki62()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d As Integer
        Dim m0 As String = ""
        Dim m1 As String = ""
        Dim kn As String = ""
        Dim kn1, kn2 As String
        Dim kn0 As String = ""
        kn1 = ""
        kn2 = ""
        Dim k0 As String = ""
        Dim km As String = ""
        Dim k1 As String = ""
        Dim k2 As String = ""
        Dim k3 As String = ""
        Dim k4 As String = ""
        Dim r1 As String = ""
        Dim r2 As Integer = rnd.Next(0, 10)
        If r2 >= 0 AndAlso r2 <= 4 Then
            kn = "x" : kn1 = "y" : kn2 = "z"
        ElseIf r2 >= 5 AndAlso r2 <= 9 Then
            kn = "a" : kn1 = "b" : kn2 = "c"
        End If
        Do
            a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = a * -1
            b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = b * -1
            c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = c * -1
        Loop Until (a * c Mod b = 0 And Math.Abs(a * c / b) < 100)
        Select Case a
            Case Is < -1
                m0 = "(" + a.ToString + kn + kn1 + ")"
            Case -1
                m0 = "(-" + kn + kn1 + ")"
            Case 1
                m0 = kn + kn1
            Case Is > 1
                m0 = a.ToString + kn + kn1
        End Select
        Select Case b
            Case Is < -1
                m1 = "(" + b.ToString + kn + ")"
            Case -1
                m1 = "(-" + kn + ")"
            Case 1
                m1 = kn
            Case Is > 1
                m1 = b.ToString + kn
        End Select
        Select Case c
            Case Is < -1
                kn0 = "(" + c.ToString + kn1 + ")"
            Case -1
                kn0 = "(-" + kn1 + ")"
            Case 1
                kn0 = kn1
            Case Is > 1
                kn0 = c.ToString + kn1
        End Select
        'stkota0
        Select Case b
            Case Is < -1
                k1 = "Í-#1/" + (-1 * b).ToString + kn + "#Ì"
            Case -1
                k1 = "Í-#1/" + kn + "#Ì"
            Case 1
                k1 = "#1/" + kn + "#"
            Case Is > 1
                k1 = "#1/" + b.ToString + kn + "#"
        End Select
        '解答式、問題式
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = m0 + "÷" & m1 + "×" & kn0
                stkota0 = m0 + "×" & k1 + "×" & kn0
            Case 1
                monst0 = m0 + "×" & kn0 + "÷" & m1
                stkota0 = m0 + "×" & kn0 + "×" & k1
            Case 2
                monst0 = kn0 + "÷" & m1 + "×" & m0
                stkota0 = kn0 + "×" & k1 + "×" & m0
            Case 3
                monst0 = kn0 + "×" & m0 + "÷" & m1
                stkota0 = kn0 + "×" & m0 + "×" & k1
        End Select
        d = a * c / b
        Select Case d
            Case Is < -1
                k0 = d.ToString
            Case -1
                k0 = "-"
            Case 1
                k0 = ""
            Case Is > 1
                k0 = d.ToString
        End Select
        mkota0 = k0 + kn1 + "^"
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' The divisor m1 is b·kn followed by the ^ marker and enters the arithmetic as b*b, so the
    ''' loop requires b*b to divide a*c and the answer is (a*c/(b*b)) kn1 followed by ^.
    ''' </summary>
    Public Sub Siki63()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d As Integer
        Dim m0 As String = ""
        Dim m1 As String = ""
        Dim kn As String = ""
        Dim kn1, kn2 As String
        Dim kn0 As String = ""
        kn1 = ""
        kn2 = ""
        Dim k0 As String = ""
        Dim km As String = ""
        Dim k1 As String = ""
        Dim k2 As String = ""
        Dim k3 As String = ""
        Dim k4 As String = ""
        Dim r1 As String = ""
        Dim r2 As Integer = rnd.Next(0, 10)
        If r2 >= 0 AndAlso r2 <= 4 Then
            kn = "x" : kn1 = "y" : kn2 = "z"
        ElseIf r2 >= 5 AndAlso r2 <= 9 Then
            kn = "a" : kn1 = "b" : kn2 = "c"
        End If
        ' Example: a=-8, b=2, c=3 gives -24 Mod 4 = 0 and is accepted.
        Do
            a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = a * -1
            b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = b * -1
            c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = c * -1
        Loop Until (a * c Mod (b * b) = 0 And Math.Abs(a * c / b / b) < 100)
        Select Case a
            Case Is < -1
                m0 = "(" + a.ToString + kn + "^" + kn1 + ")"
            Case -1
                m0 = "(-" + kn + "^" + kn1 + ")"
            Case 1
                m0 = kn + "^" + kn1
            Case Is > 1
                m0 = a.ToString + kn + "^" + kn1
        End Select
        ' Unlike the other methods, a positive b above 1 is parenthesized too, so the marker
        ' covers the whole term: b=2 gives (2x)^ and b=1 gives x^.
        Select Case b
            Case Is < -1
                m1 = "(" + b.ToString + kn + ")^"
            Case -1
                m1 = "(-" + kn + ")^"
            Case 1
                m1 = kn + "^"
            Case Is > 1
                m1 = "(" + b.ToString + kn + ")^"
        End Select
        ' The reciprocal uses b*b, positive for either sign of b, so it never needs the negative
        ' wrapper; for |b|=1 the coefficient 1 is dropped. b=±2 gives #1/4x^#.
        If Math.Abs(b) = 1 Then
            k1 = "#1/" + kn + "^#"
        Else
            k1 = "#1/" + (b * b).ToString + kn + "^#"
        End If
        Select Case c
            Case Is < -1
                kn0 = "(" + c.ToString + kn1 + ")"
            Case -1
                kn0 = "(-" + kn1 + ")"
            Case 1
                kn0 = kn1
            Case Is > 1
                kn0 = c.ToString + kn1
        End Select
        '解答式、問題式
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = m0 + "÷" & m1 + "×" & kn0
                stkota0 = m0 + "×" & k1 + "×" & kn0
            Case 1
                monst0 = m0 + "×" & kn0 + "÷" & m1
                stkota0 = m0 + "×" & kn0 + "×" & k1
            Case 2
                monst0 = kn0 + "÷" & m1 + "×" & m0
                stkota0 = kn0 + "×" & k1 + "×" & m0
            Case 3
                monst0 = kn0 + "×" & m0 + "÷" & m1
                stkota0 = kn0 + "×" & m0 + "×" & k1
        End Select
        ' Divides by b twice; with a=-8, b=2, c=3 this is -24/2/2 = -6, exact by the loop
        ' condition, so the answer is -6y^.
        d = a * c / b / b
        Select Case d
            Case Is < -1
                k0 = d.ToString
            Case -1
                k0 = "-"
            Case 1
                k0 = ""
            Case Is > 1
                k0 = d.ToString
        End Select
        mkota0 = k0 + kn1 + "^"
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Like Siki63, but the divisor is b·kn·kn1 under the marker, so no letter is left and mkota0
    ''' is the number a*c/(b*b) alone.
    ''' </summary>
    Public Sub Siki64()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d As Integer
        Dim m0 As String = ""
        Dim m1 As String = ""
        Dim kn As String = ""
        Dim kn1, kn2 As String
        Dim kn0 As String = ""
        kn1 = ""
        kn2 = ""
        Dim k0 As String = ""
        Dim km As String = ""
        Dim k1 As String = ""
        Dim k2 As String = ""
        Dim k3 As String = ""
        Dim k4 As String = ""
        Dim r1 As String = ""
        Dim r2 As Integer = rnd.Next(0, 10)
        If r2 >= 0 AndAlso r2 <= 4 Then
            kn = "x" : kn1 = "y" : kn2 = "z"
        ElseIf r2 >= 5 AndAlso r2 <= 9 Then
            kn = "a" : kn1 = "b" : kn2 = "c"
        End If
        Do
            a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = a * -1
            b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = b * -1
            c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = c * -1
        Loop Until (a * c Mod (b * b) = 0 And Math.Abs(a * c / b / b) < 100)
        Select Case a
            Case Is < -1
                m0 = "(" + a.ToString + kn + "^" + kn1 + ")"
            Case -1
                m0 = "(-" + kn + "^" + kn1 + ")"
            Case 1
                m0 = kn + "^" + kn1
            Case Is > 1
                m0 = a.ToString + kn + "^" + kn1
        End Select
        Select Case b
            Case Is < -1
                m1 = "(" + b.ToString + kn + kn1 + ")^"
            Case -1
                m1 = "(-" + kn + kn1 + ")^"
            Case 1
                ' The divisor is parenthesized even for b=1, so the marker covers the coefficient
                ' and both letters.
                m1 = "(" + kn + kn1 + ")^"
            Case Is > 1
                m1 = "(" + b.ToString + kn + kn1 + ")^"
        End Select
        ' Each letter gets its own ^ in the reciprocal; b=-3 gives #1/9x^y^#.
        If Math.Abs(b) = 1 Then
            k1 = "#1/" + kn + "^" & kn1 + "^#"
        Else
            k1 = "#1/" + (b * b).ToString + kn + "^" & kn1 + "^#"
        End If
        Select Case c
            Case Is < -1
                kn0 = "(" + c.ToString + kn1 + ")"
            Case -1
                kn0 = "(-" + kn1 + ")"
            Case 1
                kn0 = kn1
            Case Is > 1
                kn0 = c.ToString + kn1
        End Select
        '解答式、問題式
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = m0 + "÷" & m1 + "×" & kn0
                stkota0 = m0 + "×" & k1 + "×" & kn0
            Case 1
                monst0 = m0 + "×" & kn0 + "÷" & m1
                stkota0 = m0 + "×" & kn0 + "×" & k1
            Case 2
                monst0 = kn0 + "÷" & m1 + "×" & m0
                stkota0 = kn0 + "×" & k1 + "×" & m0
            Case 3
                monst0 = kn0 + "×" & m0 + "÷" & m1
                stkota0 = kn0 + "×" & m0 + "×" & k1
        End Select
        d = a * c / b / b
        Select Case d
            Case Is < -1
                k0 = d.ToString
            Case -1
                ' With no letter after the number, -1 and 1 are written in full instead of
                ' shrinking to a minus or nothing as in the other methods.
                k0 = "-1"
            Case 1
                k0 = "1"
            Case Is > 1
                k0 = d.ToString
        End Select
        mkota0 = k0
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    '65~
    Public Sub Siki65()
        ' Uses fractional coefficients: m0 = (a/e) kn kn1, m1 = (b/f) kn1 and the divisor kn0 =
        ' (c/h) kn1 with the ^ marker, leaving kn alone in the answer. Numerators carry the sign
        ' and denominators stay positive. Only two term orders are used, both starting with m0.
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim m0 As String = ""
        Dim m1 As String = ""
        Dim kn As String = ""
        Dim kn1, kn2 As String
        Dim kn0 As String = ""
        kn1 = ""
        kn2 = ""
        Dim k0 As String = ""
        Dim km As String = ""
        Dim k1 As String = ""
        Dim k2 As String = ""
        Dim k3 As String = ""
        Dim k4 As String = ""
        Dim r1 As String = ""
        Dim r2 As Integer = rnd.Next(0, 10)
        If r2 >= 0 AndAlso r2 <= 4 Then
            kn = "x" : kn1 = "y" : kn2 = "z"
        ElseIf r2 >= 5 AndAlso r2 <= 9 Then
            kn = "a" : kn1 = "b" : kn2 = "c"
        End If
        ' e, f and h are drawn from 1 to 9 with no sign, so every denominator is positive.
        Do
            a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = a * -1
            e = rnd.Next(1, 10)
            b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = b * -1
            f = rnd.Next(1, 10)
            c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = c * -1
            h = rnd.Next(1, 10)
            ' j/k is the answer's value a*b*h/(e*f*c) before reduction. The loop keeps the largest
            ' n up to 1000 that divides both; since |j| and |k| are at most 729, that is their
            ' greatest common divisor, and a negative j still gives Mod 0. Draws repeat until both
            ' reduced parts are under 100. Example: a=-4, e=6, b=3, f=2, c=2, h=9 gives -108 and
            ' 24, divisor 12, so -9 and 2 are accepted.
            j = a * b * h : k = e * f * c : l = 1
            For n = 1 To 1000
                If j Mod n = 0 And k Mod n = 0 Then l = n
            Next
            j = j / l : k = k / l
        Loop Until (Math.Abs(j) < 100 And Math.Abs(k) < 100)
        '約分
        j = a : k = e : l = 1
        ' Each coefficient fraction is reduced on its own; n up to 10 is enough because
        ' denominators are at most 9. Reducing keeps each value, so the answer computed later
        ' equals the one checked in the loop. Example: -4/6 has divisor 2 and becomes -2/3.
        For n = 1 To 10
            If j Mod n = 0 And k Mod n = 0 Then l = n
        Next
        a = j / l : e = k / l
        ' m0 comes first in both orders, so a negative integer coefficient is written without
        ' parentheses, unlike m1 and kn0.
        If e = 1 Then
            Select Case a
                Case Is < -1
                    m0 = a.ToString + kn + kn1
                Case -1
                    m0 = "-" + kn + kn1
                Case 1
                    m0 = kn + kn1
                Case Is > 1
                    m0 = a.ToString + kn + kn1
            End Select
        Else        '約分したあと
            If a < 0 Then
                ' A fractional coefficient is written as #numerator/denominator# before the
                ' letters; when negative, the sign goes outside and the term is wrapped in Í and
                ' Ì, so -2/3 gives Í-#2/3#xyÌ.
                m0 = "Í-#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + kn + kn1 + "Ì"
            Else
                m0 = "#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + kn + kn1
            End If
        End If
        j = b : k = f : l = 1
        For n = 1 To 10
            If j Mod n = 0 And k Mod n = 0 Then l = n
        Next
        b = j / l : f = k / l
        ' m1 always follows an operator, so its negative integer forms are parenthesized.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    m1 = "(" + b.ToString + kn1 + ")"
                Case -1
                    m1 = "(-" + kn1 + ")"
                Case 1
                    m1 = kn1
                Case Is > 1
                    m1 = b.ToString + kn1
            End Select
        Else
            If b < 0 Then
                m1 = "Í-#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + kn1 + "Ì"
            Else
                m1 = "#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + kn1
            End If
        End If
        j = c : k = h : l = 1
        For n = 1 To 10
            If j Mod n = 0 And k Mod n = 0 Then l = n
        Next
        c = j / l : h = k / l
        If h = 1 Then
            Select Case c
                Case Is < -1
                    kn0 = "(" + c.ToString + kn1 + "^" + ")"
                Case -1
                    kn0 = "(-" + kn1 + "^" + ")"
                Case 1
                    kn0 = kn1 + "^"
                Case Is > 1
                    kn0 = c.ToString + kn1 + "^"
            End Select
        Else
            If c < 0 Then
                kn0 = "Í-#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + kn1 + "^Ì"
            Else
                kn0 = "#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + kn1 + "^"
            End If
        End If
        ' k4 is the reciprocal of kn0: numerator and denominator swap and kn1^ moves under the
        ' fraction bar. With h=1 the numerator is 1; otherwise h becomes the numerator, so c=2,
        ' h=9 gives #9/2y^#.
        If h = 1 Then
            Select Case c
                Case Is < -1
                    k4 = "Í-#1/" + (-1 * c).ToString + kn1 + "^#Ì"
                Case -1
                    k4 = "Í-#1/" + kn1 + "^#Ì"
                Case 1
                    k4 = "#1/" + kn1 + "^#"
                Case Is > 1
                    k4 = "#1/" + c.ToString + kn1 + "^#"
            End Select
        Else
            If c < 0 Then
                k4 = "Í-#" + h.ToString + "/" + Math.Abs(c).ToString + kn1 + "^#Ì"
                ' When |c| is 1 the coefficient 1 under the bar is left out, so c=-1, h=4 gives
                ' Í-#4/y^#Ì.
                If Math.Abs(c) = 1 Then
                    k4 = "Í-#" + h.ToString + "/" + kn1 + "^#Ì"
                End If
            Else
                k4 = "#" + h.ToString + "/" + Math.Abs(c).ToString + kn1 + "^#"
                If Math.Abs(c) = 1 Then
                    k4 = "#" + h.ToString + "/" + kn1 + "^#"
                End If
            End If
        End If
        '解答式、問題式
        Select Case rnd.Next(0, 2)
            ' In stkota0, ÷kn0 is replaced by ×k4 in the same position, keeping it aligned with
            ' monst0.
            Case 0
                monst0 = m0 + "×" + m1 + "÷" + kn0
                stkota0 = m0 + "×" + m1 + "×" + k4
            Case 1
                monst0 = m0 + "÷" + kn0 + "×" + m1
                stkota0 = m0 + "×" + k4 + "×" + m1
        End Select
        'ここから答え
        j = a * b * h : k = e * f * c
        ' The answer is recomputed from the reduced coefficients. In a single-line If, every
        ' statement after Then is conditional, so a negative denominator flips the sign of both
        ' parts and the sign ends up in the numerator. Example: j = -2*3*9 = -54 and k = 3*2*2 =
        ' 12.
        If k < 0 Then j = -1 * j : k = -1 * k
        l = 1
        ' Same greatest-common-divisor search as in the draw loop; -54 and 12 give 6.
        For n = 1 To 1000
            If j Mod n = 0 And k Mod n = 0 Then
                l = n
            End If
        Next
        ' d and i are the reduced numerator and denominator; the example gives -9 and 2, the same
        ' pair accepted in the draw loop.
        d = j / l : i = k / l
        ' An integer result is shortened as in the other methods: -1 becomes a minus and 1 becomes
        ' nothing, because kn follows.
        If i = 1 Then
            Select Case d
                Case Is < -1
                    k0 = d.ToString
                Case -1
                    k0 = "-"
                Case 1
                    k0 = ""
                Case Is > 1
                    k0 = d.ToString
            End Select
        Else
            ' A fractional result is written as #|d|/i#, with a leading minus when negative; the
            ' example gives -#9/2#, so the answer is -#9/2#x.
            If d < 0 Then
                k0 = "-#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            Else
                k0 = "#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            End If
        End If
        mkota0 = k0 + kn
        stkota1 = mkota0
        stkota2 = ""
    End Sub

End Class
