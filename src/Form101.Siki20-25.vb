' Generates random algebra exercises, one per method from Siki20 to Siki25: expanding and
' collecting two bracketed sums, dividing a binomial by an integer, writing a binomial over an
' integer as a reduced fraction, and multiplying monomials with integer, fractional or squared
' coefficients. Each method first calls syoki, sets miti(1) and the instruction in monst(0), picks
' a letter pair at random and draws nonzero coefficients from rnd. It then writes the problem to
' monst0, the answer to mkota0 and worked steps to stkota0 to stkota2. Problems are built from the
' answer's integers, or reduced by a common-divisor search, so answers come out as exact integers
' or reduced fractions. Expressions are plain strings that use ^, # and / marks, plus extra marker
' characters that this code only emits.
Partial Public Class Form101
    Inherits Form

#Region "計算式20～25"

    ''' <summary>
    ''' Builds c(ax+by+d)+h(ex+fy+i) and collects like terms into (ac+he)x+(bc+hf)y+(cd+hi).
    ''' Example: a=2, b=-3, d=4, c=-2, e=1, f=5, i=-6, h=3 gives the problem
    ''' "-2(2x-3y+4)+3(x+5y-6)", with j=-4+3=-1, k=6+15=21 and l=-8-18=-26, so the answer is
    ''' "-x+21y-26".
    ''' </summary>
    Sub Siki20()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim x, a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim a1 As String = ""
        Dim b1 As String = ""
        Dim c1 As String = ""
        Dim d1 As String
        Dim d0 As String = ""
        d1 = ""
        Dim e1 As String = ""
        Dim f1 As String = ""
        Dim g1 As String = ""
        Dim h0 As String = ""
        Dim i0 As String = ""
        Dim j0 As String = ""

        ' Values 0 to 7 pick x and y (eight chances in ten), 8 picks a and b, and 9 picks "x^"
        ' with "x" as the second letter.
        x = rnd.Next(0, 10) '0から9の10値をとる.
        If x >= 0 And x <= 7 Then
            d0 = "x"
            e1 = "y"
        ElseIf x = 8 Then
            d0 = "a"
            e1 = "b"
        ElseIf x = 9 Then
            d0 = "x^"
            e1 = "x"
        End If

        a = rnd.Next(1, 10) '1から9の9値をとる.
        ' Each sign flip has a one-in-two chance, so a, b and c range over ±1 to ±9 and are never
        ' zero.
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        b = rnd.Next(1, 10) '1から9の9値をとる.
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        c = rnd.Next(1, 10) '1から9の9値をとる.
        If rnd.Next(0, 2) < 1 Then c = -1 * c

        ' Keeps a visible multiplier in front of the first bracket; -1 becomes twice as likely as
        ' the other values, and c1 is then just "-".
        If c = 1 Then c = -1

        ' The leading term of a bracket gets no "+", and a coefficient of ±1 shows only the letter
        ' or "-letter"; b1 does carry "+" for positive values because it follows a1.
        Select Case a
            Case Is < -1
                a1 = a.ToString + d0
            Case Is = -1
                a1 = "-" + d0
            Case Is = 1
                a1 = d0
            Case Is > 1
                a1 = a.ToString + d0
        End Select
        Select Case b
            Case Is < -1
                b1 = b.ToString + e1
            Case Is = -1
                b1 = "-" + e1
            Case Is = 1
                b1 = "+" + e1
            Case Is > 1
                b1 = "+" + b.ToString + e1
        End Select
        Select Case c
            Case Is < -1
                c1 = c.ToString
            Case Is = -1
                c1 = "-"
            Case Is = 1
                c1 = ""
            Case Is > 1
                c1 = c.ToString
        End Select

        '==================================================================

        d = rnd.Next(1, 10) '1から9の9値をとる.
        If rnd.Next(0, 2) < 1 Then d = -1 * d

        ' d is nonzero, so f1 always carries an explicit sign and a plain "+d" never runs into the
        ' y term.
        If d < 0 Then
            f1 = d.ToString
        Else
            f1 = "+" + d.ToString
        End If
        If d = 0 Then
            f1 = ""
        End If

        e = rnd.Next(1, 10) '1から9の9値をとる.
        If rnd.Next(0, 2) < 1 Then e = -1 * e
        f = rnd.Next(1, 10) '1から9の9値をとる.
        If rnd.Next(0, 2) < 1 Then f = -1 * f
        h = rnd.Next(1, 10) '1から9の9値をとる.
        If rnd.Next(0, 2) < 1 Then h = -1 * h

        ' As with c, h is never 1; a positive h becomes "+h" in i0, which is what joins the two
        ' brackets in monst0.
        If h = 1 Then h = -1

        Select Case e
            Case Is < -1
                g1 = e.ToString + d0
            Case Is = -1
                g1 = "-" + d0
            Case Is = 1
                g1 = d0
            Case Is > 1
                g1 = e.ToString + d0
        End Select
        Select Case f
            Case Is < -1
                h0 = f.ToString + e1
            Case Is = -1
                h0 = "-" + e1
            Case Is = 1
                h0 = "+" + e1
            Case Is > 1
                h0 = "+" + f.ToString + e1
        End Select
        Select Case h
            Case Is < -1
                i0 = h.ToString
            Case Is = -1
                i0 = "-"
            Case Is = 1
                i0 = "+"
            Case Is > 1
                i0 = "+" + h.ToString
        End Select

        '======================================================================

        i = rnd.Next(1, 20) - 10
        If i <= 0 Then
            j0 = i.ToString
        Else
            j0 = "+" + i.ToString
        End If
        If i = 0 Then
            j0 = ""
        End If


        monst0 = c1 + "(" + a1 + b1 + f1 + ")" + i0 + "(" + g1 + h0 + j0 + ")" '問題式

        ' j is the x coefficient of the answer; if it is zero, d1 is empty and the y term below is
        ' written without a leading "+".
        j = a * c + h * e
        Select Case j
            Case Is < -1
                d1 = j.ToString + d0
            Case Is = -1
                d1 = "-" + d0
            Case Is = 0
                d1 = ""
            Case Is = 1
                d1 = d0
            Case Is > 1
                d1 = j.ToString + d0
        End Select
        ' k is the y coefficient; it is prefixed by the x part only when j is nonzero, so the
        ' answer never starts with "+".
        k = c * b + h * f
        If j = 0 Then
            Select Case k
                Case Is < -1
                    mkota0 = k.ToString + e1
                Case Is = -1
                    mkota0 = "-" + e1
                Case Is = 0
                    mkota0 = ""
                Case Is = 1
                    mkota0 = e1
                Case Is > 0
                    mkota0 = k.ToString + e1
            End Select
        Else
            Select Case k
                Case Is < -1
                    mkota0 = d1 + k.ToString + e1
                Case Is = -1
                    mkota0 = d1 + "-" + e1
                Case Is = 0
                    mkota0 = d1
                Case Is = 1
                    mkota0 = d1 + "+" + e1
                Case Is > 0
                    mkota0 = d1 + "+" + k.ToString + e1
            End Select
        End If
        ' l is the constant; it gets a "+" only when some letter term is already in mkota0.
        l = c * d + h * i
        If mkota0 = "" Then
            Select Case l
                Case Is < 0
                    mkota0 = l.ToString
                Case Is = 0
                    If mkota0 = "" Then
                        mkota0 = "0"
                    Else
                        mkota0 = mkota0
                    End If
                Case Is > 0
                    mkota0 = l.ToString
            End Select
        Else
            Select Case l
                Case Is < 0
                    mkota0 = mkota0 + l.ToString
                Case Is = 0
                    If mkota0 = "" Then
                        mkota0 = "0"
                    Else
                        mkota0 = mkota0
                    End If
                Case Is > 0
                    mkota0 = mkota0 + "+" + l.ToString
            End Select
        End If

        ' If every coefficient cancels, the answer is the single digit 0 and not an empty string.
        If j = 0 And k = 0 And l = 0 Then mkota0 = "0"

        ' a1 to j0 are reused here for the distributed products c*a, c*b, c*d, h*e, h*f and h*i,
        ' all nonzero; apart from a1, each carries its own sign so the pieces concatenate
        ' directly. In the example above they are -4x, +6y, -8, +3x, +15y and -18.
        Select Case c * a
            Case Is < -1
                a1 = (c * a).ToString + d0
            Case Is = -1
                a1 = "-" + d0
            Case Is = 1
                a1 = d0
            Case Is > 1
                a1 = (c * a).ToString + d0
        End Select
        Select Case c * b
            Case Is < -1
                b1 = (c * b).ToString + e1
            Case Is = -1
                b1 = "-" + e1
            Case Is = 1
                b1 = "+" + e1
            Case Is > 1
                b1 = "+" + (c * b).ToString + e1
        End Select

        Select Case h * e
            Case Is < -1
                g1 = (h * e).ToString + d0
            Case Is = -1
                g1 = "-" + d0
            Case Is = 1
                g1 = "+" + d0
            Case Is > 1
                g1 = "+" + (h * e).ToString + d0
        End Select
        Select Case h * f
            Case Is < -1
                h0 = (h * f).ToString + e1
            Case Is = -1
                h0 = "-" + e1
            Case Is = 1
                h0 = "+" + e1
            Case Is > 1
                h0 = "+" + (h * f).ToString + e1
        End Select

        Select Case c * d
            Case Is < 0
                f1 = (c * d).ToString
            Case Is = 0
                f1 = ""
            Case Is > 0
                f1 = "+" + (c * d).ToString
        End Select
        Select Case h * i
            Case Is < 0
                j0 = (h * i).ToString
            Case Is = 0
                j0 = ""
            Case Is > 0
                j0 = "+" + (h * i).ToString
        End Select

        ' stkota0 keeps bracket order, "-4x+6y-8+3x+15y-18" in the example; stkota1 regroups the
        ' same pieces as x terms, y terms and then constants, giving "-4x+3x+6y+15y-8-18".
        stkota0 = a1 + b1 + f1 + g1 + h0 + j0

        stkota1 = a1 + g1 + b1 + h0 + f1 + j0

        stkota2 = mkota0

    End Sub

    ''' <summary>
    ''' Starts from the answer ax+by and multiplies both terms by c, so dividing by c is always
    ''' exact. Example: a=3, b=-2, c=-4 gives the problem "(-12x+8y)÷(-4)", step "-12x÷(-4)+8y÷(-4)"
    ''' and answer "3x-2y".
    ''' </summary>
    Sub Siki21()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim x, a, b, c, d, e As Integer
        Dim a1 As String = ""
        Dim b1 As String = ""
        Dim c1 As String = ""
        Dim d1 As String
        Dim d0 As String = ""
        d1 = ""
        Dim e1 As String
        Dim e0 As String = ""
        e1 = ""

        x = rnd.Next(0, 10) '0から9の10値をとる.
        If x >= 0 And x <= 7 Then
            d0 = "x"
            e1 = "y"
        ElseIf x = 8 Then
            d0 = "a"
            e1 = "b"
        ElseIf x = 9 Then
            d0 = "x^"
            e1 = "x"
        End If

        a = rnd.Next(1, 10) '1から9の9値をとる.
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        b = rnd.Next(1, 10) '1から9の9値をとる.
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        c = rnd.Next(1, 10) '1から9の9値をとる.
        If rnd.Next(0, 2) < 1 Then c = -1 * c

        ' Rules out a divisor of 1, so the exercise always changes the coefficients.
        If c = 1 Then c = -1

        Select Case a
            Case Is < -1
                a1 = a.ToString + d0
            Case Is = -1
                a1 = "-" + d0
            Case Is = 1
                a1 = d0
            Case Is > 1
                a1 = a.ToString + d0
        End Select
        Select Case b
            Case Is < -1
                b1 = b.ToString + e1
            Case Is = -1
                b1 = "-" + e1
            Case Is = 1
                b1 = "+" + e1
            Case Is > 1
                b1 = "+" + b.ToString + e1
        End Select
        ' A negative divisor is put in parentheses because it follows ÷ in both the problem and
        ' the step.
        Select Case c
            Case Is < -1
                c1 = "(" + c.ToString + ")"
            Case Is = -1
                c1 = "(-1)"
            Case Is = 1
                c1 = "1"
            Case Is > 1
                c1 = c.ToString
        End Select

        ' d and e are products of nonzero factors, so both dividend terms are always present.
        d = a * c
        Select Case d
            Case Is < -1
                d1 = d.ToString + d0
            Case Is = -1
                d1 = "-" + d0
            Case Is = 0
                d1 = ""
            Case Is = 1
                d1 = d0
            Case Is > 1
                d1 = d.ToString + d0
        End Select
        e = c * b
        Select Case e
            Case Is < -1
                e0 = e.ToString + e1
            Case Is = -1
                e0 = "-" + e1
            Case Is = 0
                e0 = d1
            Case Is = 1
                e0 = "+" + e1
            Case Is > 0
                e0 = "+" + e.ToString + e1
        End Select

        monst0 = "(" + d1 + e0 + ")" + "÷" + c1 '問題式

        mkota0 = a1 + b1 '解答式

        ' The first step divides each term of the bracket by c1 separately.
        stkota0 = d1 + "÷" + c1 + e0 + "÷" + c1 '途中式1

        stkota1 = mkota0 '途中式2

        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds (ax+by)÷c and gives the answer as a fraction reduced to lowest terms with a positive
    ''' denominator, or as a plain binomial when the denominator reduces to 1.
    ''' </summary>
    Sub Siki22()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim x, a, b, c, d, e, f, h, i As Integer
        Dim a1 As String = ""
        Dim b1 As String
        Dim c1 As String = ""
        Dim d1 As String
        Dim a0 As String = ""
        b1 = ""
        Dim c0 As String = ""
        d1 = ""
        Dim e1 As String = ""
        Dim f1 As String = ""

        x = rnd.Next(0, 10) '0から9の10値をとる.
        If x >= 0 And x <= 7 Then
            a0 = "x"
            c0 = "y"
        ElseIf x = 8 Then
            a0 = "a"
            c0 = "b"
        ElseIf x = 9 Then
            a0 = "x^"
            c0 = "x"
        End If

        '===================================================================================

        a = rnd.Next(1, 10) '1から9の9値をとる.
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        ' b is a times 1 to 5, possibly negated, so every factor of a divides b and any factor a
        ' shares with c also divides b, which makes reduction likely.
        b = a * rnd.Next(1, 6)
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        '=================================================================
        '分子の項を形成する.

        Select Case a
            Case Is < -1
                a1 = a.ToString + a0
            Case Is = -1
                a1 = "-" + a0
            Case Is = 1
                a1 = a0
            Case Is > 1
                a1 = a.ToString + a0
        End Select
        Select Case b
            Case Is < -1
                b1 = b.ToString + c0
            Case Is = -1
                b1 = "-" + c0
            Case Is = 1
                b1 = "+" + c0
            Case Is > 1
                b1 = "+" + b.ToString + c0
        End Select

        '================================================================

        c = rnd.Next(1, 10) '1から9の9値をとる.
        If rnd.Next(0, 2) < 1 Then c = -1 * c
        If c = 1 Then c = -1
        ' d is 1, so e and f start as plain copies of a and b.
        d = 1

        If c < 0 Then
            c1 = "(" + c.ToString + ")"
            d1 = c.ToString
        Else
            c1 = c.ToString
            d1 = c1
        End If


        monst0 = "(" + a1 + b1 + ")" + "÷" + c1 '問題式

        ' The step rewrites the division as one fraction, with the unreduced numerator over c as
        ' drawn, sign included.
        stkota0 = "#" + a1 + b1 + "/" + d1 + "#" '途中式1

        e = a * d
        f = b * d


        ' Moves a negative sign from the denominator onto both numerator terms, so h is always
        ' positive after this.
        h = c
        If h < 0 Then
            e = -1 * e
            f = -1 * f
            h = -1 * h
        End If

        ' Keeps the largest r from 1 to 10 that divides e, f and h; because h is at most 9, this
        ' is their greatest common divisor. Example: a=4, b=-8, c=-6 give e=-4, f=8, h=6 after the
        ' sign move, then i=2 and "#-2x+4y/3#".
        i = 1
        For r As Integer = 1 To 10
            If (e Mod r = 0) And (h Mod r = 0) And (f Mod r = 0) Then i = r
        Next

        ' The divisions are exact because i divides all three values.
        e = e / i
        f = f / i
        h = h / i

        Select Case e
            Case Is < -1
                a1 = e.ToString + a0
            Case Is = -1
                a1 = "-" + a0
            Case Is = 1
                a1 = a0
            Case Is > 1
                a1 = e.ToString + a0
        End Select
        Select Case f
            Case Is < -1
                b1 = f.ToString + c0
            Case Is = -1
                b1 = "-" + c0
            Case Is = 1
                b1 = "+" + c0
            Case Is > 1
                b1 = "+" + f.ToString + c0
        End Select

        mkota0 = a1 + b1 '解答式

        ' A denominator of 1 is left off, so for example a=3, b=6, c=3 reduce to e=1, f=2 and the
        ' answer "x+2y".
        If h = 1 Then
            mkota0 = mkota0 '#/1#の形は避ける
        Else
            mkota0 = "#" + mkota0 + "/" + h.ToString + "#"
        End If

        If mkota0 = "" Then mkota0 = "0"
        ' When the step already equals the answer, no further steps are shown.
        If stkota0 = mkota0 Then
            stkota1 = "" '問題式と解答式の式が同じなら途中式は表示しない
            stkota2 = ""
        Else
            stkota1 = mkota0
            stkota2 = ""
        End If
    End Sub


    ''' <summary>
    ''' Multiplies two monomials a·c1 and b·f1, written in random order, and gives the answer as the
    ''' product ab followed by both letters.
    ''' </summary>
    Sub Siki23()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim x As Integer
        Dim a, b, c As Integer
        Dim a1 As String = ""
        Dim b1 As String = ""
        Dim c1 As String
        Dim d1 As String = ""
        c1 = ""
        Dim e1 As String = ""
        Dim f1 As String = ""
        Dim g1 As String = ""

        ' Twelve choices here: besides the three pairs used above, 10 gives "x" with "y^" and 11
        ' gives "xy" with "z".
        x = rnd.Next(0, 12) '0から11の12値をとる.
        If x >= 0 And x <= 7 Then
            c1 = "x"
            f1 = "y"
        ElseIf x = 8 Then
            c1 = "a"
            f1 = "b"
        ElseIf x = 9 Then
            c1 = "x^"
            f1 = "y"
        ElseIf x = 10 Then
            c1 = "x"
            f1 = "y^"
        ElseIf x = 11 Then
            c1 = "xy"
            f1 = "z"
        End If

        '===============================================

        a = rnd.Next(1, 10) '1から9の9値をとる.
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        b = rnd.Next(1, 10) '1から9の9値をとる.
        If rnd.Next(0, 2) < 1 Then b = -1 * b

        '===============================================
        '計算式1及び計算式2の形成

        Select Case a
            Case Is < -1
                ' A negative coefficient is put in parentheses both in its factor a1 and in e1,
                ' the coefficient part of the step; a coefficient of 1 leaves e1 empty so it drops
                ' out of the step.
                a1 = "(" + a.ToString + c1 + ")"
                e1 = "(" + a.ToString + ")×"
            Case Is = -1
                a1 = "(-" + c1 + ")"
                e1 = "(-1)×"
            Case Is = 1
                a1 = c1
                e1 = ""
            Case Is > 1
                a1 = a.ToString + c1
                e1 = a.ToString + "×"
        End Select
        Select Case b
            Case Is < -1
                b1 = "(" + b.ToString + f1 + ")"
                g1 = "(" + b.ToString + ")×"
            Case Is = -1
                b1 = "(-" + f1 + ")"
                g1 = "(-1)×"
            Case Is = 1
                b1 = f1
                g1 = ""
            Case Is > 1
                b1 = b.ToString + f1
                g1 = b.ToString + "×"
        End Select

        ' The order of the two factors is random, but the step and the answer do not depend on it.
        If rnd.Next(0, 2) < 1 Then
            monst0 = a1 + "×" + b1
        Else
            monst0 = b1 + "×" + a1
        End If

        c = a * b
        Select Case c
            Case Is < -1
                d1 = c.ToString
            Case Is = -1
                d1 = "-"
            Case Is = 1
                d1 = ""
            Case Is > 1
                d1 = c.ToString
        End Select

        mkota0 = d1 + c1 + f1 '解答式
        ' The step multiplies the coefficients first and then the letters. Example: a=-3, b=2 with
        ' x and y give "(-3x)×2y" or "2y×(-3x)", step "(-3)×2×x×y" and answer "-6xy".
        stkota0 = e1 + g1 + c1 + "×" + f1 '途中式1
        stkota1 = mkota0
        stkota2 = ""

        ' With both coefficients 1 there is nothing to compute, so the step is just the answer and
        ' no more steps follow.
        If a = 1 And b = 1 Then
            stkota0 = mkota0
            stkota1 = ""
            stkota2 = ""
        End If

    End Sub

    ''' <summary>
    ''' Multiplies two monomials whose coefficients are the fractions a/b and c/d, each reduced
    ''' first, and gives the product coefficient in lowest terms.
    ''' </summary>
    Sub Siki24()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim h As Integer
        Dim a1 As String = ""
        Dim b1 As String = ""
        Dim c1 As String = ""
        Dim d1 As String = ""
        Dim e1 As String = ""
        Dim f1 As String = ""
        Dim x As Integer
        x = rnd.Next(0, 12) '0から11の12値をとる.
        If x >= 0 And x <= 7 Then
            c1 = "x"
            d1 = "y"
        ElseIf x = 8 Then
            c1 = "a"
            d1 = "b"
        ElseIf x = 9 Then
            c1 = "x^"
            d1 = "y"
        ElseIf x = 10 Then
            c1 = "x"
            d1 = "y^"
        ElseIf x = 11 Then
            c1 = "xy"
            d1 = "z"
        End If

        '=========================================================================

        a = rnd.Next(1, 10) '1から9の9値をとる.
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        ' Only the numerator is given a sign, so denominators b and d are always positive.
        b = rnd.Next(1, 10) '1から9の9値をとる.

        e = a
        f = b
        h = 1
        ' Keeps the largest s from 1 to 10 dividing both values; as |a| and b are at most 9, this
        ' is their greatest common divisor. Example: a=-6, b=4 gives h=2 and the coefficient -3/2.
        For s As Integer = 1 To 10
            If (e Mod s = 0) And (f Mod s = 0) Then
                h = s
            End If
        Next
        e = e / h
        f = f / h
        a = e
        b = f

        ' A denominator of 1 is formatted like the integer coefficients of Siki23; otherwise the
        ' numerator magnitude and denominator go in the # / # form, and a negative fraction gets a
        ' leading "-" and is wrapped in the Í and Ì characters.
        If b = 1 Then
            Select Case a
                Case Is < -1
                    a1 = "(" + a.ToString + c1 + ")"
                    e1 = "(" + a.ToString + ")×"
                Case Is = -1
                    a1 = "(-" + c1 + ")"
                    e1 = "(-1)×"
                Case Is = 1
                    a1 = c1
                    e1 = ""
                Case Is > 1
                    a1 = a.ToString + c1
                    e1 = a.ToString + "×"
            End Select
        Else
            If a < 0 Then
                a1 = "Í" + "-#" + Math.Abs(a).ToString + "/" + b.ToString + "#" + c1 + "Ì"
                e1 = "Í" + "-#" + Math.Abs(a).ToString + "/" + b.ToString + "#" + "Ì×"
            Else
                a1 = "#" + Math.Abs(a).ToString + "/" + b.ToString + "#" + c1
                e1 = "#" + Math.Abs(a).ToString + "/" + b.ToString + "#" + "×"
            End If
        End If

        c = rnd.Next(1, 10) '1から9の9値をとる.
        If rnd.Next(0, 2) < 1 Then c = -1 * c
        d = rnd.Next(1, 10) '1から9の9値をとる.

        e = c
        f = d
        h = 1
        For s As Integer = 1 To 10
            If (e Mod s = 0) And (f Mod s = 0) Then h = s
        Next
        e = e / h
        f = f / h
        c = e
        d = f

        If d = 1 Then
            Select Case c
                Case Is < -1
                    b1 = "(" + c.ToString + d1 + ")"
                    f1 = "(" + c.ToString + ")×"
                Case Is = -1
                    b1 = "(-" + d1 + ")"
                    f1 = "(-1)×"
                Case Is = 1
                    b1 = d1
                    f1 = ""
                Case Is > 1
                    b1 = c.ToString + d1
                    f1 = c.ToString + "×"
            End Select
        Else
            If c < 0 Then
                b1 = "Í" + "-#" + Math.Abs(c).ToString + "/" + d.ToString + "#" + d1 + "Ì"
                f1 = "Í" + "-#" + Math.Abs(c).ToString + "/" + d.ToString + "#" + "Ì×"
            Else
                b1 = "#" + Math.Abs(c).ToString + "/" + d.ToString + "#" + d1
                f1 = "#" + Math.Abs(c).ToString + "/" + d.ToString + "#" + "×"
            End If
        End If

        If rnd.Next(0, 2) < 1 Then
            monst0 = a1 + "×" + b1
        Else
            monst0 = b1 + "×" + a1
        End If


        '問題式

        e = a * c
        ' Numerator and denominator products reach at most 81 in magnitude, so a search up to 100
        ' finds their greatest common divisor. Example: -3/2 and 4/9 give e=-12, f=18, h=6, so
        ' -2/3 and the answer "-#2/3#xy".
        f = b * d
        h = 1
        For s As Integer = 1 To 100
            If (e Mod s = 0) And (f Mod s = 0) Then
                h = s
            End If
        Next
        e = e / h
        f = f / h

        '=========================================================================

        If f = 1 Then
            Select Case e
                Case Is < -1
                    mkota0 = e.ToString + c1 + d1
                Case Is = -1
                    mkota0 = "-" + c1 + d1
                Case Is = 1
                    mkota0 = c1 + d1
                Case Is > 1
                    mkota0 = e.ToString + c1 + d1
            End Select
        Else
            If e < 0 Then
                mkota0 = "-#" + Math.Abs(e).ToString + "/" + f.ToString + "#" + c1 + d1
            Else
                mkota0 = "#" + Math.Abs(e).ToString + "/" + f.ToString + "#" + c1 + d1
            End If
        End If

        '=========================================================================


        stkota0 = e1 + f1 + c1 + "×" + d1 '途中式1
        ' The step built just above multiplies the two coefficient pieces and then the letters;
        ' stkota1 repeats the answer as the final step.
        stkota1 = mkota0
        stkota2 = ""

        ' Only when both reduced coefficients are 1 is the step replaced by the answer alone.
        If a = 1 And b = 1 And c = 1 And d = 1 Then
            stkota0 = mkota0
            stkota1 = ""
            stkota2 = ""
        End If
    End Sub

    ''' <summary>
    ''' Multiplies the square of (a/d)·c8 by (c/f)·d1, so the answer coefficient is a·a·c over d·d·f
    ''' in lowest terms, followed by the squared letters d0 and then d1.
    ''' </summary>
    Sub Siki25()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, d As Integer
        Dim c8 As String
        Dim a1 As String = ""
        Dim c1 As String = ""
        Dim d1 As String
        Dim d0 As String = ""
        c8 = ""
        Dim d2 As String = ""
        d1 = ""
        Dim d8 As String = ""

        Dim b, c, e, f, h, i, j As Integer

        Dim x As Integer
        x = rnd.Next(0, 10) '0から9の10値をとる.
        ' d0 always holds the letters of c8, each followed by "^", so for "ab" it is "a^b^".
        If x >= 0 And x <= 7 Then
            c8 = "x"
            d0 = "x^"
            d1 = "y"
        ElseIf x = 8 Then
            c8 = "a"
            d0 = "a^"
            d1 = "b"
        ElseIf x = 9 Then
            c8 = "ab"
            d0 = "a^b^"
            d1 = "c"
        End If

        '=======================================================================

        a = rnd.Next(1, 10) '1から9の9値をとる.
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        ' Keeps the squared coefficient from being exactly 1 as drawn, though reducing with d can
        ' still bring it to 1, for example a=2, d=2.
        If a = 1 Then a = -1
        d = rnd.Next(1, 10) '1から9の9値をとる.

        h = a
        i = d
        j = 1
        ' |a| and d are at most 9, so the largest divisor up to 10 is their greatest common
        ' divisor.
        For t As Integer = 1 To 10
            If (h Mod t = 0) And (i Mod t = 0) Then j = t

        Next
        h = h / j
        i = i / j
        a = h
        d = i


        Do
            b = rnd.Next(1, 10) '1から9の9値をとる
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            e = rnd.Next(1, 10) '1から9の9値をとる


            h = b
            i = e
            j = 1
            For t As Integer = 1 To 10
                If (h Mod t = 0) And (i Mod t = 0) Then j = t

            Next
            h = h / j
            i = i / j
        Loop Until i <> 1

        b = h
        e = i


        '========================================================================
        c = rnd.Next(1, 10) '1から9の9値をとる.
        If rnd.Next(0, 2) < 1 Then c = -1 * c
        f = rnd.Next(1, 10) '1から9の9値をとる.

        h = c
        i = f
        j = 1
        For t As Integer = 1 To 100
            If (h Mod t = 0) And (i Mod t = 0) Then
                j = t
            End If
        Next
        h = h / j
        i = i / j


        c = h
        f = i

        ' A whole-number coefficient is formatted like an integer factor, with parentheses around
        ' negatives; otherwise the same fraction form as in Siki24 is used.
        If f = 1 Then
            Select Case c
                Case Is < -1
                    d2 = "(" + c.ToString + d1 + ")"
                Case Is = -1
                    d2 = "(" + "-" + d1 + ")"
                Case Is = 1
                    d2 = d1
                Case Is > 1
                    d2 = c.ToString + d1
            End Select
        Else
            If c < 0 Then
                d2 = "Í" + "-#" + Math.Abs(c).ToString + "/" + f.ToString + "#" + d1 + "Ì"
            Else
                d2 = "#" + Math.Abs(c).ToString + "/" + f.ToString + "#" + d1
            End If
        End If

        ' The whole base is put in parentheses when the coefficient is not 1 and then marked with
        ' "^"; d8 keeps the same text without "^" for writing the square as a repeated factor.
        If d = 1 Then
            Select Case a
                Case Is < -1
                    a1 = "(" + a.ToString + c8 + ")^"
                Case Is = -1
                    a1 = "(" + "-" + c8 + ")^"
                Case Is = 1
                    a1 = c8 + "^"
                Case Is > 1
                    a1 = "(" + a.ToString + c8 + ")^"
            End Select
            d8 = a1
            d8 = a1.Replace("^", "")
        Else
            ' For a fractional coefficient a1 ends with Ò after the closing marker, and d8 is a1
            ' with Ò removed.
            If a < 0 Then
                a1 = "Í" + "-#" + Math.Abs(a).ToString + "/" + d.ToString + "#" + c8 + "ÌÒ"
            Else
                a1 = "Í" + "#" + Math.Abs(a).ToString + "/" + d.ToString + "#" + c8 + "ÌÒ"
            End If
            d8 = a1
            d8 = a1.Replace("Ò", "")
        End If


        If rnd.Next(0, 2) < 1 Then
            monst0 = a1 + "×" + d2
        Else
            monst0 = d2 + "×" + a1
        End If

        ' The products can reach 729 in magnitude, so the search goes up to 1000 to find their
        ' greatest common divisor. Example: a=-2, d=3, c=3, f=4 give h=12, i=36, j=12 and the
        ' reduced coefficient 1/3, so the answer is "#1/3#x^y".
        h = a * a * c
        i = d * d * f
        j = 1
        For s As Integer = 1 To 1000
            If (h Mod s = 0) And (i Mod s = 0) Then
                j = s
            End If
        Next
        h = h / j
        i = i / j

        If i = 1 Then
            Select Case h
                Case Is < -1
                    mkota0 = h.ToString + d0 + d1
                Case Is = -1
                    mkota0 = "-" + d0 + d1
                Case Is = 1
                    mkota0 = d0 + d1
                Case Is > 1
                    mkota0 = h.ToString + d0 + d1
            End Select
        Else
            If h < 0 Then
                mkota0 = "-#" + Math.Abs(h).ToString + "/" + i.ToString + "#" + d0 + d1
            Else
                mkota0 = "#" + Math.Abs(h).ToString + "/" + i.ToString + "#" + d0 + d1
            End If
        End If


        ' The step writes the square as its base twice, followed by the other factor; stkota1 is
        ' the answer.
        stkota0 = d8 + "×" + d8 + "×" + d2
        stkota1 = mkota0
        stkota2 = ""
    End Sub

#End Region

End Class
