' Builds four randomized exercises on the laws of exponents (Siki76 to Siki79). In each, one
' monomial is divided by two others. Each method calls syoki(), sets monst(0) and miti(1), and
' draws letters and signed coefficients from rnd, redrawing until the numbers stay below 100. It
' then fills monst0 with the problem, stkota0 with a working line where each division becomes
' multiplication by a reciprocal, and mkota0 and stkota1 with the answer, and clears stkota2.
' Fractions are written as text of the form #numerator/denominator#, with negative ones enclosed
' between "Í-" and "Ì", and common factors are removed by trial-division scans.
Partial Public Class Form111
    Inherits Form

    '76-80:指数法則

    Public Sub Siki76()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim minus, plus, time, devide, a, b, c, d, n As Integer
        Dim str00 As String = ""
        Dim str01 As String = ""
        Dim str02 As String = ""
        Dim str10 As String = ""
        Dim str As String = ""
        Dim str20 As String = ""
        Dim str30 As String = ""
        Dim str31 As String = ""
        Dim str33 As String = ""
        Dim str40 As String = ""
        Dim str41 As String = ""
        Dim str42 As String = ""
        Dim str50 As String = ""

        ' n picks the letter set: n from 0 through 7 selects x, y, z, and n = 8 selects a, b, c;
        ' only the first two letters appear in the output text.
        n = rnd.Next(0, 9)

        If 0 <= n And n <= 7 Then

            str10 = "x"
            str20 = "y"
            str30 = "z"

        ElseIf n = 8 Then

            str10 = "a"
            str20 = "b"
            str30 = "c"

        End If

        ' a is drawn from ±1..99 and b, c from ±1..9; the draw repeats until a·a·a is divisible by
        ' b·c and |a³/(b·c)| ≤ 99, which makes the answer coefficient a nonzero integer under 100.
        ' Since |b·c| ≤ 81, only |a| ≤ 20 can pass (20³ = 8000 ≤ 8019, 21³ = 9261 is too big). Mod
        ' binds looser than *, so the test reads (a·a·a) Mod (b·c), and Or evaluates both sides.
        Do

            a = rnd.Next(1, 100)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c

        Loop While a * a * a Mod (b * c) <> 0 Or Math.Abs(a * a * a / b / c) > 99

        ' str00 is the first term of the problem; str40 spells the coefficient out as three
        ' repeated factors for the working line. A coefficient of 1 is dropped from both, −1 shows
        ' as a bare minus sign, and other negatives are parenthesised.
        Select Case a
            Case Is < -1
                str00 = "(" + a.ToString + str10 + str20 + ")~"
                str40 = "(" + a.ToString + ")" + "×(" + a.ToString + ")" + "×(" + a.ToString + ")" + "×" + str10 + "~" + str20 + "~"
            Case -1
                str00 = "(-" + str10 + str20 + ")~"
                str40 = "(-1)" + "×(-1)" + "×(-1)" + "×" + str10 + "~" + str20 + "~"
            Case 1
                str00 = "(" + str10 + str20 + ")~"
                str40 = str10 + "~" + str20 + "~"
            Case Is > 1

                str00 = "(" + a.ToString + str10 + str20 + ")~"
                str40 = a.ToString + "×" + a.ToString + "×" + a.ToString + "×" + str10 + "~" + str20 + "~"
        End Select
        ' str01 and str02 are the two divisors; a coefficient of ±1 is shown only by its sign, and
        ' negatives are parenthesised.
        Select Case b
            Case Is < -1
                str01 = "(" + b.ToString + str10 + str20 + "^)"
            Case -1
                str01 = "(-" + str10 + str20 + "^)"
            Case 1
                str01 = str10 + str20 + "^"
            Case Is > 1
                str01 = b.ToString + str10 + str20 + "^"
        End Select
        Select Case c
            Case Is < -1
                str02 = "(" + c.ToString + str10 + str20 + ")"
            Case -1
                str02 = "(-" + str10 + str20 + ")"
            Case 1
                str02 = str10 + str20
            Case Is > 1
                str02 = c.ToString + str10 + str20
        End Select

        ' str31 and str33 are the reciprocals 1/(b…) and 1/(c…) for the working line; a negative
        ' divisor becomes a fraction with |b| or |c| in the denominator, wrapped in Í- … Ì, and a
        ' magnitude of 1 drops the digit.
        Select Case b
            Case Is < -1
                str31 = "Í-#1/" + (-1 * b).ToString + str10 + str20 + "^#Ì"
            Case -1
                str31 = "Í-#1/" + str10 + str20 + "^#Ì"
            Case 1
                str31 = "#1/" + str10 + str20 + "^#"
            Case Is > 1
                str31 = "#1/" + b.ToString + str10 + str20 + "^#"
        End Select

        Select Case c
            Case Is < -1
                str33 = "Í-#1/" + (-1 * c).ToString + str10 + str20 + "#Ì"
            Case -1
                str33 = "Í-#1/" + str10 + str20 + "#Ì"
            Case 1
                str33 = "#1/" + str10 + str20 + "#"
            Case Is > 1
                str33 = "#1/" + c.ToString + str10 + str20 + "#"
        End Select

        ' A single coin flip fixes both the order of the divisors in the problem and the order of
        ' their reciprocals in the working line, so the two always correspond.
        If rnd.Next(0, 2) < 1 Then
            monst0 = str00 + "÷" + str01 + "÷" + str02
            stkota0 = str40 + "×" + str31 + "×" + str33
        Else
            monst0 = str00 + "÷" + str02 + "÷" + str01
            stkota0 = str40 + "×" + str33 + "×" + str31
        End If

        ' Example: a = 2, b = 2, c = −4 passes the loop (8 Mod −8 = 0, 8/2/−4 = −1), so d = −1,
        ' str becomes "-" and the answer is "-x".
        d = a * a * a / b / c
        ' d is never 0 because a is never 0, so these four cases cover every value; ±1 print only
        ' as a sign because a letter follows.
        Select Case d
            Case Is < -1
                str = d.ToString
            Case -1
                str = "-"
            Case 1
                str = ""
            Case Is > 1
                str = d.ToString
        End Select

        ' The answer is the coefficient followed by the first letter alone; stkota1 repeats it.
        mkota0 = str + str10
        stkota1 = mkota0
        stkota2 = ""



    End Sub

    Public Sub Siki77()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim minus, plus, time, devide, a, b, c, d, e, f, h, i, j, k, l, n As Integer
        Dim str00 As String = ""
        Dim str01 As String = ""
        Dim str02 As String = ""
        Dim str10 As String = ""
        Dim str11 As String = ""
        Dim str As String = ""
        Dim str20 As String = ""
        Dim str21 As String = ""
        Dim str22 As String = ""
        Dim str30 As String = ""
        Dim str31 As String = ""
        Dim str32 As String = ""
        Dim str33 As String = ""

        n = rnd.Next(0, 9)

        If 0 <= n And n <= 7 Then
            str10 = "x"
            str11 = "y"
            str20 = "z"
        ElseIf n = 8 Then
            str10 = "a"
            str11 = "b"
            str20 = "c"
        End If

        ' The three coefficients are a/e, b/f and c/h, with numerators ±1..9 and denominators
        ' 1..9. The answer (a/e)÷(b/f)÷(c/h) equals a·h·f/(e·c·b), and the loop redraws until that
        ' fraction, once reduced, has both parts below 100 in size.
        Do

            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            e = rnd.Next(1, 10)
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            f = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            h = rnd.Next(1, 10)
            j = a * h * f
            k = e * c * b

            ' The scan keeps the largest i up to 100 that divides both j and k; a zero remainder
            ' is detected whatever the signs. A second pass follows because the common factor can
            ' exceed 100: for j = k = 729 the first pass divides by 81 and the second by 9.
            l = 1
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            j = j / l
            k = k / l
            l = 1
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            j = j / l
            k = k / l

        Loop While Math.Abs(j) >= 100 Or Math.Abs(k) >= 100

        ' After the loop a/e is reduced by itself; scanning to 10 suffices because both are at
        ' most 9, e.g. a = −6, e = 4 gives l = 2 and −3/2. The answer fraction keeps its value
        ' under this reduction.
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

        ' A denominator of 1 prints an integer coefficient (sign only for ±1, negatives
        ' parenthesised); otherwise #|a|/e# is printed, wrapped in Í- … Ì when a is negative.
        If e = 1 Then
            Select Case a
                Case Is < -1
                    str00 = "(" + a.ToString + str10 + str11 + ")"
                Case -1
                    str00 = "(-" + str10 + str11 + ")"
                Case 1
                    str00 = str10 + str11
                Case Is > 1
                    str00 = a.ToString + str10 + str11
            End Select
        Else
            If a < 0 Then
                str00 = "Í-#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + str10 + str11 + "Ì"
            Else
                str00 = "#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + str10 + str11
            End If
        End If

        ' Same reduction and formatting for b/f, but this term carries only the second letter.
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
        If f = 1 Then
            Select Case b
                Case Is < -1
                    str01 = "(" + b.ToString + str11 + ")"
                Case -1
                    str01 = "(-" + str11 + ")"
                Case 1
                    str01 = str11
                Case Is > 1
                    str01 = b.ToString + str11
            End Select
        Else
            If b < 0 Then
                str01 = "Í-#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + str11 + "Ì"
            Else
                str01 = "#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + str11
            End If
        End If

        ' Same for c/h, attached to the first letter only.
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
                    str02 = "(" + c.ToString + str10 + ")"
                Case -1
                    str02 = "(-" + str10 + ")"
                Case 1
                    str02 = str10
                Case Is > 1
                    str02 = c.ToString + str10
            End Select
        Else
            If c < 0 Then
                str02 = "Í-#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + str10 + "Ì"
            Else
                str02 = "#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + str10
            End If
        End If

        ' str31 is the reciprocal of the second term: with f = 1 it is 1 over b and the letter;
        ' otherwise f goes on top and |b| below, the digit omitted when |b| = 1. Negative b is
        ' shown through the Í- … Ì wrapper, not in the numerator.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    str31 = "Í-#1/" + (-1 * b).ToString + str11 + "#Ì"
                Case -1
                    str31 = "Í-#1/" + str11 + "#Ì"
                Case 1
                    str31 = "#1/" + str11 + "#"
                Case Is > 1
                    str31 = "#1/" + b.ToString + str11 + "#"
            End Select
        Else
            If b < 0 Then
                str31 = "Í-#" + f.ToString + "/" + Math.Abs(b).ToString + str11 + "#Ì"
                If Math.Abs(b) = 1 Then
                    str31 = "Í-#" + f.ToString + "/" + str11 + "#Ì"
                End If
            Else
                str31 = "#" + f.ToString + "/" + Math.Abs(b).ToString + str11 + "#"
                If Math.Abs(b) = 1 Then
                    str31 = "#" + f.ToString + "/" + str11 + "#"
                End If
            End If
        End If

        ' str33 is the reciprocal of the third term, built the same way from h and c.
        If h = 1 Then
            Select Case c
                Case Is < -1
                    str33 = "Í-#1/" + (-1 * c).ToString + str10 + "#Ì"
                Case -1
                    str33 = "Í-#1/" + str10 + "#Ì"
                Case 1
                    str33 = "#1/" + str10 + "#"
                Case Is > 1
                    str33 = "#1/" + c.ToString + str10 + "#"
            End Select
        Else
            If c < 0 Then
                str33 = "Í-#" + h.ToString + "/" + Math.Abs(c).ToString + str10 + "#Ì"
                If Math.Abs(c) = 1 Then
                    str33 = "Í-#" + h.ToString + "/" + str10 + "#Ì"
                End If
            Else
                str33 = "#" + h.ToString + "/" + Math.Abs(c).ToString + str10 + "#"
                If Math.Abs(c) = 1 Then
                    str33 = "#" + h.ToString + "/" + str10 + "#"
                End If
            End If
        End If
        If rnd.Next(0, 2) < 1 Then
            monst0 = str00 + "÷" + str01 + "÷" + str02
            stkota0 = str00 + "×" + str31 + "×" + str33
        Else
            monst0 = str00 + "÷" + str02 + "÷" + str01
            stkota0 = str00 + "×" + str33 + "×" + str31
        End If
        ' The answer fraction is recomputed from the reduced coefficients. Negating both parts
        ' when k < 0 keeps the denominator positive, so any sign sits on the numerator.
        j = a * h * f
        k = e * c * b
        If k < 0 Then
            j = -1 * j
            k = -1 * k
        End If
        ' Two reduction passes as in the loop; afterwards the loop variable i is reused to hold
        ' the reduced denominator.
        l = 1
        For i = 1 To 100
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        j = j / l
        k = k / l
        l = 1
        For i = 1 To 100
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        d = j / l
        i = k / l

        ' No letter follows this answer, so ±1 are written as "-1" and "1". Example: a/e = 2/3,
        ' b/f = −4, c/h = 3/2 gives j = 4, k = −36, flipped to −4/36 and reduced by 4 to −1/9, so
        ' mkota0 = "-#1/9#". Negative fractional answers carry a leading "-" without the Í
        ' wrapper.
        If i = 1 Then
            Select Case d
                Case Is < -1
                    str = d.ToString
                Case -1
                    str = "-1"
                Case 1
                    str = "1"
                Case Is > 1
                    str = d.ToString
            End Select
        Else
            If d < 0 Then
                str = "-#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            Else
                str = "#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            End If
        End If
        mkota0 = str
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    Public Sub Siki78()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim plus, minus, time, devide, a, b, c, d, e, f, h, i, j, k, l, n As Integer
        Dim str00 As String = ""
        Dim str01 As String = ""
        Dim str02 As String = ""
        Dim str10 As String = ""
        Dim str11 As String = ""
        Dim str As String = ""
        Dim str20 As String = ""
        Dim str21 As String = ""
        Dim str22 As String = ""
        Dim str30 As String = ""
        Dim str31 As String = ""
        Dim str32 As String = ""
        Dim str33 As String = ""

        n = rnd.Next(0, 9)

        If 0 <= n And n <= 7 Then
            str10 = "x"
            str11 = "y"
            str20 = "z"
        ElseIf n = 8 Then
            str10 = "a"
            str11 = "b"
            str20 = "c"
        End If
        ' Same draws, size limit and two-pass reduction as Siki77; the answer fraction is again
        ' a·h·f/(e·c·b).
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            e = rnd.Next(1, 10)
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            f = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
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
            l = 1
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            j = j / l
            k = k / l

        Loop While Math.Abs(j) >= 100 Or Math.Abs(k) >= 100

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

        ' Formatting follows Siki77, except that the first term carries str10, "~", str11 and the
        ' second term carries both letters.
        If e = 1 Then
            Select Case a
                Case Is < -1
                    str00 = "(" + a.ToString + str10 + "~" + str11 + ")"
                Case -1
                    str00 = "(-" + str10 + "~" + str11 + ")"
                Case 1
                    str00 = str10 + "~" + str11
                Case Is > 1
                    str00 = a.ToString + str10 + "~" + str11
            End Select
        Else
            If a < 0 Then
                str00 = "Í-#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + str10 + "~" + str11 + "Ì"
            Else
                str00 = "#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + str10 + "~" + str11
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
        If f = 1 Then
            Select Case b
                Case Is < -1
                    str01 = "(" + b.ToString + str10 + str11 + ")"
                Case -1
                    str01 = "(-" + str10 + str11 + ")"
                Case 1
                    str01 = str10 + str11
                Case Is > 1
                    str01 = b.ToString + str10 + str11
            End Select
        Else
            If b < 0 Then
                str01 = "Í-#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + str10 + str11 + "Ì"
            Else
                str01 = "#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + str10 + str11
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
                    str02 = "(" + c.ToString + str10 + ")"
                Case -1
                    str02 = "(-" + str10 + ")"
                Case 1
                    str02 = str10
                Case Is > 1
                    str02 = c.ToString + str10
            End Select
        Else
            If c < 0 Then
                str02 = "Í-#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + str10 + "Ì"
            Else
                str02 = "#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + str10
            End If
        End If

        ' The reciprocals are built as in Siki77, with both letters in the second one.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    str31 = "Í-#1/" + (-1 * b).ToString + str10 + str11 + "#Ì"
                Case -1
                    str31 = "Í-#1/" + str10 + str11 + "#Ì"
                Case 1
                    str31 = "#1/" + str10 + str11 + "#"
                Case Is > 1
                    str31 = "#1/" + b.ToString + str10 + str11 + "#"
            End Select
        Else
            If b < 0 Then
                str31 = "Í-#" + f.ToString + "/" + Math.Abs(b).ToString + str10 + str11 + "#Ì"
                If Math.Abs(b) = 1 Then
                    str31 = "Í-#" + f.ToString + "/" + str10 + str11 + "#Ì"
                End If
            Else
                str31 = "#" + f.ToString + "/" + Math.Abs(b).ToString + str10 + str11 + "#"
                If Math.Abs(b) = 1 Then
                    str31 = "#" + f.ToString + "/" + str10 + str11 + "#"
                End If
            End If
        End If

        If h = 1 Then
            Select Case c
                Case Is < -1
                    str33 = "Í-#1/" + (-1 * c).ToString + str10 + "#Ì"
                Case -1
                    str33 = "Í-#1/" + str10 + "#Ì"
                Case 1
                    str33 = "#1/" + str10 + "#"
                Case Is > 1
                    str33 = "#1/" + c.ToString + str10 + "#"
            End Select
        Else
            If c < 0 Then
                str33 = "Í-#" + h.ToString + "/" + Math.Abs(c).ToString + str10 + "#Ì"
                If Math.Abs(c) = 1 Then
                    str33 = "Í-#" + h.ToString + "/" + str10 + "#Ì"
                End If
            Else
                str33 = "#" + h.ToString + "/" + Math.Abs(c).ToString + str10 + "#"
                If Math.Abs(c) = 1 Then
                    str33 = "#" + h.ToString + "/" + str10 + "#"
                End If
            End If
        End If
        If rnd.Next(0, 2) < 1 Then
            monst0 = str00 + "÷" + str01 + "÷" + str02
            stkota0 = str00 + "×" + str31 + "×" + str33
        Else
            monst0 = str00 + "÷" + str02 + "÷" + str01
            stkota0 = str00 + "×" + str33 + "×" + str31
        End If
        ' The answer is computed as in Siki77, but here it is followed by the first letter, so ±1
        ' print as "-" and "" instead of digits.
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
        l = 1
        For i = 1 To 100
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        d = j / l
        i = k / l

        ' Example: a reduced answer of 3/2 prints "#3/2#x", and an answer of −1 prints "-x" (or
        ' "-a").
        If i = 1 Then
            Select Case d
                Case Is < -1
                    str = d.ToString
                Case -1
                    str = "-"
                Case 1
                    str = ""
                Case Is > 1
                    str = d.ToString
            End Select
        Else
            If d < 0 Then
                str = "-#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            Else
                str = "#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            End If
        End If
        mkota0 = str + str10
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    Public Sub Siki79()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim minus, plus, time, devide, a, b, c, d, e, f, h, i, j, k, l, n As Integer
        Dim str00 As String = ""
        Dim str01 As String = ""
        Dim str02 As String = ""
        Dim str10 As String = ""
        Dim str11 As String = ""
        Dim str As String = ""
        Dim str20 As String = ""
        Dim str21 As String = ""
        Dim str22 As String = ""
        Dim str30 As String = ""
        Dim str31 As String = ""
        Dim str32 As String = ""
        Dim str33 As String = ""

        n = rnd.Next(0, 9)

        If 0 <= n And n <= 7 Then
            str10 = "x"
            str11 = "y"
            str20 = "z"
        ElseIf n = 8 Then
            str10 = "a"
            str11 = "b"
            str20 = "c"
        End If

        ' b/f and c/h are drawn and reduced first. a/e is then set to b·b·c·m over f·f·h, where m
        ' is the value returned by rnd.Next(1, 6), so dividing a/e by (b/f)² and by c/h leaves
        ' exactly m. The pair is reduced, and everything is redrawn while either part is 100 or
        ' more.
        Do

            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            f = rnd.Next(1, 10)
            ' Scanning to 10 is enough here because |b| and f are at most 9.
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
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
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
            ' Example: b = 2, f = 1, c = −3, h = 1, m = 2 give a = −24 and e = 1, which passes the
            ' size check.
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
            l = 1
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            a = j / l
            e = k / l

        Loop While Math.Abs(a) >= 100 Or Math.Abs(e) >= 100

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

        ' The first term ends with "^" after the second letter; integer and fraction cases are
        ' otherwise handled as in Siki78.
        If e = 1 Then
            Select Case a
                Case Is < -1
                    str00 = "(" + a.ToString + str10 + "~" + str11 + "^)"
                Case -1
                    str00 = "(-" + str10 + "~" + str11 + "^)"
                Case 1
                    str00 = str10 + "~" + str11 + "^"
                Case Is > 1
                    str00 = a.ToString + str10 + "~" + str11 + "^"
            End Select
        Else
            If a < 0 Then
                str00 = "Í-#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + str10 + "~" + str11 + "^Ì"
            Else
                str00 = "#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + str10 + "~" + str11 + "^"
            End If
        End If

        ' b/f was already reduced inside the loop, so this scan finds l = 1 and leaves the pair
        ' unchanged.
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
        ' For every b other than 1, positive ones included, the coefficient and first letter are
        ' parenthesised before the trailing "^". Fractions of either sign get the Í … ÌÒ wrapper,
        ' with "-" added inside for negatives.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    str01 = "(" + b.ToString + str10 + ")^"
                Case -1
                    str01 = "(-" + str10 + ")^"
                Case 1
                    str01 = str10 + "^"
                Case Is > 1
                    str01 = "(" + b.ToString + str10 + ")^"
            End Select
        Else
            If b < 0 Then
                str01 = "Í-#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + str10 + "ÌÒ"
            Else
                str01 = "Í#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + str10 + "ÌÒ"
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
        ' The third term carries only the second letter and is formatted like the divisors in
        ' Siki77.
        If h = 1 Then
            Select Case c
                Case Is < -1
                    str02 = "(" + c.ToString + str11 + ")"
                Case -1
                    str02 = "(-" + str11 + ")"
                Case 1
                    str02 = str11
                Case Is > 1
                    str02 = c.ToString + str11
            End Select
        Else
            If c < 0 Then
                str02 = "Í-#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + str11 + "Ì"
            Else
                str02 = "#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + str11
            End If
        End If

        ' str31 is the reciprocal of the squared second term, f² over b² with the letter. Both
        ' squares are positive, so no sign wrapper is needed; b² is omitted when |b| = 1, e.g. b =
        ' −2, f = 3 gives "#9/4x^#".
        If f = 1 Then
            str31 = "#1/" + (b * b).ToString + str10 + "^#"
            If Math.Abs(b) = 1 Then
                str31 = "#1/" + str10 + "^#"
            End If

        Else
            str31 = "#" + (f * f).ToString + "/" + (b * b).ToString + str10 + "^#"
            If Math.Abs(b) = 1 Then
                str31 = "#" + (f * f).ToString + "/" + str10 + "^#"
            End If

        End If

        ' str33 is the reciprocal of the third term, built from h and c with the second letter.
        If h = 1 Then
            Select Case c
                Case Is < -1
                    str33 = "Í-#1/" + (-1 * c).ToString + str11 + "#Ì"
                Case -1
                    str33 = "Í-#1/" + str11 + "#Ì"
                Case 1
                    str33 = "#1/" + str11 + "#"
                Case Is > 1
                    str33 = "#1/" + c.ToString + str11 + "#"
            End Select
        Else
            If c < 0 Then
                str33 = "Í-#" + h.ToString + "/" + Math.Abs(c).ToString + str11 + "#Ì"
                If Math.Abs(c) = 1 Then
                    str33 = "Í-#" + h.ToString + "/" + str11 + "#Ì"
                End If
            Else
                str33 = "#" + h.ToString + "/" + Math.Abs(c).ToString + str11 + "#"
                If Math.Abs(c) = 1 Then
                    str33 = "#" + h.ToString + "/" + str11 + "#"
                End If
            End If
        End If
        If rnd.Next(0, 2) < 1 Then
            monst0 = str00 + "÷" + str01 + "÷" + str02
            stkota0 = str00 + "×" + str31 + "×" + str33
        Else
            monst0 = str00 + "÷" + str02 + "÷" + str01
            stkota0 = str00 + "×" + str33 + "×" + str31
        End If
        ' j/k equals a·h·f²/(e·c·b²), which by the construction of a and e reduces to m over 1.
        ' Tracing the example: j = −24, k = −12, flipped to 24/12, reduced by 12 to 2/1, so the
        ' answer is "2xy".
        j = a * h * f * f
        k = e * c * b * b

        If k < 0 Then
            j = -1 * j
            k = -1 * k
        End If
        l = 1
        ' After the sign flip k is positive, so scanning from 1 to k reaches the full common
        ' factor in one pass; the following pass then finds l = 1.
        For i = 1 To k
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        j = j / l
        k = k / l
        l = 1
        For i = 1 To 100
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        d = j / l
        i = k / l

        ' With i = 1 the coefficient prints as an integer; d = 1 prints nothing, so the answer is
        ' just the two letters.
        If i = 1 Then
            Select Case d
                Case Is < -1
                    str = d.ToString
                Case -1
                    str = "-"
                Case 1
                    str = ""
                Case Is > 1
                    str = d.ToString
            End Select
        Else
            If d < 0 Then
                str = "-#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            Else
                str = "#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            End If
        End If
        ' The answer is the coefficient followed by both letters; stkota1 repeats it and stkota2
        ' is cleared.
        mkota0 = str + str10 + str11
        stkota1 = mkota0
        stkota2 = ""

    End Sub

End Class
