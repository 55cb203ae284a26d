' Generates one randomly chosen algebra drill per method and writes it into shared fields after
' calling syoki. Each method picks a variable-name pair, draws small signed integer coefficients
' from rnd, and formats the problem into monst0. It computes the simplified result into mkota0
' with integer arithmetic and puts working lines into stkota0 to stkota2. Siki20 and Siki21 expand
' or divide linear expressions, Siki22 divides and reduces to a fraction, Siki23 and Siki24
' multiply monomials with integer or fraction coefficients, and Siki25 multiplies a squared
' monomial by another monomial.
Partial Public Class Form104
    Inherits Form

    ''' <summary>
    ''' Builds a problem of the form c(ax+by+d)+g(ex+fy+h) and expands it by collecting the x
    ''' coefficient, the y coefficient and the constant separately.
    ''' </summary>
    Sub Siki20()
        Dim a, b, c, d, e, f, g, h, i, j, k As Integer, s2, s3, s4, s5, s6 As String
        Dim m, n, o, q, r, x As String
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        m = ""
        n = ""
        o = ""
        q = ""
        r = ""
        s2 = ""
        s3 = ""
        s4 = ""
        s5 = ""
        s6 = ""
        ' Picks the variable pair: values 0 to 7 give x and y, 8 gives a and b, and 9 gives "x^"
        ' and "x", so x and y come up eight times in ten.
        i = rnd.Next(0, 10)
        If i >= 0 And i <= 7 Then
            q = "x"
            r = "y"
        ElseIf i = 8 Then
            q = "a"
            r = "b"
        ElseIf i = 9 Then
            q = "x^"
            r = "x"
        End If
        ' Each coefficient is 1 to 9 with a random sign, so none of a, b or c is ever zero.
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = -1 * c
        ' A multiplier of 1 is turned into -1, so the first bracket always has a printed number or
        ' a minus sign in front of it.
        If c = 1 Then c = -1
        ' The leading term of a bracket has no "+", and a coefficient of ±1 prints only its sign
        ' before the variable.
        Select Case a
            Case Is < -1
                m = a.ToString + q
            Case -1
                m = "-" + q
            Case 1
                m = q
            Case Is > 1
                m = a.ToString + q
        End Select
        ' Terms after the first carry an explicit "+" when positive, so the pieces can be joined
        ' by plain concatenation.
        Select Case b
            Case Is < -1
                n = b.ToString + r
            Case -1
                n = "-" + r
            Case 1
                n = "+" + r
            Case Is > 1
                n = "+" + b.ToString + r
        End Select
        Select Case c
            Case Is < -1
                o = c.ToString
            Case -1
                o = "-"
            Case 1
                o = ""
            Case Is > 1
                o = c.ToString
        End Select
        ' The constant inside the first bracket is drawn from 1 to 9 with a random sign, so it is
        ' never zero.
        d = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then d = -1 * d
        If d < 0 Then
            s5 = d.ToString
        Else
            s5 = "+" + d.ToString
        End If
        If d = 0 Then
            s5 = ""
        End If
        e = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then e = -1 * e
        f = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then f = -1 * f
        g = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then g = -1 * g
        ' As with c, a second multiplier of 1 becomes -1.
        If g = 1 Then g = -1
        Select Case e
            Case Is < -1
                s3 = e.ToString + q
            Case -1
                s3 = "-" + q
            Case 1
                s3 = q
            Case Is > 1
                s3 = e.ToString + q
        End Select
        Select Case f
            Case Is < -1
                s4 = f.ToString + r
            Case -1
                s4 = "-" + r
            Case 1
                s4 = "+" + r
            Case Is > 1
                s4 = "+" + f.ToString + r
        End Select
        Select Case g
            Case Is < -1
                s6 = g.ToString
            Case -1
                s6 = "-"
            Case 1
                s6 = "+"
            Case Is > 1
                s6 = "+" + g.ToString
        End Select
        ' h ranges from -9 to 9 and can be zero; a zero constant is left out of the second
        ' bracket.
        h = rnd.Next(1, 20) - 10
        If h > 0 Then
            s2 = "+" + h.ToString
        Else
            s2 = h.ToString
        End If
        If h = 0 Then
            s2 = ""
        End If
        ' Example with x and y: a=2, b=-3, c=3, d=4, e=1, f=2, g=-2, h=5 gives
        ' "3(2x-3y+4)-2(x+2y+5)".
        monst0 = o + "(" + m + n + s5 + ")" + s6 + "(" + s3 + s4 + s2 + ")"
        x = ""
        ' The x coefficient of the expansion is c*a from the first bracket plus g*e from the
        ' second; in the example 6-2=4, giving "4x".
        i = a * c + g * e
        Select Case i
            Case Is < -1
                x = i.ToString + q
            Case -1
                x = "-" + q
            Case 0
                x = ""
            Case 1
                x = q
            Case Is > 1
                x = i.ToString + q
        End Select
        j = c * b + g * f
        ' When the x term vanishes, the y term leads the answer and gets no "+" prefix; otherwise
        ' it is appended with its sign.
        If i = 0 Then
            Select Case j
                Case Is < -1
                    mkota0 = j.ToString + r
                Case -1
                    mkota0 = "-" + r
                Case 0
                    mkota0 = ""
                Case 1
                    mkota0 = r
                Case Is > 0
                    mkota0 = j.ToString + r
            End Select
        Else
            Select Case j
                Case Is < -1
                    mkota0 = x + j.ToString + r
                Case -1
                    mkota0 = x + "-" + r
                Case 0
                    mkota0 = x
                Case 1
                    mkota0 = x + "+" + r
                Case Is > 0
                    mkota0 = x + "+" + j.ToString + r
            End Select
        End If
        ' The constant term is c*d+g*h, in the example 12-10=2. It is written without "+" only
        ' when nothing precedes it, so the answer becomes "4x-13y+2".
        k = c * d + g * h
        If mkota0 = "" Then
            Select Case k
                Case Is < 0
                    mkota0 = k.ToString
                Case 0
                    If mkota0 = "" Then
                        mkota0 = "0"
                    Else
                        mkota0 = mkota0
                    End If
                Case Is > 0
                    mkota0 = k.ToString
            End Select
        Else
            Select Case k
                Case Is < 0
                    mkota0 += k.ToString
                Case 0
                    If mkota0 = "" Then
                        mkota0 = "0"
                    Else
                        mkota0 = mkota0
                    End If
                Case Is > 0
                    mkota0 = mkota0 + "+" + k.ToString
            End Select
        End If
        ' If all three collected parts are zero, the whole expansion is written as "0".
        If i = 0 And j = 0 And k = 0 Then mkota0 = "0"

        ' Rebuilds the term strings as the distributed products for the working lines. Only the
        ' first product omits its "+", because it starts the line.
        Select Case c * a
            Case Is < -1
                m = (c * a).ToString + q
            Case -1
                m = "-" + q
            Case 1
                m = q
            Case Is > 1
                m = (c * a).ToString + q
        End Select
        Select Case c * b
            Case Is < -1
                n = (c * b).ToString + r
            Case -1
                n = "-" + r
            Case 1
                n = "+" + r
            Case Is > 1
                n = "+" + (c * b).ToString + r
        End Select
        Select Case g * e
            Case Is < -1
                s3 = (g * e).ToString + q
            Case -1
                s3 = "-" + q
            Case 1
                s3 = "+" + q
            Case Is > 1
                s3 = "+" + (g * e).ToString + q
        End Select
        Select Case g * f
            Case Is < -1
                s4 = (g * f).ToString + r
            Case -1
                s4 = "-" + r
            Case 1
                s4 = "+" + r
            Case Is > 1
                s4 = "+" + (g * f).ToString + r
        End Select
        ' The distributed constants can be zero only through h, and a zero constant is dropped
        ' from the working lines.
        Select Case c * d
            Case Is < 0
                s5 = (c * d).ToString
            Case 0
                s5 = ""
            Case Is > 0
                s5 = "+" + (c * d).ToString
        End Select
        Select Case g * h
            Case Is < 0
                s2 = (g * h).ToString
            Case 0
                s2 = ""
            Case Is > 0
                s2 = "+" + (g * h).ToString
        End Select

        ' stkota0 lists the distributed terms in bracket order, for example "6x-9y+12-2x-4y-10".
        ' stkota1 groups like terms as "6x-2x-9y-4y+12-10", and stkota2 holds the final answer.
        stkota0 = m + n + s5 + s3 + s4 + s2
        stkota1 = m + s3 + n + s4 + s5 + s2
        stkota2 = mkota0
    End Sub

    ''' <summary>
    ''' Builds (acx+bcy)÷c so that the division comes out exact, and the answer is ax+by.
    ''' </summary>
    Sub Siki21()
        Dim a, b, c, d, e As Integer, s1 As String, u As Integer
        Dim m, n, o, p, q, r As String
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        m = ""
        n = ""
        o = ""
        p = ""
        q = ""
        r = ""
        s1 = ""

        u = rnd.Next(0, 10)
        If u >= 0 And u <= 7 Then
            q = "x"
            r = "y"
        ElseIf u = 8 Then
            q = "a"
            r = "b"
        ElseIf u = 9 Then
            q = "x^"
            r = "x"
        End If
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = -1 * c
        ' A divisor of 1 becomes -1; a negative divisor is parenthesised so it reads correctly
        ' after "÷".
        If c = 1 Then c = -1
        Select Case a
            Case Is < -1
                m = a.ToString + q
            Case -1
                m = "-" + q
            Case 1
                m = q
            Case Is > 1
                m = a.ToString + q
        End Select
        Select Case b
            Case Is < -1
                n = b.ToString + r
            Case -1
                n = "-" + r
            Case 1
                n = "+" + r
            Case Is > 1
                n = "+" + b.ToString + r
        End Select
        Select Case c
            Case Is < -1
                o = "(" + c.ToString + ")"
            Case -1
                o = "(-1)"
            Case 1
                o = "1"
            Case Is > 1
                o = c.ToString
        End Select

        ' The dividend coefficients are the answer coefficients times c; with a=2, b=-3, c=-4 this
        ' gives "-8x" and "+12y".
        d = a * c
        Select Case d
            Case Is < -1
                p = d.ToString + q
            Case -1
                p = "-" + q
            Case 0
                p = ""
            Case 1
                p = q
            Case Is > 1
                p = d.ToString + q
        End Select
        ' b and c are both nonzero, so e is never zero here.
        e = c * b
        Select Case e
            Case Is < -1
                s1 = e.ToString + r
            Case -1
                s1 = "-" + r
            Case 0
                s1 = p
            Case 1
                s1 = "+" + r
            Case Is > 0
                s1 = "+" + e.ToString + r
        End Select
        ' In the example the problem reads "(-8x+12y)÷(-4)".
        monst0 = "(" + p + s1 + ")" + "÷" + o

        mkota0 = m + n
        ' The working line divides each term separately, as in "-8x÷(-4)+12y÷(-4)", and the next
        ' line gives the answer "2x-3y".
        stkota0 = p + "÷" + o + s1 + "÷" + o
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Builds (ax+by)÷c and gives the answer as a single reduced fraction, or as a plain expression
    ''' when the denominator reduces to 1.
    ''' </summary>
    Sub Siki22()
        Dim a, b, c, d, e, f, u, g, t As Integer
        Dim m, n, o, ss, s5, s51 As String
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        m = ""
        n = ""
        o = ""
        ss = ""
        s5 = ""
        s51 = ""
        u = rnd.Next(0, 10)
        If u >= 0 And u <= 7 Then
            s5 = "x"
            s51 = "y"
        ElseIf u = 8 Then
            s5 = "a"
            s51 = "b"
        ElseIf u = 9 Then
            s5 = "x^"
            s51 = "x"
        End If
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        ' b is a multiple of a (1 to 5 times, with a random sign), so the numerator terms share
        ' a's factors and reduction is more likely.
        b = a * rnd.Next(1, 6)
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        Select Case a
            Case Is < -1
                m = a.ToString + s5
            Case -1
                m = "-" + s5
            Case 1
                m = s5
            Case Is > 1
                m = a.ToString + s5
        End Select
        Select Case b
            Case Is < -1
                n = b.ToString + s51
            Case -1
                n = "-" + s51
            Case 1
                n = "+" + s51
            Case Is > 1
                n = "+" + b.ToString + s51
        End Select
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = -1 * c
        If c = 1 Then c = -1
        e = 1
        If c < 0 Then
            o = "(" + c.ToString + ")"
            ss = c.ToString
        Else
            o = c.ToString
            ss = o
        End If
        monst0 = "(" + m + n + ")÷" + o
        ' The unreduced fraction in the #numerator/denominator# form is the first working line.
        stkota0 = "#" + m + n + "/" + ss + "#"
        ' e is 1, so d and f start as a copy of a and b.
        d = a * e
        f = b * e
        ' A negative divisor is cleared by negating the divisor and both numerator coefficients,
        ' so the denominator u is always positive.
        u = c
        If u < 0 Then
            d = -1 * d
            f = -1 * f
            u = -1 * u
        End If
        ' Finds the largest t from 1 to 10 that divides d, f and u. Since u is at most 9, this
        ' finds their greatest common divisor.
        g = 1
        For t = 1 To 10
            If d Mod t = 0 And u Mod t = 0 And f Mod t = 0 Then g = t
        Next t

        ' The divisions are exact, because g divides each value.
        d = d / g
        f = f / g
        u = u / g
        Select Case d
            Case Is < -1
                m = d.ToString + s5
            Case -1
                m = "-" + s5
            Case 1
                m = s5
            Case Is > 1
                m = d.ToString + s5
        End Select
        Select Case f
            Case Is < -1
                n = f.ToString + s51
            Case -1
                n = "-" + s51
            Case 1
                n = "+" + s51
            Case Is > 1
                n = "+" + f.ToString + s51
        End Select
        ' Example: a=2, b=6, c=-4 gives d=-2, f=-6, u=4 and g=2, which reduces to "#-x-3y/2#".
        mkota0 = m + n
        If u = 1 Then
            mkota0 = mkota0
        Else
            mkota0 = "#" + mkota0 + "/" + u.ToString + "#"
        End If
        If mkota0 = "" Then
            mkota0 = "0"
        End If
        ' When reduction changes nothing, the answer already equals the first working line, so the
        ' other step lines stay empty.
        If stkota0 = mkota0 Then
            stkota1 = ""
            stkota2 = ""
        Else
            stkota1 = mkota0
            stkota2 = ""
        End If

    End Sub

    ''' <summary>
    ''' Multiplies two monomials with integer coefficients and shows the multiplication of the
    ''' coefficients as a working line.
    ''' </summary>
    Sub Siki23() '掛け算
        Dim a, b, c As Integer, d, s0, s1, s2 As String, s3, s4, s5 As String, u As Integer
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        d = ""
        s0 = ""
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        s5 = ""
        ' Draws from 0 to 11 to choose among five variable pairs. The pairs with "x^" or "y^"
        ' carry that marker into both the problem and the answer.
        u = rnd.Next(0, 12)
        If u >= 0 And u <= 7 Then
            s2 = "x"
            s3 = "y"
        ElseIf u = 8 Then
            s2 = "a"
            s3 = "b"
        ElseIf u = 9 Then
            s2 = "x^"
            s3 = "y"
        ElseIf u = 10 Then
            s2 = "x"
            s3 = "y^"
        ElseIf u = 11 Then
            s2 = "xy"
            s3 = "z"
        End If
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        ' s0 is the displayed factor, parenthesised when negative. s5 is the coefficient with a
        ' trailing "×" for the working line, and it is empty for 1.
        Select Case a
            Case Is < -1
                s0 = "(" + a.ToString + s2 + ")"
                s5 = "(" + a.ToString + ")×"
            Case -1
                s0 = "(-" + s2 + ")"
                s5 = "(-1)×"
            Case 1
                s0 = s2
                s5 = ""
            Case Is > 1
                s0 = a.ToString + s2
                s5 = a.ToString + "×"
        End Select

        Select Case b
            Case Is < -1
                s1 = "(" + b.ToString + s3 + ")"
                s4 = "(" + b.ToString + ")×"
            Case -1
                s1 = "(-" + s3 + ")"
                s4 = "(-1)×"
            Case 1
                s1 = s3
                s4 = ""
            Case Is > 1
                s1 = b.ToString + s3
                s4 = b.ToString + "×"
        End Select
        ' The order of the two factors in the problem is chosen at random; the answer does not
        ' depend on it.
        If rnd.Next(0, 2) < 1 Then
            monst0 = s0 + "×" + s1
        Else
            monst0 = s1 + "×" + s0
        End If
        ' The product coefficient prints only "-" for -1 and nothing for 1. For example, a=-3 and
        ' b=4 give "-12xy".
        c = a * b
        Select Case c
            Case Is < -1
                d = c.ToString
            Case -1
                d = "-"
            Case 1
                d = ""
            Case Is > 1
                d = c.ToString
        End Select
        mkota0 = d + s2 + s3
        ' The working line multiplies the coefficients and then the variables, as in "(-3)×4×x×y".
        stkota0 = s5 + s4 + s2 + "×" + s3
        stkota1 = mkota0
        stkota2 = ""
        ' When both coefficients are 1 there is no coefficient step, so the answer itself becomes
        ' the only working line.
        If a = 1 And b = 1 Then
            stkota0 = mkota0
            stkota1 = ""
            stkota2 = ""
        End If
    End Sub

    ''' <summary>
    ''' Multiplies two monomials whose coefficients are reduced fractions and reduces the product.
    ''' </summary>
    Sub Siki24()
        Dim a, b, c, d, e, g, h, i, t As Integer
        Dim s0, s1, s2, s3, s4, s5 As String
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        s0 = ""
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        s5 = ""
        a = rnd.Next(0, 12)
        If a >= 0 And a <= 7 Then
            s2 = "x"
            s3 = "y"
        ElseIf a = 8 Then
            s2 = "a"
            s3 = "b"
        ElseIf a = 9 Then
            s2 = "x^"
            s3 = "y"
        ElseIf a = 10 Then
            s2 = "x"
            s3 = "y^"
        ElseIf a = 11 Then
            s2 = "xy"
            s3 = "z"
        End If
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        ' The numerator carries the sign and the denominator c is always 1 to 9.
        c = rnd.Next(1, 10)
        d = b
        e = c
        ' Reduces b/c by the largest common divisor up to 10, which covers denominators up to 9.
        ' For example, -6/4 becomes -3/2.
        g = 1
        For t = 1 To 10
            If d Mod t = 0 And e Mod t = 0 Then
                g = t
            End If
        Next
        d = d / g
        e = e / g
        b = d
        c = e

        ' A whole-number coefficient is formatted as in Siki23. Otherwise the fraction is written
        ' as #|b|/c#, and a negative one gets a leading "-" inside the Í…Ì marker pair.
        If c = 1 Then
            Select Case b
                Case Is < -1
                    s0 = "(" + b.ToString + s2 + ")"
                    s5 = "(" + b.ToString + ")×"
                Case -1
                    s0 = "(-" + s2 + ")"
                    s5 = "(-1)×"
                Case 1
                    s0 = s2
                    s5 = ""
                Case Is > 1
                    s0 = b.ToString + s2
                    s5 = b.ToString + "×"
            End Select
        Else
            ' For b=-3, c=2 and variable x, this gives s0 "Í-#3/2#xÌ".
            If b < 0 Then
                s0 = "Í-#" + (Math.Abs(b)).ToString + "/" + c.ToString + "#" + s2 + "Ì"
                s5 = "Í-#" + (Math.Abs(b)).ToString + "/" + c.ToString + "#Ì" + "×"
            Else
                s0 = "#" + (Math.Abs(b)).ToString + "/" + c.ToString + "#" + s2
                s5 = "#" + (Math.Abs(b)).ToString + "/" + c.ToString + "#" + "×"
            End If
        End If


        ' The second coefficient d/e is drawn and reduced the same way.
        d = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then d = -1 * d
        e = rnd.Next(1, 10)
        g = d
        h = e
        i = 1
        For t = 1 To 10
            If g Mod t = 0 And h Mod t = 0 Then
                i = t
            End If
        Next
        g = g / i
        h = h / i
        d = g
        e = h
        If e = 1 Then
            Select Case d
                Case Is < -1
                    s1 = "(" + d.ToString + s3 + ")"
                    s4 = "(" + d.ToString + ")×"
                Case -1
                    s1 = "(-" + s3 + ")"
                    s4 = "(-1)×"
                Case 1
                    s1 = s3
                    s4 = ""
                Case Is > 1
                    s1 = d.ToString + s3
                    s4 = d.ToString + "×"
            End Select
        Else
            If d < 0 Then
                s1 = "Í-#" + (Math.Abs(d)).ToString + "/" + e.ToString + "#" + s3 + "Ì"
                s4 = "Í-#" + (Math.Abs(d)).ToString + "/" + e.ToString + "#Ì" + "×"
            Else
                s1 = "#" + (Math.Abs(d)).ToString + "/" + e.ToString + "#" + s3
                s4 = "#" + (Math.Abs(d)).ToString + "/" + e.ToString + "#" + "×"
            End If
        End If
        If rnd.Next(0, 2) < 1 Then
            monst0 = s0 + "×" + s1
        Else
            monst0 = s1 + "×" + s0
        End If
        ' The product fraction is (b*d)/(c*e), which is at most 81 in absolute value. The divisor
        ' search therefore runs to 100.
        g = b * d
        h = c * e
        i = 1
        For t = 1 To 100
            If g Mod t = 0 And h Mod t = 0 Then
                i = t
            End If
        Next
        g = g / i
        h = h / i
        ' Example: -3/2 times 2/3 gives g=-6, h=6 and i=6, which reduces to -1/1 and prints "-xy".
        If h = 1 Then
            Select Case g
                Case Is < -1
                    mkota0 = g.ToString + s2 + s3
                Case -1
                    mkota0 = "-" + s2 + s3
                Case 1
                    mkota0 = s2 + s3
                Case Is > 1
                    mkota0 = g.ToString + s2 + s3
            End Select
        Else
            If g < 0 Then
                mkota0 = "-#" + (Math.Abs(g)).ToString + "/" + h.ToString + "#" + s2 + s3
            Else
                mkota0 = "#" + (Math.Abs(g)).ToString + "/" + h.ToString + "#" + s2 + s3
            End If
        End If
        ' The working line multiplies the two coefficient factors and then the variables.
        stkota0 = s5 + s4 + s2 + "×" + s3
        stkota1 = mkota0
        stkota2 = ""
        ' When both coefficients are 1, the answer is used as the only working line.
        If b = 1 And c = 1 And d = 1 And e = 1 Then
            stkota0 = mkota0
            stkota1 = ""
            stkota2 = ""
        End If
    End Sub

    ''' <summary>
    ''' Multiplies the square of a monomial with a fractional coefficient a/d by a monomial with
    ''' coefficient c/f, and reduces the resulting coefficient a*a*c over d*d*f.
    ''' </summary>
    Sub Siki25() 'べき乗
        Dim a, b, c, d, e, f, g, h, i As Integer, s0, s1, s2, s3, s4, s6 As String, t As Integer
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        s0 = ""
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        s6 = ""
        ' t selects the variable names here, before it is reused as a loop counter. s3 is the
        ' squared form of s2 that appears in the answer.
        t = rnd.Next(0, 10)
        If t >= 0 And t <= 7 Then
            s2 = "x"
            s3 = "x^"
            s4 = "y"
        ElseIf t = 8 Then
            s2 = "a"
            s3 = "a^"
            s4 = "b"
        ElseIf t = 9 Then
            s2 = "ab"
            s3 = "a^b^"
            s4 = "c"
        End If

        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        ' A base coefficient of 1 is turned into -1.
        If a = 1 Then a = -1
        d = rnd.Next(1, 10)
        e = a
        f = d
        ' Reduces a/d by the largest common divisor up to 10, so the denominator d stays positive.
        g = 1
        For t = 1 To 10
            If e Mod t = 0 And f Mod t = 0 Then g = t
        Next
        e = e / g
        f = f / g
        a = e
        d = f
        Do
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            e = rnd.Next(1, 10)
            f = b
            g = e
            h = 1
            For t = 1 To 10
                If f Mod t = 0 And g Mod t = 0 Then h = t
            Next
            f = f / h
            g = g / h
        Loop Until g <> 1
        b = f
        e = g

        ' c/f is drawn and reduced like the other coefficients. A search up to 100 gives the same
        ' result as one up to 10, because both values are at most 9.
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = -1 * c
        f = rnd.Next(1, 10)
        g = c
        h = f
        i = 1
        For t = 1 To 100
            If g Mod t = 0 And h Mod t = 0 Then
                i = t
            End If
        Next
        c = g / i
        f = h / i
        If f = 1 Then
            Select Case c
                Case Is < -1
                    s1 = "(" + c.ToString + s4 + ")"
                Case -1
                    s1 = "(-" + s4 + ")"
                Case 1
                    s1 = s4
                Case Is > 1
                    s1 = c.ToString + s4
            End Select
        Else
            If c < 0 Then
                s1 = "Í-#" + (Math.Abs(c)).ToString + "/" + f.ToString + "#" + s4 + "Ì"
            Else
                s1 = "#" + (Math.Abs(c)).ToString + "/" + f.ToString + "#" + s4
            End If
        End If

        ' With a whole-number base, the bracket is followed by "^", as in "(-3x)^". For a=-3 and
        ' d=1, s6 is "(-3x)", the base written once.
        If d = 1 Then
            Select Case a
                Case Is < -1
                    s0 = "(" + a.ToString + s2 + ")^"
                Case -1
                    s0 = "(-" + s2 + ")^"
                Case 1
                    s0 = s2 + "^"
                Case Is > 1
                    s0 = "(" + a.ToString + s2 + ")^"
            End Select
            ' s6 is the base without the "^" marker, and the working line multiplies it by itself.
            s6 = s0
            s6 = s0.Replace("^", "")
        Else
            ' A fractional base ends with "ÌÒ". s6 removes the "Ò" and keeps the Í…Ì pair, so for
            ' a=-2, d=3 and x, s6 is "Í-#2/3#xÌ".
            If a < 0 Then
                s0 = "Í-#" + (Math.Abs(a)).ToString + "/" + d.ToString + "#" + s2 + "ÌÒ"
            Else
                s0 = "Í#" + (Math.Abs(a)).ToString + "/" + d.ToString + "#" + s2 + "ÌÒ"
            End If
            s6 = s0
            s6 = s0.Replace("Ò", "")
        End If
        ' The factor order in the problem is random.
        If rnd.Next(0, 2) < 1 Then
            monst0 = s0 + "×" + s1
        Else
            monst0 = s1 + "×" + s0
        End If
        ' Squaring makes the sign of the result depend only on c. Example: a=-2, d=3, c=3, f=4
        ' gives g=12 and h=36.
        g = a * a * c
        h = d * d * f
        i = 1
        ' g and h can reach 729 in absolute value, so the divisor search runs to 1000. In the
        ' example, i=12 reduces the fraction to 1/3.
        For t = 1 To 1000
            If g Mod t = 0 And h Mod t = 0 Then
                i = t
            End If
        Next
        g = g / i
        h = h / i
        ' The answer coefficient is written as an integer when the denominator reduces to 1.
        ' Otherwise it is written as a #g/h# fraction before the squared variable and the second
        ' variable, so the example prints "#1/3#x^y".
        If h = 1 Then
            Select Case g
                Case Is < -1
                    mkota0 = g.ToString + s3 + s4
                Case -1
                    mkota0 = "-" + s3 + s4
                Case 1
                    mkota0 = s3 + s4
                Case Is > 1
                    mkota0 = g.ToString + s3 + s4
            End Select
        Else
            If g < 0 Then
                mkota0 = "-#" + (Math.Abs(g)).ToString + "/" + h.ToString + "#" + s3 + s4
            Else
                mkota0 = "#" + (Math.Abs(g)).ToString + "/" + h.ToString + "#" + s3 + s4
            End If
        End If
        ' The working line writes the square as the base times itself times the second factor.
        stkota0 = s6 + "×" + s6 + "×" + s1
        stkota1 = mkota0
        stkota2 = ""
    End Sub


End Class
