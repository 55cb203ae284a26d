' Builds randomized practice problems on multiplying, dividing and squaring monomials, one problem
' per Siki method. Each method calls syoki, sets miti(1) and the prompt in monst(0), then draws
' signed coefficients and a letter set from the form's rnd. It writes the problem expression to
' monst0, the simplified result to mkota0 and the worked step lines to stkota0 through stkota2, so
' each call replaces whatever the previous problem left in those fields. The strings use the
' form's own markup: #n/d# wraps a fraction, a trailing ^ marks a square (the results square the
' matching coefficient), and Í…Ì wraps some signed fractions. Fractional coefficients are reduced
' with a small greatest-common-divisor loop before they are formatted.
Partial Public Class Form104
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Product of two monomials with possibly fractional coefficients, one in the squared letter x3
    ''' and one in y3, so the result carries x3 followed by y3. Example: -3/2·x^ times 4/3·y gives a
    ''' = -12, b = 6; the divisor search finds 6, leaving -2 over 1, so mkota0 = "-2x^y".
    ''' </summary>
    Sub Siki26()
        Call syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim i, j, x1, x2, y1, y2, a, b, c As Integer
        Dim x, y, z, x3, y3, x4, y4, x5, y5 As String
        x = ""
        y = ""
        z = ""
        x3 = ""
        y3 = ""
        x4 = ""
        x5 = ""
        y4 = ""
        y5 = ""

        ' rnd.Next(0, 10) returns 0 to 9, so the x/y letter set is picked eight times in ten and
        ' each of the other two sets once in ten.
        i = rnd.Next(0, 10)
        If 0 <= i And i <= 7 Then
            z = "x"
            x3 = "x^"
            y3 = "y"
        ElseIf i = 8 Then
            z = "a"
            x3 = "a^"
            y3 = "b"
        ElseIf i = 9 Then
            z = "ab"
            x3 = "a^b^"
            y3 = "c"
        End If

        'はじめの文字
        x1 = rnd.Next(1, 10)
        ' Coin flip: Next(0, 2) yields 0 or 1, so the coefficient turns negative half the time.
        If rnd.Next(0, 2) < 1 Then
            x1 = -1 * x1
        End If
        ' A drawn 1 becomes -1 before reduction, but a coefficient of 1 can still come out of the
        ' reduction (x1 = 3, x2 = 3 reduces to 1/1), which is why the Case Is = 1 branches exist.
        If x1 = 1 Then
            x1 = -1
        End If
        x2 = rnd.Next(1, 10)

        a = x1
        b = x2
        c = 1
        ' Keeps the largest j from 1 to 10 that divides both numbers; since both magnitudes are at
        ' most 9 this is their greatest common divisor. j = 1 always divides, so c is never 0.
        ' Example: -6 and 4 give c = 2, turning the fraction into -3/2. Mod of a negative number
        ' still gives 0 for an exact divisor.
        For j = 1 To 10
            If a Mod j = 0 And b Mod j = 0 Then
                c = j
            End If
        Next j
        ' Integer / Integer yields a Double here, but c divides a and b exactly, so storing the
        ' result back in an Integer loses nothing.
        a = a / c
        b = b / c
        x1 = a
        x2 = b

        'ここから
        Do
            y1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                y1 = -1 * y1
            End If
            y2 = rnd.Next(1, 10)
            a = y1
            b = y2
            c = 1
            For j = 1 To 10
                If a Mod j = 0 And b Mod j = 0 Then
                    c = j
                End If
            Next j
            a = a / c
            b = b / c
        Loop Until b <> 1
        y1 = a
        y2 = b
        'ここまでは二問とも共通

        If x2 = 1 Then
            Select Case x1
                Case Is < -1
                    x = "(" + x1.ToString() + x3 + ")"
                    x4 = "(" + x1.ToString() + ")×"
                Case Is = -1
                    x = "(-" + x3 + ")"
                    x4 = "(-1)×"
                Case Is = 1
                    x = x3
                    x4 = ""
                Case Is > 1
                    x = "(" + x1.ToString() + x3 + ")"
                    x4 = x1.ToString() + "×"
            End Select
        Else
            If x1 < 0 Then
                x = "Í-#" + Math.Abs(x1).ToString() + "/" + x2.ToString() + "#" + x3 + "Ì"
                x4 = "Í-#" + Math.Abs(x1).ToString() + "/" + x2.ToString() + "#Ì×"
            Else
                x = "Í#" + Math.Abs(x1).ToString() + "/" + x2.ToString() + "#" + x3 + "Ì"
                x4 = "#" + Math.Abs(x1).ToString() + "/" + x2.ToString() + "#×"
            End If
        End If


        ' The second factor's coefficient is drawn and reduced the same way, but a drawn 1 is kept
        ' here, so it may print as the bare letter y3.
        y1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            y1 = -1 * y1
        End If
        y2 = rnd.Next(1, 10)
        a = y1
        b = y2
        c = 1
        For j = 1 To 10
            If a Mod j = 0 And b Mod j = 0 Then
                c = j
            End If
        Next j
        y1 = a / c
        y2 = b / c

        If y2 = 1 Then
            Select Case y1
                Case Is < -1
                    y = "(" + y1.ToString() + y3 + ")"
                    y5 = "(" + y1.ToString() + ")×"
                Case Is = -1
                    y = "(-" + y3 + ")"
                    y5 = "(-1)×"
                Case Is = 1
                    y = y3
                    y5 = ""
                Case Is > 1
                    y = y1.ToString() + y3
                    y5 = y1.ToString() + "×"
            End Select
        Else
            If y1 < 0 Then
                y = "Í-#" + Math.Abs(y1).ToString() + "/" + y2.ToString() + "#" + y3 + "Ì"
                y5 = "Í-#" + Math.Abs(y1).ToString() + "/" + y2.ToString() + "#Ì×"
            Else
                y = "#" + Math.Abs(y1).ToString() + "/" + y2.ToString() + "#" + y3
                y5 = "#" + Math.Abs(y1).ToString() + "/" + y2.ToString() + "#×"
            End If
        End If

        ' The two factors appear in random order; the result does not depend on the order.
        If rnd.Next(0, 2) < 1 Then
            monst0 = x + "×" + y
        Else
            monst0 = y + "×" + x
        End If

        a = x1 * y1
        b = x2 * y2
        c = 1
        ' The product numerator and denominator can reach 81 in magnitude, so the divisor search
        ' runs to 100 instead of 10. Example: 2·9 over 3·6 is 18/18, reduced by 18 to 1/1.
        For j = 1 To 100
            If a Mod j = 0 And b Mod j = 0 Then
                c = j
            End If
        Next j
        a = a / c
        b = b / c

        ' Formatted like the factors, but negatives are not bracketed; in a fraction result the
        ' minus sign sits in front of #…#.
        If b = 1 Then
            Select Case a
                Case Is < -1
                    mkota0 = a.ToString() + x3 + y3
                Case Is = -1
                    mkota0 = "-" + x3 + y3
                Case Is = 1
                    mkota0 = x3 + y3
                Case Is > 1
                    mkota0 = a.ToString() + x3 + y3
            End Select
        Else
            If a < 0 Then
                mkota0 = "-#" + Math.Abs(a).ToString() + "/" + b.ToString() + "#" + x3 + y3
            Else
                mkota0 = "#" + Math.Abs(a).ToString() + "/" + b.ToString() + "#" + x3 + y3
            End If
        End If

        ' First step line: both coefficient parts followed by the letters joined by ×; the second
        ' step line is the result, and stkota2 stays blank because no third line is used.
        stkota0 = x4 + y5 + x3 + "×" + y3
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Divides a two-letter monomial by a one-letter monomial that divides it exactly: x1 is built
    ''' as y1 * z1, so the quotient coefficient is always z1. Example: y1 = -3, z1 = 4 gives
    ''' "-12xy÷(-3y)" with result "4x".
    ''' </summary>
    Sub Siki27()
        Call syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim x1, y1, z1 As Integer
        Dim x, y, z, x2, y2, x3, x4, x5 As String
        x = ""
        y = ""
        z = ""
        x2 = ""
        y2 = ""
        x3 = ""
        x4 = ""
        x5 = ""

        ' Next(0, 9) yields 0 to 8, so the x/y pair is used eight times in nine and a/b once.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                z = "x"
                x2 = "y"
            Case 8
                z = "a"
                x2 = "b"
        End Select

        y1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            y1 = -1 * y1
        End If
        z1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            z1 = -1 * z1
        End If
        ' Making the dividend's coefficient a product of the divisor's guarantees an integer
        ' quotient; x1 lies between -81 and 81 and is never 0.
        x1 = y1 * z1

        ' Coin flip between dividing by the second letter x2, leaving z in the result, and
        ' dividing by the first letter z, leaving x2.
        If rnd.Next(0, 2) < 1 Then
            Select Case x1
                Case Is < -1
                    x = x1.ToString() + z + x2
                    ' x4 is the numerator of the expanded fraction: the absolute coefficient and
                    ' both letters joined by ×. The sign is added later from x1 * y1.
                    x4 = Math.Abs(x1).ToString() + "× " + z + "× " + x2
                Case Is = -1
                    x = "-" + z + x2
                    x4 = "" + z + "× " + x2
                Case Is = 1
                    x = "" + z + x2
                    x4 = z + "× " + x2
                Case Is > 1
                    x = x1.ToString() + z + x2
                    x4 = Math.Abs(x1).ToString() + "× " + z + "× " + x2
            End Select

            Select Case y1
                Case Is < -1
                    y = "(" + y1.ToString() + x2 + ")"
                    ' x3 is the divisor's reciprocal as a fraction, so stkota0 can rewrite the
                    ' division as multiplication by it.
                    x3 = "Í-#1/" + (-1 * y1).ToString() + x2 + "#Ì"
                    x5 = Math.Abs(y1).ToString() + "× " + x2
                Case Is = -1
                    y = "(-" + x2 + ")"
                    x3 = "Í-#1/" + x2 + "#Ì"
                    x5 = "" + x2
                Case Is = 1
                    y = "" + x2
                    x3 = "#1/" + x2 + "#"
                    x5 = "" + x2
                Case Is > 1
                    y = y1.ToString() + x2
                    x3 = "#1/" + y1.ToString() + x2 + "#"
                    x5 = Math.Abs(y1).ToString() + "× " + x2
            End Select

            monst0 = x + "÷" + y

            Select Case z1
                Case Is < -1
                    mkota0 = z1.ToString() + z
                Case Is = -1
                    mkota0 = "-" + z
                Case Is = 1
                    mkota0 = z
                Case Is > 1
                    mkota0 = z1.ToString() + z
            End Select

            stkota0 = x + "×" + x3
            ' The quotient is negative exactly when x1 and y1 have opposite signs, and x4 and x5
            ' hold only absolute values, so this sign test supplies the minus. Example: x1 = -12,
            ' y1 = -3 gives a positive product and "#12× x× y/3× y#".
            If x1 * y1 < 0 Then
                stkota1 = "-#" + x4 + "/" + x5 + "#"
            Else
                stkota1 = "#" + x4 + "/" + x5 + "#"
            End If
            stkota2 = mkota0

        Else
            ' Same construction as the branch above with the letters' roles swapped: the divisor
            ' uses z, so the quotient keeps x2.
            Select Case x1
                Case Is < -1
                    x = x1.ToString() + z + x2
                    x4 = Math.Abs(x1).ToString() + "× " + z + "× " + x2
                Case Is = -1
                    x = "-" + z + x2
                    x4 = "" + z + "× " + x2
                Case Is = 1
                    x = "" + z + x2
                    x4 = z + "× " + x2
                Case Is > 1
                    x = x1.ToString() + z + x2
                    x4 = Math.Abs(x1).ToString() + "× " + z + "× " + x2
            End Select

            Select Case y1
                Case Is < -1
                    y = "(" + y1.ToString() + z + ")"
                    x3 = "Í-#1/" + (-1 * y1).ToString() + z + "#Ì"
                    x5 = Math.Abs(y1).ToString() + "× " + z
                Case Is = -1
                    y = "(-" + z + ")"
                    x3 = "Í-#1/" + z + "#Ì"
                    x5 = "" + z
                Case Is = 1
                    y = "" + z
                    x3 = "#1/" + z + "#"
                    x5 = "" + z
                Case Is > 1
                    y = y1.ToString() + z
                    x3 = "#1/" + y1.ToString() + z + "#"
                    x5 = Math.Abs(y1).ToString() + "× " + z
            End Select

            monst0 = x + "÷" + y

            Select Case z1
                Case Is < -1
                    mkota0 = z1.ToString() + x2
                Case Is = -1
                    mkota0 = "-" + x2
                Case Is = 1
                    mkota0 = x2
                Case Is > 1
                    mkota0 = z1.ToString() + x2
            End Select

            stkota0 = x + "×" + x3
            If x1 * y1 < 0 Then
                stkota1 = "-#" + x4 + "/" + x5 + "#"
            Else
                stkota1 = "#" + x4 + "/" + x5 + "#"
            End If
            stkota2 = mkota0


        End If

    End Sub

    ''' <summary>
    ''' Divides a squared-letter monomial by a one-letter monomial in the same letter; as in Siki27,
    ''' x1 = y1 * z1 makes the quotient exactly z1 times the letter. Example: y1 = 2, z1 = -5 gives
    ''' "-10x^÷2x" with result "-5x".
    ''' </summary>
    Sub Siki28()
        Call syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim x1, y1, z1 As Integer
        Dim x, y, z, x2, x3, x4, x5 As String
        x = ""
        y = ""
        z = ""
        x2 = ""
        x3 = ""
        x4 = ""
        x5 = ""

        Select Case rnd.Next(0, 9)
            Case 0 To 7
                z = "x"
                x2 = "y"
            Case 8
                z = "a"
                x2 = "b"
        End Select

        y1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            y1 = -1 * y1
        End If
        z1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            z1 = -1 * z1
        End If
        x1 = y1 * z1

        Select Case x1
            Case Is < -1
                x = x1.ToString() + z + "^"
                ' The expanded numerator writes the square as the letter twice, so one letter
                ' cancels against the divisor's single letter in the step shown.
                x4 = Math.Abs(x1).ToString() + "× " + z + "× " + z
            Case Is = -1
                x = "-" + z + "^"
                x4 = z + "× " + z
            Case Is = 1
                x = z + "^"
                x4 = z + "× " + z
            Case Is > 1
                x = x1.ToString() + z + "^"
                x4 = Math.Abs(x1).ToString() + "× " + z + "× " + z
        End Select

        Select Case y1
            Case Is < -1
                y = "(" + y1.ToString() + z + ")"
                ' x2 is reassigned here to the divisor's reciprocal, replacing the letter it got
                ' from the selection above; stkota0 uses this fraction form.
                x2 = "Í-#1/" + (-1 * y1).ToString() + z + "#Ì"
                x5 = Math.Abs(y1).ToString() + "× " + z
            Case Is = -1
                y = "(-" + z + ")"
                x2 = "Í-#1/" + z + "#Ì"
                x5 = z
            Case Is = 1
                y = z
                x2 = "#1/" + z + "#"
                x5 = z
            Case Is > 1
                y = y1.ToString() + z
                x2 = "#1/" + y1.ToString() + z + "#"
                x5 = Math.Abs(y1).ToString() + "× " + z
        End Select

        monst0 = x + "÷" + y

        Select Case z1
            Case Is < -1
                mkota0 = z1.ToString() + z
            Case Is = -1
                mkota0 = "-" + z
            Case Is = 1
                mkota0 = z
            Case Is > 1
                mkota0 = z1.ToString() + z
        End Select

        stkota0 = x + "×" + x2
        ' As in Siki27, the sign of x1 * y1 decides whether the expanded fraction of absolute
        ' values gets a leading minus.
        If x1 * y1 < 0 Then
            stkota1 = "-#" + x4 + "/" + x5 + "#"
        Else
            stkota1 = "#" + x4 + "/" + x5 + "#"
        End If
        stkota2 = mkota0

    End Sub

    ''' <summary>
    ''' Product of two single-letter monomials in the same letter z, giving the squared form x2 with
    ''' coefficient y1 * z1. Example: y1 = -2, z1 = 3 gives "(-2x)×3x" → "-6x^".
    ''' </summary>
    Sub Siki29()
        Call syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim i, x1, y1, z1 As Integer
        Dim x, y, z, x2, y2, x3, x4, x5 As String
        x = ""
        y = ""
        z = ""
        x2 = ""
        y2 = ""
        x3 = ""
        x4 = ""
        x5 = ""

        i = rnd.Next(0, 10)
        If 0 <= i And i <= 7 Then
            z = "x"
            x2 = "x^"
            y2 = "y"
        ElseIf i = 8 Then
            z = "a"
            x2 = "a^"
            y2 = "b"
        ElseIf i = 9 Then
            z = "ab"
            x2 = "a^b^"
            y2 = "c"
        End If

        y1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            y1 = -1 * y1
        End If
        ' A drawn 1 becomes -1, so neither factor's coefficient is ever 1. The product can still
        ' be 1 when both are -1, and the Case Is = 1 below then prints only the squared letter.
        If y1 = 1 Then
            y1 = -1
        End If
        z1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            z1 = -1 * z1
        End If
        If z1 = 1 Then
            z1 = -1
        End If

        Select Case y1
            Case Is < -1
                x = "(" + y1.ToString() + z + ")"
                x4 = "(" + y1.ToString() + ")×"
            Case Is = -1
                x = "(-" + z + ")"
                x4 = "(-1)×"
            Case Is = 1
                x = z
                x4 = ""
            Case Is > 1
                x = y1.ToString() + z
                x4 = y1.ToString() + "×"
        End Select

        Select Case z1
            Case Is < -1
                y = "(" + z1.ToString() + z + ")"
                x5 = "(" + z1.ToString() + ")×"
            Case Is = -1
                y = "(-" + z + ")"
                x5 = "(-1)×"
            Case Is = 1
                y = z
                x5 = ""
            Case Is > 1
                y = z1.ToString() + z
                x5 = z1.ToString() + "×"
        End Select

        monst0 = x + "×" + y

        ' i is reused for the product coefficient after its earlier use choosing the letter set.
        i = y1 * z1

        Select Case i
            Case Is < -1
                mkota0 = i.ToString() + x2
            Case Is = -1
                mkota0 = "-" + x2
            Case Is = 1
                mkota0 = x2
            Case Is > 1
                mkota0 = i.ToString() + x2
        End Select


        ' Step line: the two coefficient parts, then z×z showing the square as a product.
        stkota0 = x4 + x5 + z + "×" + z
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Squares a bracketed single-letter monomial: monst0 is the bracket followed by ^, and the
    ''' result is x1 squared times the squared letter. Example: x1 = -3 gives "(-3x)^" → "9x^".
    ''' </summary>
    Sub Siki30()
        Call syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim x1, y1 As Integer
        Dim x, y, z, x2, y2 As String
        x = ""
        y = ""
        z = ""
        x2 = ""
        y2 = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 7
                z = "x"
                x2 = "x^"
                y2 = "y"
            Case 8
                z = "a"
                x2 = "a^"
                y2 = "b"
            Case 9
                z = "ab"
                x2 = "a^b^"
                y2 = "c"
        End Select

        x1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            x1 = -1 * x1
        End If
        ' Since a drawn 1 becomes -1, x1 is never 1; the bracket is written even for positive
        ' coefficients so the ^ applies to the whole term.
        If x1 = 1 Then
            x1 = -1
        End If
        y1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            y1 = -1 * y1
        End If
        If y1 = 1 Then
            y1 = -1
        End If

        Select Case x1
            Case Is < -1
                x = "(" + x1.ToString() + z + ")"
            Case Is = -1
                x = "(-" + z + ")"
            Case Is = 1
                x = "(" + z + ")"
            Case Is > 1
                x = "(" + x1.ToString() + z + ")"
        End Select

        monst0 = x + "^"

        mkota0 = (x1 * x1).ToString() + x2

        ' Only x1 = -1 squares to 1; the coefficient is then dropped and only the squared letter
        ' remains.
        If x1 * x1 = 1 Then
            mkota0 = x2
        End If

        ' The square is written out as the bracket multiplied by itself.
        stkota0 = x + "×" + x
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Multiplies a squared bracket (x1 times z) by the monomial z1 times y2; the result
    ''' coefficient is x1 squared times z1. Example: x1 = -2, z1 = -3 gives "(-2x)^×(-3y)" →
    ''' "-12x^y".
    ''' </summary>
    Sub Siki31()
        Call syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim i, x1, y1, z1 As Integer
        Dim x, y, z, x2, x3, y2 As String
        x = ""
        y = ""
        z = ""
        x2 = ""
        x3 = ""
        y2 = ""

        i = rnd.Next(0, 10)
        If 0 <= i And i <= 7 Then
            z = "x"
            x2 = "x^"
            y2 = "y"
        ElseIf i = 8 Then
            z = "a"
            x2 = "a^"
            y2 = "b"
        ElseIf i = 9 Then
            z = "ab"
            x2 = "a^b^"
            y2 = "c"
        End If

        x1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            x1 = -1 * x1
        End If
        If x1 = 1 Then
            x1 = -1
        End If
        y1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            y1 = -1 * y1
        End If
        If y1 = 1 Then
            y1 = -1
        End If
        ' z1 has no 1-to--1 replacement, so ±1 can occur and print as the bare letter or its
        ' negative.
        z1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            z1 = -1 * z1
        End If

        Select Case z1
            Case Is < -1
                y = "(" + z1.ToString() + y2 + ")"
            Case Is = -1
                y = "(-" + y2 + ")"
            Case Is = 1
                y = y2
            Case Is > 1
                y = z1.ToString() + y2
        End Select

        Select Case x1
            Case Is < -1
                x = "(" + x1.ToString() + z + ")"
            Case Is = -1
                x = "(-" + z + ")"
            Case Is = 1
                x = "(" + z + ")"
            Case Is > 1
                x = "(" + x1.ToString() + z + ")"
        End Select

        ' Factor order is a coin flip; the ^ stays attached to the bracket in both orders.
        If rnd.Next(0, 2) < 1 Then
            monst0 = x + "^×" + y
        Else
            monst0 = y + "×" + x + "^"
        End If

        ' x1 squared is between 1 and 81, so the product lies between -729 and 729 and is never 0;
        ' ±1 happen only when x1 = -1 and z1 = ±1.
        Select Case x1 * x1 * z1
            Case Is < -1
                mkota0 = (x1 * x1 * z1).ToString() + x2 + y2
            Case Is = -1
                mkota0 = "-" + x2 + y2
            Case Is = 1
                mkota0 = x2 + y2
            Case Is > 1
                mkota0 = (x1 * x1 * z1).ToString() + x2 + y2
        End Select

        ' The square is written out as the bracket twice, followed by the second factor.
        stkota0 = x + "×" + x + "×" + y
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Multiplies a monomial in the squared letter x2 by one in y2, giving coefficient x1 * z1.
    ''' Example: x1 = 4, z1 = -2 gives "4x^×(-2y)" → "-8x^y".
    ''' </summary>
    Sub Siki32()
        Call syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim i, x1, y1, z1 As Integer
        Dim x, y, z, x2, y2, x3, x4, x5 As String
        x = ""
        y = ""
        z = ""
        x2 = ""
        y2 = ""
        x3 = ""
        x4 = ""
        x5 = ""

        i = rnd.Next(0, 10)
        If 0 <= i And i <= 7 Then
            z = "x"
            x2 = "x^"
            y2 = "y"
        ElseIf i = 8 Then
            z = "a"
            x2 = "a^"
            y2 = "b"
        ElseIf i = 9 Then
            z = "ab"
            x2 = "a^b^"
            y2 = "c"
        End If

        x1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            x1 = -1 * x1
        End If
        ' Drawn 1 becomes -1, so the first factor's coefficient is never 1.
        If x1 = 1 Then
            x1 = -1
        End If
        y1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            y1 = -1 * y1
        End If
        If y1 = 1 Then
            y1 = -1
        End If

        Select Case x1
            Case Is < -1
                x = "(" + x1.ToString() + x2 + ")"
                x4 = "(" + x1.ToString() + ")×"
            Case Is = -1
                x = "(-" + x2 + ")"
                x4 = "(-1)×"
            Case Is = 1
                x = x2
                x4 = ""
            Case Is > 1
                x = x1.ToString() + x2
                x4 = x1.ToString() + "×"
        End Select

        ' z1 keeps ±1; for 1, x5 is empty, so the step line omits its coefficient.
        z1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            z1 = -1 * z1
        End If

        Select Case z1
            Case Is < -1
                y = "(" + z1.ToString() + y2 + ")"
                x5 = "(" + z1.ToString() + ")×"
            Case Is = -1
                y = "(-" + y2 + ")"
                x5 = "(-1)×"
            Case Is = 1
                y = y2
                x5 = ""
            Case Is > 1
                y = z1.ToString() + y2
                x5 = z1.ToString() + "×"
        End Select

        ' Factor order is a coin flip; the result is the same either way.
        If rnd.Next(0, 2) < 1 Then
            monst0 = x + "×" + y
        Else
            monst0 = y + "×" + x
        End If

        Select Case x1 * z1
            Case Is < -1
                mkota0 = (x1 * z1).ToString() + x2 + y2
            Case Is = -1
                mkota0 = "-" + x2 + y2
            Case Is = 1
                mkota0 = x2 + y2
            Case Is > 1
                mkota0 = (x1 * z1).ToString() + x2 + y2
        End Select

        ' Step line: both coefficient parts, then the two letter parts joined by ×.
        stkota0 = x4 + x5 + x2 + "×" + y2
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Multiplies two monomials in the same letter z with fractional coefficients x1/y1 and x3/y3,
    ''' giving a reduced fraction times the squared letter x4. Example: -2/3·x times 3/4·x gives
    ''' -6/12, reduced by 6 to -1/2, so mkota0 = "-#1/2#x^".
    ''' </summary>
    Sub Siki33()
        Call syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim x1, y1, z1, x2, y2, x3, y3, j As Integer
        Dim x, y, z, x4, x5, x6, x7, x8, x9 As String
        x = ""
        y = ""
        z = ""
        x4 = ""
        x5 = ""
        x6 = ""
        Select Case rnd.Next(0, 10)
            Case 0 To 7
                z = "x"
                x4 = "x^"
                x5 = "y"
            Case 8
                z = "a"
                x4 = "a^"
                x5 = "b"
            Case 9
                z = "ab"
                x4 = "a^b^"
                x5 = "c"
        End Select

        'はじめの文字
        x1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            x1 = -1 * x1
        End If
        ' A drawn 1 becomes -1 before reduction; as in Siki26, a 1 can still result after
        ' reduction.
        If x1 = 1 Then
            x1 = -1
        End If
        y1 = rnd.Next(1, 10)

        ' Reduced with the same divisor search as Siki26; here x2, y2 and z1 are Integer scratch
        ' values, unlike the strings with those names in other methods.
        x2 = x1
        y2 = y1
        z1 = 1
        For j = 1 To 10
            If x2 Mod j = 0 And y2 Mod j = 0 Then
                z1 = j
            End If
        Next j
        x2 = x2 / z1
        y2 = y2 / z1
        x1 = x2
        y1 = y2

        'ここから
        Do
            ' Redraws sign, numerator and denominator until the reduced denominator is not 1, so
            ' the second coefficient is always a proper fraction while the first may be whole.
            x3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                x3 = -1 * x3
            End If
            y3 = rnd.Next(1, 10)
            x2 = x3
            y2 = y3
            z1 = 1
            For j = 1 To 10
                If x2 Mod j = 0 And y2 Mod j = 0 Then
                    z1 = j
                End If
            Next j
            x2 = x2 / z1
            y2 = y2 / z1
        Loop Until y2 <> 1
        x3 = x2
        y3 = y2
        'ここまでは二問とも共通

        If y1 = 1 Then
            Select Case x1
                Case Is < -1
                    x = "(" + x1.ToString() + z + ")"
                    x6 = "(" + x1.ToString() + ")×"
                Case Is = -1
                    x = "(-" + z + ")"
                    x6 = "(-1)×"
                Case Is = 1
                    x = z
                    x6 = ""
                Case Is > 1
                    x = x1.ToString() + z
                    x6 = x1.ToString() + "×"
            End Select
        Else
            ' Negative fractions get the Í…Ì wrapper and a leading minus; positive ones appear
            ' bare.
            If x1 < 0 Then
                x = "Í-#" + Math.Abs(x1).ToString() + "/" + y1.ToString() + "#" + z + "Ì"
                x6 = "Í-#" + Math.Abs(x1).ToString() + "/" + y1.ToString() + "#Ì×"
            Else
                x = "#" + Math.Abs(x1).ToString() + "/" + y1.ToString() + "#" + z
                x6 = "#" + Math.Abs(x1).ToString() + "/" + y1.ToString() + "#×"
            End If
        End If

        If y3 = 1 Then
            Select Case x3
                Case Is < -1
                    y = "(" + x3.ToString() + z + ")"
                    x7 = "(" + x3.ToString() + ")×"
                Case Is = -1
                    y = "(-" + z + ")"
                    x7 = "(-1)×"
                Case Is = 1
                    y = z
                    x7 = ""
                Case Is > 1
                    y = x3.ToString() + z
                    x7 = x3.ToString() + "×"
            End Select
        Else
            If x3 < 0 Then
                y = "Í-#" + Math.Abs(x3).ToString() + "/" + y3.ToString() + "#" + z + "Ì"
                x7 = "Í-#" + Math.Abs(x3).ToString() + "/" + y3.ToString() + "#Ì×"
            Else
                y = "#" + Math.Abs(x3).ToString() + "/" + y3.ToString() + "#" + z
                x7 = "#" + Math.Abs(x3).ToString() + "/" + y3.ToString() + "#×"
            End If
        End If

        monst0 = x + "×" + y

        ' Numerators and denominators of up to 9 multiply to at most 81, so this reduction
        ' searches up to 100.
        x2 = x1 * x3
        y2 = y1 * y3
        z1 = 1
        For j = 1 To 100
            If x2 Mod j = 0 And y2 Mod j = 0 Then
                z1 = j
            End If
        Next j
        x2 = x2 / z1
        y2 = y2 / z1

        If y2 = 1 Then
            Select Case x2
                Case Is < -1
                    mkota0 = x2.ToString() + x4
                Case Is = -1
                    mkota0 = "-" + x4
                Case Is = 1
                    mkota0 = x4
                Case Is > 1
                    mkota0 = x2.ToString() + x4
            End Select
        Else
            If x2 < 0 Then
                mkota0 = "-#" + Math.Abs(x2).ToString() + "/" + y2.ToString() + "#" + x4
            Else
                mkota0 = "#" + Math.Abs(x2).ToString() + "/" + y2.ToString() + "#" + x4
            End If
        End If

        ' Step line: both coefficient parts followed by z×z.
        stkota0 = x6 + x7 + z + "×" + z
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Squares one fractional coefficient times z: the question is the term followed by Ò, and the
    ''' result squares numerator and denominator onto the squared letter x4. Example: x3 = -2, y3 =
    ''' 3 gives "Í-#2/3#xÌÒ" → "#4/9#x^".
    ''' </summary>
    Sub Siki34()
        Call syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim x1, y1, z1, x2, y2, x3, y3, j As Integer
        Dim x, y, z, x4, x5, x6 As String
        x = ""
        y = ""
        z = ""
        x4 = ""
        x5 = ""
        x6 = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 7
                z = "x"
                x4 = "x^"
                x5 = "y"
            Case 8
                z = "a"
                x4 = "a^"
                x5 = "b"
            Case 9
                z = "ab"
                x4 = "a^b^"
                x5 = "c"
        End Select

        'はじめの文字
        x1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            x1 = -1 * x1
        End If
        If x1 = 1 Then
            x1 = -1
        End If
        y1 = rnd.Next(1, 10)

        x2 = x1
        y2 = y1
        z1 = 1
        For j = 1 To 10
            If x2 Mod j = 0 And y2 Mod j = 0 Then
                z1 = j
            End If
        Next j
        x2 = x2 / z1
        y2 = y2 / z1
        x1 = x2
        y1 = y2

        'ここから
        Do
            ' Redraws until the reduced denominator is not 1, so the squared term always carries a
            ' proper fraction.
            x3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                x3 = -1 * x3
            End If
            y3 = rnd.Next(1, 10)
            x2 = x3
            y2 = y3
            z1 = 1
            For j = 1 To 10
                If x2 Mod j = 0 And y2 Mod j = 0 Then
                    z1 = j
                End If
            Next j
            x2 = x2 / z1
            y2 = y2 / z1
        Loop Until y2 <> 1
        x3 = x2
        y3 = y2
        'ここまでは二問とも共通

        If y3 = 1 Then
            Select Case x3
                Case Is < -1
                    x = "(" + x3.ToString() + z + ")"
                Case Is = -1
                    x = "(-" + z + ")"
                Case Is = 1
                    x = z
                Case Is > 1
                    x = x3.ToString() + z
            End Select
        Else
            ' Both signs are wrapped in Í…Ì here, so the Ò that follows applies to the whole term.
            If x3 < 0 Then
                x = "Í-#" + Math.Abs(x3).ToString() + "/" + y3.ToString() + "#" + z + "Ì"
            Else
                x = "Í#" + Math.Abs(x3).ToString() + "/" + y3.ToString() + "#" + z + "Ì"
            End If
        End If

        monst0 = x + "Ò"

        ' Squaring a reduced fraction leaves it reduced, so no divisor search is needed; the
        ' square is never negative, so the result has no sign.
        mkota0 = "#" + Math.Abs(x3 * x3).ToString() + "/" + (y3 * y3).ToString() + "#" + x4

        ' The square is written out as the term multiplied by itself, and the second step line is
        ' the result.
        stkota0 = x + "×" + x
        stkota1 = mkota0
        stkota2 = ""

    End Sub

End Class
