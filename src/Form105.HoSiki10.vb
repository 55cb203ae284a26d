' Generates a random pair of linear equations in x and y whose solutions are small fractions, and
' builds display text for the problem, the answer and the elimination working. The solution is
' found with Cramer's rule. Each equation is then divided by a randomly chosen factor, so the
' displayed coefficients may be fractions. The working is built from the integer coefficients:
' both equations are scaled to eliminate one variable. Results go into shared fields (monst0,
' mkota0, stkota0 to stkota2), and fractions are written as "#numerator/denominator#" with any
' minus sign outside the hashes.
Partial Public Class Form105
    Inherits System.Windows.Forms.Form

    Sub HoSiki10()
        syoki()
        miti(1) = 7
        ' Blanks a 600 by 610 white area on the shared graphics object before anything new is
        ' drawn.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の連立方程式を解きなさい。"

        Dim a, b, c, d, e, f As Integer
        Dim h As Integer = 0
        Dim i, j, k, l, m, n, o, p, q, r, s, t, u, v As Integer
        Dim w As String = ""
        Dim x As String = ""
        Dim y As String = ""
        Dim z As String = ""
        Dim aa As String = ""
        Dim ab As String = ""
        Dim ac As String = ""
        Dim ad As String = ""
        Dim ae As String = ""
        Dim af As String = ""
        Dim ag As String = ""
        Dim ah As String = ""
        Dim ai As String = ""
        Dim aj As String = ""
        Dim ak As String = ""
        Dim al As String = ""
        Dim am As String = ""
        Dim an As String = ""
        Dim ao As String = ""
        Dim ap As String = ""
        Dim aq As String = ""
        Dim ar As String = ""
        Dim [as] As String = ""


        aa = "x"
        ab = "y"


        ' The system is a*x + b*y = e and d*x + c*y = f. Every coefficient is a nonzero integer
        ' with a random sign; |e| is 1 to 29 and the others are 1 to 9.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            e = rnd.Next(1, 30)
            If rnd.Next(0, 2) < 1 Then e = -1 * e
            f = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then f = -1 * f

            ' Cramer's rule for x: numerator e*c - b*f over determinant a*c - b*d.
            o = e * c - b * f
            n = a * c - b * d
            ' The sign is moved into the numerator so the denominator is positive and any minus
            ' sign is printed in front of the fraction.
            If n < 0 Then
                n = -1 * n
                o = -1 * o
            End If
            ' Keeps the largest h up to 200 that divides both values. |n| is at most 162, so for a
            ' nonzero determinant this is their greatest common divisor. For example, o = -6 and n
            ' = 4 give m = 2, then -3/2, shown as "x=-#3/2#".
            m = 1
            For h = 1 To 200
                If o Mod h = 0 And n Mod h = 0 Then m = h
            Next
            o = o / m
            n = n / m

            ' A denominator of 1 prints as a plain integer.
            If n = 1 Then
                ae = "x=" & o.ToString
            Else
                If o < 0 Then
                    ae = "x=-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                Else
                    ae = "x=#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                End If
            End If

            ' Cramer's rule for y, with the determinant's sign flipped to match the numerator e*d
            ' - a*f.
            r = e * d - a * f
            p = b * d - a * c
            If p < 0 Then
                p = -1 * p
                r = -1 * r
            End If
            m = 1
            For h = 1 To 200
                If r Mod h = 0 And p Mod h = 0 Then m = h
            Next
            r = r / m
            p = p / m

            If p = 1 Then
                af = "y=" & r.ToString
            Else
                If r < 0 Then
                    af = "y=-#" & Math.Abs(r).ToString & "/" & p.ToString & "#"
                Else
                    af = "y=#" & Math.Abs(r).ToString & "/" & p.ToString & "#"
                End If
            End If

        Loop Until a * c <> b * d And n < 11 And p < 11 And Math.Abs(o) < 20 And Math.Abs(r) < 20

        ' Splits the first equation's coefficients a, b, e into a common part m and pairwise parts
        ' t, u and v, each found by searching divisors 1 to 10. The results are used below to pick
        ' a scale factor s.
        o = a
        q = b
        r = e
        m = 1
        For h = 1 To 10
            If o Mod h = 0 And q Mod h = 0 And r Mod h = 0 Then m = h
        Next
        o = o / m
        q = q / m
        r = r / m
        t = 1
        For h = 1 To 10
            If o Mod h = 0 And q Mod h = 0 Then t = h
        Next
        o = o / t
        q = q / t
        u = 1
        For h = 1 To 10
            If q Mod h = 0 And r Mod h = 0 Then u = h
        Next
        q = q / u
        r = r / u
        v = 1
        For h = 1 To 10
            If o Mod h = 0 And r Mod h = 0 Then v = h
        Next
        o = o / v
        r = r / v

        ' Chooses one of seven products of those parts as s. For a = 2, b = 4, e = 6: m = 2, which
        ' leaves o = 1, q = 2, r = 3 with t = u = v = 1. Case 2 then gives s = 4.
        Select Case rnd.Next(0, 7)
            Case 0
                s = o * q * r * m * t * u * v
            Case 1
                s = o * m * t * u * v
            Case 2
                s = q * m * t * u * v
            Case 3
                s = r * m * t * u * v
            Case 4
                s = o * q * m * t * u * v
            Case 5
                s = o * r * m * t * u * v
            Case 6
                s = q * r * m * t * u * v
        End Select

        ' Divides a by s as a reduced fraction. A negative s flips the sign onto the numerator,
        ' and the same is done for b and e, so the whole equation is divided by s consistently.
        ' With the example above, 2/4 becomes "#1/2#x".
        o = a
        n = s
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If
        m = 1
        For h = 1 To 1000
            If o Mod h = 0 And n Mod h = 0 Then m = h
        Next
        o = o / m
        n = n / m

        ' The leading x term gets no plus sign. A coefficient of ±1 is written as "x" or "-x".
        If n = 1 Then
            Select Case o
                Case Is < -1
                    w = o.ToString & aa
                Case -1
                    w = "-" & aa
                Case 1
                    w = aa
                Case Is > 1
                    w = o.ToString & aa
            End Select
        Else
            If o < 0 Then
                w = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & aa
            Else
                w = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & aa
            End If
        End If

        o = b
        n = s
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If
        m = 1
        For h = 1 To 1000
            If o Mod h = 0 And n Mod h = 0 Then m = h
        Next
        o = o / m
        n = n / m

        ' The y term always carries a sign because it follows the x term. In the example, 4/4
        ' prints as "+y".
        If n = 1 Then
            Select Case o
                Case Is < -1
                    x = o.ToString & ab
                Case -1
                    x = "-" & ab
                Case 1
                    x = "+" & ab
                Case Is > 1
                    x = "+" & o.ToString & ab
            End Select
        Else
            If o < 0 Then
                x = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & ab
            Else
                x = "+#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & ab
            End If
        End If

        o = e
        n = s
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If
        m = 1
        For h = 1 To 1000
            If o Mod h = 0 And n Mod h = 0 Then m = h
        Next
        o = o / m
        n = n / m

        ' The constant side is printed with its own sign only. In the example, 6/4 reduces to
        ' "#3/2#".
        If n = 1 Then
            Select Case o
                Case Is < 0
                    ac = o.ToString
                Case 0
                    ac = "0"
                Case Is > 0
                    ac = o.ToString
            End Select
        Else
            If o = 0 Then
                ac = "0"
            Else
                If o < 0 Then
                    ac = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                Else
                    ac = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                End If
            End If
        End If

        ' The second equation goes through the same steps. Here d is the x coefficient, c is the y
        ' coefficient and f is the constant, and s is chosen afresh.
        o = d
        q = c
        r = f
        m = 1
        For h = 1 To 10
            If o Mod h = 0 And q Mod h = 0 And r Mod h = 0 Then m = h
        Next
        o = o / m
        q = q / m
        r = r / m
        t = 1
        For h = 1 To 10
            If o Mod h = 0 And q Mod h = 0 Then t = h
        Next
        o = o / t
        q = q / t
        u = 1
        For h = 1 To 10
            If q Mod h = 0 And r Mod h = 0 Then u = h
        Next
        q = q / u
        r = r / u
        v = 1
        For h = 1 To 10
            If o Mod h = 0 And r Mod h = 0 Then v = h
        Next
        o = o / v
        r = r / v

        Select Case rnd.Next(0, 7)
            Case 0
                s = o * q * r * m * t * u * v
            Case 1
                s = o * m * t * u * v
            Case 2
                s = q * m * t * u * v
            Case 3
                s = r * m * t * u * v
            Case 4
                s = o * q * m * t * u * v
            Case 5
                s = o * r * m * t * u * v
            Case 6
                s = q * r * m * t * u * v
        End Select

        o = d
        n = s
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If
        m = 1
        For h = 1 To 1000
            If o Mod h = 0 And n Mod h = 0 Then m = h
        Next
        o = o / m
        n = n / m

        If n = 1 Then
            Select Case o
                Case Is < -1
                    z = o.ToString & aa
                Case -1
                    z = "-" & aa
                Case 1
                    z = aa
                Case Is > 1
                    z = o.ToString & aa
            End Select
        Else
            If o < 0 Then
                z = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & aa
            Else
                z = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & aa
            End If
        End If

        o = c
        n = s
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If
        m = 1
        For h = 1 To 1000
            If o Mod h = 0 And n Mod h = 0 Then m = h
        Next
        o = o / m
        n = n / m

        If n = 1 Then
            Select Case o
                Case Is < -1
                    y = o.ToString & ab
                Case -1
                    y = "-" & ab
                Case 1
                    y = "+" & ab
                Case Is > 1
                    y = "+" & o.ToString & ab
            End Select
        Else
            If o < 0 Then
                y = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & ab
            Else
                y = "+#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & ab
            End If
        End If

        o = f
        n = s
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If
        m = 1
        For h = 1 To 1000
            If o Mod h = 0 And n Mod h = 0 Then m = h
        Next
        o = o / m
        n = n / m

        If n = 1 Then
            Select Case o
                Case Is < 0
                    ad = o.ToString
                Case 0
                    ad = "0"
                Case Is > 0
                    ad = o.ToString
            End Select
        Else
            If o = 0 Then
                ad = "0"
            Else
                If o < 0 Then
                    ad = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                Else
                    ad = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                End If
            End If
        End If

        ' Each equation's text is x term, y term, "=" and constant. The two equations, and
        ' likewise the answers x and y, are joined with "\" as a line separator.
        ag = w & x & "=" & ac
        ah = z & y & "=" & ad
        monst0 = ag & "\" & ah
        mkota0 = ae & "\" & af

        ' Divides each equation by the largest common divisor up to 20 of its three integer
        ' coefficients. The working below uses these reduced integers.
        m = 1
        For h = 1 To 20
            If a Mod h = 0 And b Mod h = 0 And e Mod h = 0 Then m = h
        Next
        a = a / m
        b = b / m
        e = e / m

        m = 1
        For h = 1 To 20
            If a Mod h = 0 And b Mod h = 0 And e Mod h = 0 Then m = h
        Next
        a = a / m
        b = b / m
        e = e / m

        m = 1
        For h = 1 To 20
            If d Mod h = 0 And c Mod h = 0 And f Mod h = 0 Then m = h
        Next
        d = d / m
        c = c / m
        f = f / m

        m = 1
        For h = 1 To 20
            If d Mod h = 0 And c Mod h = 0 And f Mod h = 0 Then m = h
        Next
        d = d / m
        c = c / m
        f = f / m

        '①
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        ' i scales the first equation and k scales the second, both derived from Smallbai(|a|,
        ' |d|). When that value is a common multiple of |a| and |d|, the x coefficients a*i and
        ' d*k have equal magnitude, so x cancels.
        Select Case a * i
            Case Is < -1
                aj = (a * i).ToString & aa
            Case -1
                aj = "-" & aa
            Case 1
                aj = aa
            Case Is > 1
                aj = (a * i).ToString & aa
        End Select

        Select Case b * i
            Case Is < -1
                ak = (b * i).ToString & ab
            Case -1
                ak = "-" & ab
            Case 1
                ak = "+" & ab
            Case Is > 1
                ak = "+" & (b * i).ToString & ab
        End Select
        ' The constant is stored without reformatting.
        [as] = (e * i).ToString

        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * k
            Case Is < -1
                al = (d * k).ToString & aa
            Case -1
                al = "-" & aa
            Case 1
                al = aa
            Case Is > 1
                al = (d * k).ToString & aa
        End Select

        Select Case c * k
            Case Is < -1
                am = (c * k).ToString & ab
            Case -1
                am = "-" & ab
            Case 1
                am = "+" & ab
            Case Is > 1
                am = "+" & (c * k).ToString & ab
        End Select
        ao = (f * k).ToString

        ' With x coefficients of the same sign the equations are subtracted ("-)"); otherwise they
        ' are added ("+)"). Either way the result contains only y. The result's y term is its
        ' leading term, so a positive coefficient gets no plus sign. ac is reused here for the
        ' combined constant.
        If a * d > 0 Then
            ai = "-)"
            Select Case i * b - k * c
                Case Is < -1
                    ar = (i * b - k * c).ToString & ab
                Case -1
                    ar = "-" & ab
                Case 1
                    ar = ab
                Case Is > 1
                    ar = (i * b - k * c).ToString & ab
            End Select
            ac = (e * i - f * k).ToString
        Else
            ai = "+)"
            Select Case i * b + k * c
                Case Is < -1
                    ar = (i * b + k * c).ToString & ab
                Case -1
                    ar = "-" & ab
                Case 1
                    ar = ab
                Case Is > 1
                    ar = (i * b + k * c).ToString & ab
            End Select
            ac = (e * i + f * k).ToString
        End If


        ' Pads each term to five characters so the scaled equations line up column by column.
        aj = aj.PadLeft(5)
        ak = ak.PadLeft(5)
        al = al.PadLeft(5)
        am = am.PadLeft(5)
        ' Five leading spaces put the remaining y term under the y column, because the x column is
        ' empty after elimination.
        ar = "     " & ar.PadLeft(5)

        ' Working lines for eliminating x, in order: the scaled first equation, the scaled second
        ' equation, the operator, the resulting y equation and the y answer af.
        stkota0 = aj & ak + "=" & [as] & "\" & al & am + "=" & ao + "\" & ai & "\" & ar + "=" & ac & "\" & af

        ' The same steps eliminate y instead. Here j and l come from Smallbai(|b|, |c|), and the
        ' comparison uses the sign of b*c.
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        Select Case a * j
            Case Is < -1
                aj = (a * j).ToString & aa
            Case -1
                aj = "-" & aa
            Case 1
                aj = aa
            Case Is > 1
                aj = (a * j).ToString & aa
        End Select

        Select Case b * j
            Case Is < -1
                ak = (b * j).ToString & ab
            Case -1
                ak = "-" & ab
            Case 1
                ak = "+" & ab
            Case Is > 1
                ak = "+" & (b * j).ToString & ab
        End Select
        [as] = (e * j).ToString

        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case Is < -1
                al = (d * l).ToString & aa
            Case -1
                al = "-" & aa
            Case 1
                al = aa
            Case Is > 1
                al = (d * l).ToString & aa
        End Select

        Select Case c * l
            Case Is < -1
                am = (c * l).ToString & ab
            Case -1
                am = "-" & ab
            Case 1
                am = "+" & ab
            Case Is > 1
                am = "+" & (c * l).ToString & ab
        End Select
        ao = (f * l).ToString

        If b * c > 0 Then
            ai = "-)"
            ' The remaining term is in x, so it is built from a and d and written with aa.
            Select Case j * a - l * d
                Case Is < -1
                    ar = (j * a - l * d).ToString & aa
                Case -1
                    ar = "-" & aa
                Case 1
                    ar = aa
                Case Is > 1
                    ar = (j * a - l * d).ToString & aa
            End Select
            ac = (e * j - f * l).ToString
        Else
            ai = "+)"
            Select Case j * a + l * d
                Case Is < -1
                    ar = (j * a + l * d).ToString & aa
                Case -1
                    ar = "-" & aa
                Case 1
                    ar = aa
                Case Is > 1
                    ar = (j * a + l * d).ToString & aa
            End Select
            ac = (e * j + f * l).ToString
        End If

        aj = aj.PadLeft(5)
        ak = ak.PadLeft(5)
        al = al.PadLeft(5)
        am = am.PadLeft(5)
        ' Five trailing spaces keep the x term under the x column. The working ends with the x
        ' answer ae instead of af.
        ar = ar.PadLeft(5) & "     "

        stkota1 = aj & ak + "=" & [as] & "\" & al & am + "=" & ao + "\" & ai & "\" & ar + "=" & ac & "\" & ae


        ' Rewrites the system with the reduced integer coefficients, using the same sign rules as
        ' above, and stores it in stkota2.
        Select Case a
            Case Is < -1
                w = a.ToString & aa
            Case -1
                w = "-" & aa
            Case 1
                w = aa
            Case Is > 1
                w = a.ToString & aa
        End Select

        Select Case b
            Case Is < -1
                x = b.ToString & ab
            Case -1
                x = "-" & ab
            Case 1
                x = "+" & ab
            Case Is > 1
                x = "+" & b.ToString & ab
        End Select
        ac = e.ToString

        Select Case d
            Case Is < -1
                z = d.ToString & aa
            Case -1
                z = "-" & aa
            Case 1
                z = aa
            Case Is > 1
                z = d.ToString & aa
        End Select

        Select Case c
            Case Is < -1
                y = c.ToString & ab
            Case -1
                y = "-" & ab
            Case 1
                y = "+" & ab
            Case Is > 1
                y = "+" & c.ToString & ab
        End Select
        ad = f.ToString

        ' The two integer equations are separated by "\" in the same layout as monst0.
        stkota2 = w + x + "=" & ac & "\" & z + y + "=" & ad


    End Sub

End Class
