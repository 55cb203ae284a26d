' Builds one randomly generated problem of two simultaneous linear equations in x and y, with its
' answer and two worked solutions. The integers a, b, e and d, c, f are the coefficients and
' constants of a*x+b*y=e and d*x+c*y=f. They are redrawn until Cramer's rule gives small reduced
' fractions. Each equation is then shown divided by a randomly chosen scale s, which can give
' fractional coefficients. The problem, answer and steps are written to the form-level strings
' monst0, mkota0 and stkota0 to stkota2. In these strings "\" separates display lines and "#n/d#"
' marks a fraction. Elimination steps reuse a, b, e, d, c, f after they have been reduced by
' common factors, so the order of sections matters.
Partial Public Class Form104
    Inherits System.Windows.Forms.Form

    Sub HoSiki10()

        Call syoki()

        miti(1) = 7

        ' Clears a 600 by 610 area to white on the form's shared Graphics g before the new problem
        ' is built.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        '問題
        monst(0) = "次の連立方程式を解きなさい。"

        ' One-letter integers are scratch values reused by every section below; o, n, m, q, r are
        ' overwritten many times, so read each block from its own assignments.
        Dim a, b, c, d, e, f As Integer
        Dim h As Integer = 0
        Dim i, j, k, l, m, n, o, p, q, r, s, t, u, v As Integer

        Dim tx1 As String = ""
        Dim ty1 As String = ""
        Dim ty2 As String
        Dim tx2 As String = ""
        Dim varX As String = ""
        Dim varY As String
        Dim tc1 As String = ""
        varY = ""
        ty2 = ""
        Dim tc2 As String = ""
        Dim ansX, ansY, line1, line2 As String
        Dim opMark As String = ""
        Dim sx1 As String = ""
        Dim sy1 As String = ""
        Dim sx2 As String = ""
        Dim sy2 As String = ""
        Dim blank1 As String = ""
        Dim sc2 As String = ""
        Dim blank2, blank3, rterm As String
        Dim sc1 As String = ""
        blank2 = ""
        blank3 = ""
        rterm = ""
        ansX = ""
        line1 = ""
        ansY = ""
        line2 = ""

        varX = "x"
        varY = "y"

        ' Draws coefficients in ±1..9 (e in ±1..29, never 0) and retries until the system has one
        ' solution whose reduced x and y have a denominator under 11 and a numerator magnitude
        ' under 20.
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

            'x=
            o = e * c - b * f
            ' By Cramer's rule x = (e*c - b*f)/(a*c - b*d); the sign moves into the numerator so
            ' the denominator is positive. Example: 2x+y=5, x-y=1 gives o=-6, n=-3, flipped to
            ' 6/3.
            n = a * c - b * d
            If n < 0 Then n = -1 * n : o = -1 * o
            m = 1
            ' Takes the largest cnt up to 200 that divides both values, which covers any |a*c-b*d|
            ' ≤ 162, so the fraction ends fully reduced; 6/3 becomes 2/1. A zero numerator reduces
            ' to 0/1.
            For cnt As Integer = 1 To 200
                If o Mod cnt = 0 And n Mod cnt = 0 Then m = cnt
            Next
            o = CInt(o / m)
            n = CInt(n / m)
            ' A denominator of 1 prints as a whole number ("x=2"); otherwise the sign goes outside
            ' the #…# fraction marker.
            If n = 1 Then
                ansX = "x=" & o.ToString
            Else
                If o < 0 Then
                    ansX = "x=-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                Else
                    ansX = "x=#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                End If
            End If

            'y=
            r = e * d - a * f
            ' y = (e*d - a*f)/(b*d - a*c), the same determinant with its sign flipped. In the
            ' 2x+y=5, x-y=1 example r=3 and p=3, so "y=1".
            p = b * d - a * c
            If p < 0 Then p = -1 * p : r = -1 * r
            m = 1
            For cnt As Integer = 1 To 200
                If r Mod cnt = 0 And p Mod cnt = 0 Then m = cnt
            Next
            r = CInt(r / m)
            p = CInt(p / m)
            If p = 1 Then
                ansY = "y=" & r.ToString
            Else
                If r < 0 Then
                    ansY = "y=-#" & Math.Abs(r).ToString & "/" & p.ToString & "#"
                Else
                    ansY = "y=#" & Math.Abs(r).ToString & "/" & p.ToString & "#"
                End If
            End If

        Loop Until (a * c <> b * d) And n < 11 And p < 11 And Math.Abs(o) < 20 And Math.Abs(r) < 20

        '係数
        o = a
        ' Splits a, b, e into factors: m is their common factor (up to 10), then t, u, v are the
        ' leftover pairwise common factors of (o,q), (q,r) and (o,r), leaving o, q, r with no
        ' shared factors.
        q = b
        r = e
        m = 1
        For cnt As Integer = 1 To 10
            If o Mod cnt = 0 And q Mod cnt = 0 And r Mod cnt = 0 Then m = cnt
        Next
        o = CInt(o / m) : q = CInt(q / m) : r = CInt(r / m)
        t = 1
        For cnt As Integer = 1 To 10
            If o Mod cnt = 0 And q Mod cnt = 0 Then t = cnt
        Next
        o = CInt(o / t) : q = CInt(q / t)
        u = 1
        For cnt As Integer = 1 To 10
            If q Mod cnt = 0 And r Mod cnt = 0 Then u = cnt
        Next
        q = CInt(q / u) : r = CInt(r / u)
        v = 1
        For cnt As Integer = 1 To 10
            If o Mod cnt = 0 And r Mod cnt = 0 Then v = cnt
        Next
        o = CInt(o / v) : r = CInt(r / v)

        '係数
        Select Case rnd.Next(0, 7)
            ' Picks the scale s as a random product of these factors; equation 1 is then shown
            ' with every term divided by s. Example a=2, b=1, e=5: case 2 gives s=1 (unchanged),
            ' case 0 gives s=10 and "#1/5#x+#1/10#y=#1/2#".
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

        'x
        o = a
        ' The x coefficient a/s is reduced like the answers, with a negative s moved into the
        ' numerator so the denominator stays positive.
        n = s
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If

        m = 1
        ' The search runs to 1000 because s can be a product of several factors and may exceed the
        ' earlier 200 limit.
        For cnt As Integer = 1 To 1000
            If o Mod cnt = 0 And n Mod cnt = 0 Then m = cnt
        Next
        o = CInt(o / m)
        n = CInt(n / m)
        ' The x term leads the line, so positive values get no "+", and ±1 prints as "x" or "-x".
        If n = 1 Then
            Select Case o
                Case Is < -1
                    tx1 = o.ToString & varX
                Case -1
                    tx1 = "-" & varX
                Case 1
                    tx1 = varX
                Case Is > 1
                    tx1 = o.ToString & varX
            End Select
        Else
            If o < 0 Then
                tx1 = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & varX
            Else
                tx1 = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & varX
            End If
        End If

        'y
        o = b
        n = s
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If

        m = 1
        For cnt As Integer = 1 To 1000
            If o Mod cnt = 0 And n Mod cnt = 0 Then m = cnt
        Next
        o = CInt(o / m)
        n = CInt(n / m)
        ' The y term follows the x term, so positive coefficients carry a leading "+", including
        ' before a fraction marker.
        If n = 1 Then
            Select Case o
                Case Is < -1
                    ty1 = o.ToString & varY
                Case -1
                    ty1 = "-" & varY
                Case 1
                    ty1 = "+" & varY
                Case Is > 1
                    ty1 = "+" & o.ToString & varY
            End Select
        Else
            If o < 0 Then
                ty1 = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & varY
            Else
                ty1 = "+#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & varY
            End If
        End If

        '定数項
        o = e
        n = s
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If

        m = 1
        For cnt As Integer = 1 To 1000
            If o Mod cnt = 0 And n Mod cnt = 0 Then m = cnt
        Next
        o = CInt(o / m)
        n = CInt(n / m)
        ' Constants stand alone after "=", so they never get a "+"; e is never 0, so the zero
        ' branches are only a fallback.
        If n = 1 Then
            Select Case o
                Case Is < 0
                    tc1 = o.ToString
                Case 0
                    tc1 = "0"
                Case Is > 0
                    tc1 = o.ToString
            End Select
        Else
            If o = 0 Then
                tc1 = "0"
            Else
                If o < 0 Then
                    tc1 = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                Else
                    tc1 = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                End If
            End If
        End If

        '係数
        o = d
        ' Second equation: the same factor split and random scale as for equation 1, applied to d,
        ' c, f with a new random draw, so the two lines are usually scaled differently.
        q = c
        r = f
        m = 1
        For cnt As Integer = 1 To 10
            If o Mod cnt = 0 And q Mod cnt = 0 And r Mod cnt = 0 Then m = cnt
        Next
        o = CInt(o / m) : q = CInt(q / m) : r = CInt(r / m)
        t = 1
        For cnt As Integer = 1 To 10
            If o Mod cnt = 0 And q Mod cnt = 0 Then t = cnt
        Next
        o = CInt(o / t) : q = CInt(q / t)
        u = 1
        For cnt As Integer = 1 To 10
            If q Mod cnt = 0 And r Mod cnt = 0 Then u = cnt
        Next
        q = CInt(q / u) : r = CInt(r / u)
        v = 1
        For cnt As Integer = 1 To 10
            If o Mod cnt = 0 And r Mod cnt = 0 Then v = cnt
        Next
        o = CInt(o / v) : r = CInt(r / v)

        '係数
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

        'x
        o = d
        n = s
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If

        m = 1
        For cnt As Integer = 1 To 1000
            If o Mod cnt = 0 And n Mod cnt = 0 Then m = cnt
        Next
        o = CInt(o / m)
        n = CInt(n / m)
        If n = 1 Then
            Select Case o
                Case Is < -1
                    tx2 = o.ToString & varX
                Case -1
                    tx2 = "-" & varX
                Case 1
                    tx2 = varX
                Case Is > 1
                    tx2 = o.ToString & varX
            End Select
        Else
            If o < 0 Then
                tx2 = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & varX
            Else
                tx2 = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & varX
            End If
        End If

        'y
        o = c
        n = s
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If

        m = 1
        For cnt As Integer = 1 To 1000
            If o Mod cnt = 0 And n Mod cnt = 0 Then m = cnt
        Next
        o = CInt(o / m)
        n = CInt(n / m)
        If n = 1 Then
            Select Case o
                Case Is < -1
                    ty2 = o.ToString & varY
                Case -1
                    ty2 = "-" & varY
                Case 1
                    ty2 = "+" & varY
                Case Is > 1
                    ty2 = "+" & o.ToString & varY
            End Select
        Else
            If o < 0 Then
                ty2 = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & varY
            Else
                ty2 = "+#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & varY
            End If
        End If

        '定数項
        o = f
        n = s
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If

        m = 1
        For cnt As Integer = 1 To 1000
            If o Mod cnt = 0 And n Mod cnt = 0 Then m = cnt
        Next
        o = CInt(o / m)
        n = CInt(n / m)
        If n = 1 Then
            Select Case o
                Case Is < 0
                    tc2 = o.ToString
                Case 0
                    tc2 = "0"
                Case Is > 0
                    tc2 = o.ToString
            End Select
        Else
            If o = 0 Then
                tc2 = "0"
            Else
                If o < 0 Then
                    tc2 = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                Else
                    tc2 = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                End If
            End If
        End If

        ' Each displayed equation is the concatenation x term, y term, "=", constant.
        line1 = tx1 & ty1 & "=" & tc1
        line2 = tx2 & ty2 & "=" & tc2

        ' The problem text holds both equations as two display lines separated by "\".
        monst0 = line1 & "\" & line2

        ' The answer pair uses the strings built inside the generation loop.
        mkota0 = ansX & "\" & ansY

        '変形1
        m = 1
        ' Divides a, b, e by their largest common factor up to 20; since |a| ≤ 9 this is their
        ' exact greatest common divisor. The same is done for d, c, f below. These reduced
        ' integers are used by both elimination walkthroughs and the final restatement.
        For cnt As Integer = 1 To 20
            If a Mod cnt = 0 And b Mod cnt = 0 And e Mod cnt = 0 Then m = cnt
        Next
        a = CInt(a / m) : b = CInt(b / m) : e = CInt(e / m)

        m = 1
        For cnt As Integer = 1 To 20
            If a Mod cnt = 0 And b Mod cnt = 0 And e Mod cnt = 0 Then m = cnt
        Next
        a = CInt(a / m) : b = CInt(b / m) : e = CInt(e / m)

        m = 1
        For cnt As Integer = 1 To 20
            If d Mod cnt = 0 And c Mod cnt = 0 And f Mod cnt = 0 Then m = cnt
        Next
        d = CInt(d / m) : c = CInt(c / m) : f = CInt(f / m)

        m = 1
        For cnt As Integer = 1 To 20
            If d Mod cnt = 0 And c Mod cnt = 0 And f Mod cnt = 0 Then m = cnt
        Next
        d = CInt(d / m) : c = CInt(c / m) : f = CInt(f / m)

        ' Multipliers for eliminating x: i scales equation 1 and k scales equation 2, from
        ' Smallbai's value for |a| and |d| divided by each. If Smallbai gives 2 for a=2, d=1, then
        ' i=1 and k=2, so both x coefficients become 2.
        i = CInt(Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a))
        Select Case a * i
            Case Is < -1
                sx1 = (a * i).ToString & varX
            Case -1
                sx1 = "-" & varX
            Case 1
                sx1 = varX
            Case Is > 1
                sx1 = (a * i).ToString & varX
        End Select
        Select Case b * i
            Case Is < -1
                sy1 = (b * i).ToString & varY
            Case -1
                sy1 = "-" & varY
            Case 1
                sy1 = "+" & varY
            Case Is > 1
                sy1 = "+" & (b * i).ToString & varY
        End Select

        ' Scaled constants are plain integers; a negative value keeps its own "-".
        sc1 = (e * i).ToString

        k = CInt(Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d))
        Select Case d * k
            Case Is < -1
                sx2 = (d * k).ToString & varX
            Case -1
                sx2 = "-" & varX
            Case 1
                sx2 = varX
            Case Is > 1
                sx2 = (d * k).ToString & varX
        End Select
        Select Case c * k
            Case Is < -1
                sy2 = (c * k).ToString & varY
            Case -1
                sy2 = "-" & varY
            Case 1
                sy2 = "+" & varY
            Case Is > 1
                sy2 = "+" & (c * k).ToString & varY
        End Select
        sc2 = (f * k).ToString

        ' When a and d share a sign, the scaled x terms are equal and the equations are subtracted
        ' ("-)"); otherwise they are opposite and added ("+)"). Example: 1*(2x+y=5) minus
        ' 2*(x-y=1) gives 3y=3.
        If a * d > 0 Then
            opMark = "-)"
            ' The y coefficient left after eliminating x cannot be 0: it equals k*(b*d - a*c)/a,
            ' and the generation loop rejected a*c = b*d. That is why no zero case is needed here
            ' or in the x version below.
            Select Case i * b - k * c
                Case Is < -1
                    rterm = (i * b - k * c).ToString & varY
                Case -1
                    rterm = "-" & varY
                Case 1
                    rterm = varY
                Case Is > 1
                    rterm = (i * b - k * c).ToString & varY
            End Select
            tc1 = (e * i - f * k).ToString
        Else
            opMark = "+)"
            Select Case i * b + k * c
                Case Is < -1
                    rterm = (i * b + k * c).ToString & varY
                Case -1
                    rterm = "-" & varY
                Case 1
                    rterm = varY
                Case Is > 1
                    rterm = (i * b + k * c).ToString & varY
            End Select
            tc1 = (e * i + f * k).ToString
        End If

        ' Pads each term to 5 characters so the x and y columns of the two scaled equations line
        ' up in the display.
        sx1 = sx1.PadLeft(5)
        sy1 = sy1.PadLeft(5)
        sx2 = sx2.PadLeft(5)
        sy2 = sy2.PadLeft(5)

        ' Five leading spaces take the place of the eliminated x column, so the resulting y term
        ' lines up under the y terms above.
        rterm = "     " & rterm.PadLeft(5)

        ' Walkthrough 1 has five lines: scaled equation 1, scaled equation 2, the add/subtract
        ' mark, the resulting equation in y, and the y answer.
        stkota0 = sx1 & sy1 & "=" & sc1 & "\" & sx2 & sy2 & "=" & sc2 & "\" & opMark & "\" & rterm & "=" & tc1 & "\" & ansY

        '変形2
        j = CInt(Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b))
        ' Walkthrough 2 mirrors walkthrough 1 but eliminates y: j and l come from Smallbai's value
        ' for |b| and |c| and scale equations 1 and 2.
        Select Case a * j
            Case Is < -1
                sx1 = (a * j).ToString & varX
            Case -1
                sx1 = "-" & varX
            Case 1
                sx1 = varX
            Case Is > 1
                sx1 = (a * j).ToString & varX
        End Select
        Select Case b * j
            Case Is < -1
                sy1 = (b * j).ToString & varY
            Case -1
                sy1 = "-" & varY
            Case 1
                sy1 = "+" & varY
            Case Is > 1
                sy1 = "+" & (b * j).ToString & varY
        End Select

        sc1 = (e * j).ToString

        l = CInt(Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c))
        Select Case d * l
            Case Is < -1
                sx2 = (d * l).ToString & varX
            Case -1
                sx2 = "-" & varX
            Case 1
                sx2 = varX
            Case Is > 1
                sx2 = (d * l).ToString & varX
        End Select
        Select Case c * l
            Case Is < -1
                sy2 = (c * l).ToString & varY
            Case -1
                sy2 = "-" & varY
            Case 1
                sy2 = "+" & varY
            Case Is > 1
                sy2 = "+" & (c * l).ToString & varY
        End Select
        sc2 = (f * l).ToString

        ' Subtract when b and c share a sign, add otherwise. The remaining x coefficient is
        ' nonzero for the same determinant reason as above.
        If b * c > 0 Then
            opMark = "-)"
            Select Case j * a - l * d
                Case Is < -1
                    rterm = (j * a - l * d).ToString & varX
                Case -1
                    rterm = "-" & varX
                Case 1
                    rterm = varX
                Case Is > 1
                    rterm = (j * a - l * d).ToString & varX
            End Select
            tc1 = (e * j - f * l).ToString
        Else
            opMark = "+)"
            Select Case j * a + l * d
                Case Is < -1
                    rterm = (j * a + l * d).ToString & varX
                Case -1
                    rterm = "-" & varX
                Case 1
                    rterm = varX
                Case Is > 1
                    rterm = (j * a + l * d).ToString & varX
            End Select
            tc1 = (e * j + f * l).ToString
        End If
        sx1 = sx1.PadLeft(5)
        sy1 = sy1.PadLeft(5)
        sx2 = sx2.PadLeft(5)
        sy2 = sy2.PadLeft(5)

        ' Here the 5 spaces go after the x term, filling the eliminated y column.
        rterm = rterm.PadLeft(5) & "     "
        ' Ends with the x answer, since this walkthrough solves for x first.
        stkota1 = sx1 & sy1 & "=" & sc1 & "\" & sx2 & sy2 & "=" & sc2 & "\" & opMark & "\" & rterm & "=" & tc1 & "\" & ansX

        'もとの式
        Select Case a
            ' Restates the system with the reduced integer coefficients, with no scaling by s,
            ' using the same sign and ±1 rules as the displayed equations.
            Case Is < -1
                tx1 = a.ToString & varX
            Case -1
                tx1 = "-" & varX
            Case 1
                tx1 = varX
            Case Is > 1
                tx1 = a.ToString & varX
        End Select
        Select Case b
            Case Is < -1
                ty1 = b.ToString & varY
            Case -1
                ty1 = "-" & varY
            Case 1
                ty1 = "+" & varY
            Case Is > 1
                ty1 = "+" & b.ToString & varY
        End Select
        tc1 = e.ToString
        Select Case d
            Case Is < -1
                tx2 = d.ToString & varX
            Case -1
                tx2 = "-" & varX
            Case 1
                tx2 = varX
            Case Is > 1
                tx2 = d.ToString & varX
        End Select
        Select Case c
            Case Is < -1
                ty2 = c.ToString & varY
            Case -1
                ty2 = "-" & varY
            Case 1
                ty2 = "+" & varY
            Case Is > 1
                ty2 = "+" & c.ToString & varY
        End Select
        tc2 = f.ToString
        ' The integer form goes to stkota2 in the same two-line "\"-separated layout as monst0.
        stkota2 = tx1 & ty1 & "=" & tc1 & "\" & tx2 & ty2 & "=" & tc2

    End Sub

End Class
