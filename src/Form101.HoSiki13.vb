' Builds one randomly generated two-variable linear-system exercise, with its answer and worked
' solution, for the Form101 instance. It draws small integers that define two equations in
' bracketed form, retrying until the system has a unique solution whose reduced fractions stay
' small. It then reduces each equation's coefficients by a common divisor and renders both
' equations in random order into monst0 and the answers into mkota0. After that it expands the
' brackets into a·x+b·y=e and d·x+c·y=f. stkota0 and stkota1 receive elimination steps for
' removing x and removing y, and stkota2 receives the expanded pair. Strings use "\" between lines
' and # marks around fractions.
Partial Public Class Form101
    Inherits Form

    Sub HoSiki13()
        syoki()
        miti(1) = 7 '配点
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f, g, h As Integer
        h = 0
        Dim i, j, k, l, m, n, o, p, q, r, s, t, u As Integer
        Dim v, w, x, y As Integer
        Dim AA1, BB1, CC1, AB1, AB2, CC2 As String
        Dim xfuin, yfuin, FUIN, FUIN1, FUIN2, AEfuin, BEfuin, CEfuin As String
        AEfuin = ""
        BEfuin = ""
        CEfuin = ""
        Dim xfuin1, yfuin1, FUINa, FUIN1a, FUIN2a, AEfuin1, BEfuin1, CEfuin1 As String
        Dim AE, BE, CE, DE, FE As String
        Dim AE1, AE2, AE3, BE1, BE2, BE3 As String
        Dim isiki0, isiki1, isiki2 As String
        isiki0 = ""
        isiki1 = ""
        isiki2 = ""
        AE1 = ""
        AE2 = ""
        AE3 = ""
        BE1 = ""
        AE = ""
        BE = ""
        CE = ""
        DE = ""
        FE = ""
        AE2 = ""
        AE3 = ""
        xfuin = "x"
        yfuin = "y"
        ' Repeats the whole draw until the determinant a*c-b*d is nonzero, both reduced
        ' denominators are below 11 and both reduced numerators have absolute value below 10.
        Do
            ' The first equation is v(y·x + x·y) + w·y = e, where the variable named y multiplies
            ' the unknown x and the variable named x multiplies the unknown y. Each factor is
            ' drawn from ±1..9, so it is never zero.
            Do
                v = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then v = -1 * v
                y = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then y = -1 * y
                x = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then x = -1 * x
                w = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then w = -1 * w
                'v*x+w
                a = v * y
                ' After expansion, a = v*y is the x coefficient and b = v*x + w is the y
                ' coefficient. a cannot be zero, so this loop retries only when b cancels to 0,
                ' for example v=1, x=1, w=-1.
                b = v * x + w
            Loop While Not (a <> 0 And b <> 0)
            ' The second equation is s·x + r(u·x + t·y) = f, expanded to d·x + c·y = f. Here c =
            ' r*t is never zero, so the retry happens only when d = s + r*u is 0.
            Do
                s = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then s = -1 * s
                r = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then r = -1 * r
                u = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then u = -1 * u
                t = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then t = -1 * t
                's+r*u
                d = s + r * u
                c = r * t
            Loop While Not (d <> 0 And c <> 0)
            ' Right-hand sides fall in -29..29 and may be 0.
            e = rnd.Next(1, 60) - 30
            f = rnd.Next(1, 60) - 30
            'ここまで初期値を決定
            'ここから答えを決定
            o = e * c - b * f
            ' By Cramer's rule, x = (e*c - b*f)/(a*c - b*d). When the determinant n is 0, the
            ' divisor loop below does not run, and the outer loop condition rejects the draw.
            n = a * c - b * d
            ' Moves the sign onto the numerator so that the denominator n is positive for the
            ' divisor search and for formatting.
            If n < 0 Then
                n = (-1) * n
                o = (-1) * o
            End If
            ' m ends as the largest number up to n that divides both o and n. If o is 0, every hh
            ' qualifies, so n becomes 1 and the answer prints as x=0.
            m = 1
            'ここから約数処理
            For hh As Integer = 1 To n
                If o Mod hh = 0 And n Mod hh = 0 Then
                    m = hh
                End If
            Next hh
            ' Example: a=2, b=3, e=7, d=1, c=-1, f=1 gives n=-5 and o=-10, which flip to 5 and 10.
            ' With m=5 this yields o=2, n=1 and the string "x=2".
            o = o / m
            n = n / m
            '約数処理終わり
            If n = 1 Then
                ' A whole number prints plainly. Otherwise the fraction is written as "#num/den#"
                ' with any minus sign outside the marks, for example o=-3, n=4 gives "x=-#3/4#".
                AA1 = "x=" + o.ToString
            Else
                If o < 0 Then
                    AA1 = "x=-#" + Math.Abs(o).ToString + "/" + n.ToString + "#"
                Else
                    AA1 = "x=#" + Math.Abs(o).ToString + "/" + n.ToString + "#"
                End If
            End If
            'ここからy求める
            q = (e * d - a * f)
            ' The y numerator and denominator are the negations of the usual Cramer's-rule form.
            ' After the same sign flip and divisor search, the earlier example gives q=5, p=5 and
            ' reduces to "y=1".
            p = (b * d - a * c)
            If p < 0 Then
                p = (-1) * p
                q = (-1) * q
            End If
            m = 1
            'ここから約数処理
            For hh As Integer = 1 To p
                If q Mod hh = 0 And p Mod hh = 0 Then
                    m = hh
                End If
            Next hh
            q = q / m
            p = p / m
            '約数処理終わり
            If p = 1 Then
                CC1 = "y=" + q.ToString
            Else
                If q < 0 Then
                    CC1 = "y=-#" + Math.Abs(q).ToString + "/" + p.ToString + "#"
                Else
                    CC1 = "y=#" + Math.Abs(q).ToString + "/" + p.ToString + "#"
                End If
            End If
        Loop While Not (a * c <> b * d And n < 11 And p < 11 And Math.Abs(o) < 10 And Math.Abs(q) < 10)
        'ここから約分
        m = 1
        ' Dividing v, w and e by a shared divisor up to 10 keeps the first equation equivalent,
        ' because v scales the bracket and w and e are the remaining terms. The "/" result is a
        ' whole number because m divides each value.
        For hh As Integer = 1 To 10
            If v Mod hh = 0 And w Mod hh = 0 And e Mod hh = 0 Then
                m = hh
            End If
        Next hh
        v = v / m
        w = w / m
        e = e / m
        m = 1
        ' A divisor shared by both bracket coefficients, w and e can be removed from all four
        ' without changing the solution.
        For hh As Integer = 1 To 10
            If y Mod hh = 0 And x Mod hh = 0 And w Mod hh = 0 And e Mod hh = 0 Then
                m = hh
            End If
        Next hh
        y = y / m
        x = x / m
        w = w / m
        e = e / m
        m = 1
        ' The same reductions for the second equation divide first s, r and f, then s, u, t and f,
        ' so every term of s·x + r(u·x + t·y) = f scales together.
        For hh As Integer = 1 To 10
            If s Mod hh = 0 And r Mod hh = 0 And f Mod hh = 0 Then
                m = hh
            End If
        Next hh
        s = s / m
        r = r / m
        f = f / m
        m = 1
        For hh As Integer = 1 To 10
            If s Mod hh = 0 And u Mod hh = 0 And t Mod hh = 0 And f Mod hh = 0 Then
                m = hh
            End If
        Next hh
        s = s / m
        u = u / m
        t = t / m
        f = f / m
        '約分おわり
        '１．
        Select Case v
            ' Each of these Select blocks formats one coefficient: ±1 drops the digit, a leading
            ' term gets no "+", and a later term gets "+" when positive. A zero value matches no
            ' case and would leave the string unchanged, but every value formatted here is
            ' nonzero.
            Case Is < -1
                AEfuin = v.ToString
            Case -1
                AEfuin = "-"
            Case 1
                AEfuin = ""
            Case Is > 1
                AEfuin = v.ToString
        End Select
        Select Case y
            Case Is < -1
                BEfuin = y.ToString + xfuin
            Case -1
                BEfuin = "-" + xfuin
            Case 1
                BEfuin = xfuin
            Case Is > 1
                BEfuin = y.ToString + xfuin
        End Select
        Select Case x
            Case Is < -1
                CEfuin = x.ToString + yfuin
            Case -1
                CEfuin = "-" + yfuin
            Case 1
                CEfuin = "+" + yfuin
            Case Is > 1
                CEfuin = "+" + x.ToString + yfuin
        End Select
        Select Case w
            Case Is < -1
                yfuin1 = w.ToString + yfuin
            Case -1
                yfuin1 = "-" + yfuin
            Case 1
                yfuin1 = "+" + yfuin
            Case Is > 1
                yfuin1 = "+" + w.ToString + yfuin
        End Select
        Select Case s
            Case Is < -1
                FUIN = s.ToString + xfuin
            Case -1
                FUIN = "-" + xfuin
            Case 1
                FUIN = "" + xfuin
            Case Is > 1
                FUIN = s.ToString + xfuin
        End Select
        Select Case r
            Case Is < -1
                FUIN1 = r.ToString
            Case -1
                FUIN1 = "-"
            Case 1
                FUIN1 = "+"
            Case Is > 1
                FUIN1 = "+" + r.ToString
        End Select
        Select Case u
            Case Is < -1
                FUIN2 = u.ToString + xfuin
            Case -1
                FUIN2 = "-" + xfuin
            Case 1
                FUIN2 = "" + xfuin
            Case Is > 1
                FUIN2 = u.ToString + xfuin
        End Select
        Select Case t
            Case Is < -1
                FUINa = t.ToString + yfuin
            Case -1
                FUINa = "-" + yfuin
            Case 1
                FUINa = "+" + yfuin
            Case Is > 1
                FUINa = "+" + t.ToString + yfuin
        End Select
        ' e and f have already been divided by the reductions above, so the displayed right-hand
        ' sides match the reduced coefficients.
        isiki1 = e.ToString
        BE1 = f.ToString
        ' A coin flip decides which equation is shown first. The worked solutions below always use
        ' the first-equation/second-equation order.
        If rnd.Next(0, 2) < 1 Then
            BE3 = AEfuin + "(" + BEfuin + CEfuin + ")" + yfuin1 + "=" + isiki1
            BE2 = FUIN + FUIN1 + "(" + FUIN2 + FUINa + ")=" + BE1
        Else
            BE2 = AEfuin + "(" + BEfuin + CEfuin + ")" + yfuin1 + "=" + isiki1
            BE3 = FUIN + FUIN1 + "(" + FUIN2 + FUINa + ")=" + BE1
        End If
        ' Stores the question as two lines joined by "\" and the answer as the x line followed by
        ' the y line.
        monst0 = BE3 + "\" + BE2
        mkota0 = AA1 + "\" + CC1
        '連立
        a = v * y
        ' Recomputes the expanded coefficients from the reduced parameters, because those
        ' parameters may have been divided since the draw.
        b = v * x + w
        d = s + r * u
        c = r * t
        ' i and k scale the two equations by Smallbai(|a|,|d|) divided by |a| and by |d|, so that
        ' a*i and d*k have the same magnitude. Example: if Smallbai(2,1) gives 2, then i=1 and
        ' k=2.
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        Select Case a * i
            Case Is < -1
                AE = (a * i).ToString + xfuin
            Case -1
                AE = "-" + xfuin
            Case 1
                AE = "" + xfuin
            Case Is > 1
                AE = (a * i).ToString + xfuin
        End Select
        Select Case b * i
            Case Is < -1
                BE = (b * i).ToString + yfuin
            Case -1
                BE = "-" + yfuin
            Case 1
                BE = "+" + yfuin
            Case Is > 1
                BE = "+" + (b * i).ToString + yfuin
        End Select
        FE = (e * i).ToString
        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * k
            Case Is < -1
                CE = (d * k).ToString + xfuin
            Case -1
                CE = "-" + xfuin
            Case 1
                CE = "" + xfuin
            Case Is > 1
                CE = (d * k).ToString + xfuin
        End Select
        Select Case c * k
            Case Is < -1
                DE = (c * k).ToString + yfuin
            Case -1
                DE = "-" + yfuin
            Case 1
                DE = "+" + yfuin
            Case Is > 1
                DE = "+" + (c * k).ToString + yfuin
        End Select
        AE1 = (f * k).ToString
        ' With same-signed x coefficients, the equations are subtracted, otherwise added, so that
        ' x cancels. The resulting y coefficient cannot be zero, because that would require a*c =
        ' b*d, which the draw loop excluded. In the example this gives 3 - 2*(-1) = 5 and 7 - 2 =
        ' 5, i.e. "5y=5".
        If a * d > 0 Then
            AE2 = "-)"
            Select Case i * b - k * c
                Case Is < -1
                    AE3 = (i * b - k * c).ToString + yfuin
                Case -1
                    AE3 = "-" + yfuin
                Case 1
                    AE3 = "" + yfuin
                Case Is > 1
                    AE3 = (i * b - k * c).ToString + yfuin
            End Select
            isiki1 = (e * i - f * k).ToString
        Else
            AE2 = "+)"
            Select Case i * b + k * c
                Case Is < -1
                    AE3 = (i * b + k * c).ToString + yfuin
                Case -1
                    AE3 = "-" + yfuin
                Case 1
                    AE3 = "" + yfuin
                Case Is > 1
                    AE3 = (i * b + k * c).ToString + yfuin
            End Select
            isiki1 = (e * i + f * k).ToString
        End If
        ' PadLeft(5) aligns each term in a fixed-width column. The five leading spaces put the
        ' lone y term under the y column.
        AE = AE.PadLeft(5)
        BE = BE.PadLeft(5)
        CE = CE.PadLeft(5)
        DE = DE.PadLeft(5)
        AE3 = "     " + AE3.PadLeft(5)
        ' The x-elimination steps are the scaled equations, the operation marker, the result line
        ' and the y answer. CC1 must still hold that answer here, because it is overwritten
        ' further down.
        stkota0 = AE + BE + "=" + FE + "\" + CE + DE + "=" + AE1 + "\" + AE2 + "\" + AE3 + "=" + isiki1 + "\" + CC1
        ' Mirrors the block above with j and l scaling b and c, to eliminate y instead. The x
        ' result is padded on the right so that it sits in the x column, and the steps finish with
        ' the x answer AA1.
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        Select Case a * j
            Case Is < -1
                AE = (a * j).ToString + xfuin
            Case -1
                AE = "-" + xfuin
            Case 1
                AE = "" + xfuin
            Case Is > 1
                AE = (a * j).ToString + xfuin
        End Select
        Select Case b * j
            Case Is < -1
                BE = (b * j).ToString + yfuin
            Case -1
                BE = "-" + yfuin
            Case 1
                BE = "+" + yfuin
            Case Is > 1
                BE = "+" + (b * j).ToString + yfuin
        End Select
        FE = (e * j).ToString
        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case Is < -1
                CE = (d * l).ToString + xfuin
            Case -1
                CE = "-" + xfuin
            Case 1
                CE = "" + xfuin
            Case Is > 1
                CE = (d * l).ToString + xfuin
        End Select
        Select Case c * l
            Case Is < -1
                DE = (c * l).ToString + yfuin
            Case -1
                DE = "-" + yfuin
            Case 1
                DE = "+" + yfuin
            Case Is > 1
                DE = "+" + (c * l).ToString + yfuin
        End Select
        AE1 = (f * l).ToString
        If b * c > 0 Then
            AE2 = "-)"
            Select Case j * a - l * d
                Case Is < -1
                    AE3 = (j * a - l * d).ToString + xfuin
                Case -1
                    AE3 = "-" + xfuin
                Case 1
                    AE3 = "" + xfuin
                Case Is > 1
                    AE3 = (j * a - l * d).ToString + xfuin
            End Select
            isiki1 = (e * j - f * l).ToString
        Else
            AE2 = "+)"
            Select Case j * a + l * d
                Case Is < -1
                    AE3 = (j * a + l * d).ToString + xfuin
                Case -1
                    AE3 = "-" + xfuin
                Case 1
                    AE3 = "" + xfuin
                Case Is > 1
                    AE3 = (j * a + l * d).ToString + xfuin
            End Select
            isiki1 = (e * j + f * l).ToString
        End If
        AE = AE.PadLeft(5)
        BE = BE.PadLeft(5)
        CE = CE.PadLeft(5)
        DE = DE.PadLeft(5)
        AE3 = AE3.PadLeft(5) + "     "
        stkota1 = AE + BE + "=" + FE + "\" + CE + DE + "=" + AE1 + "\" + AE2 + "\" + AE3 + "=" + isiki1 + "\" + AA1
        ' AB1, CC1, AB2 and CC2 now hold the unscaled expanded terms. Reusing CC1 is only correct
        ' because stkota0 was built before this point.
        Select Case a
            Case Is < -1
                AB1 = a.ToString + xfuin
            Case -1
                AB1 = "-" + xfuin
            Case 1
                AB1 = "" + xfuin
            Case Is > 1
                AB1 = a.ToString + xfuin
        End Select
        Select Case b
            Case Is < -1
                CC1 = b.ToString + yfuin
            Case -1
                CC1 = "-" + yfuin
            Case 1
                CC1 = "+" + yfuin
            Case Is > 1
                CC1 = "+" + b.ToString + yfuin
        End Select
        FE = e.ToString
        Select Case d
            Case Is < -1
                AB2 = d.ToString + xfuin
            Case -1
                AB2 = "-" + xfuin
            Case 1
                AB2 = "" + xfuin
            Case Is > 1
                AB2 = d.ToString + xfuin
        End Select
        Select Case c
            Case Is < -1
                CC2 = c.ToString + yfuin
            Case -1
                CC2 = "-" + yfuin
            Case 1
                CC2 = "+" + yfuin
            Case Is > 1
                CC2 = "+" + c.ToString + yfuin
        End Select
        AE = f.ToString
        ' stkota2 holds the expanded system a·x+b·y=e and d·x+c·y=f in fixed order, independent of
        ' the random display order.
        stkota2 = AB1 + CC1 + "=" + FE + "\" + AB2 + CC2 + "=" + AE
    End Sub
End Class
