' Builds one random exercise in which the student solves two linear equations in x and y, along
' with its answer and two worked elimination solutions. syoki is called first. A loop then draws
' integer coefficients until the system has a unique solution with small reduced fractions. The
' first equation is printed with its numbers divided by 10 as decimals, and the second with
' fractions over a random common denominator. The same integer system is then solved once by
' cancelling x and once by cancelling y, each route becoming backslash-separated lines in the
' shared fields monst0, mkota0, stkota0, stkota1 and stkota2.
Partial Public Class Form111
    Inherits Form

    '3元1次
    ''' <summary>
    ''' Fills monst(0), monst0 (the two equations), mkota0 (the answers), stkota0 and stkota1 (the
    ''' two worked solutions) and stkota2.
    ''' </summary>
    Sub HoSiki11()
        syoki()

        miti(1) = 7
        ' The prompt text means "Solve the following simultaneous equations."
        monst(0) = "次の連立方程式を解きなさい。"
        Dim i, j, k, l, m, n, o, p, q, r, s, t, u, v, z, a, b, c, d, e, f As Integer
        Dim at As String = ""
        Dim au As String = ""
        Dim av As String = ""
        Dim aw As String = ""
        Dim ax As String = ""
        Dim ay As String = ""
        Dim ba As String = ""
        Dim bb As String = ""
        Dim bc As String = ""
        Dim bd As String = ""
        Dim be As String = ""
        Dim bf As String = ""
        Dim bg As String = ""
        Dim bh As String = ""
        Dim bi As String = ""
        Dim bo As String = ""
        Dim bp As String = ""
        Dim br As String = ""
        Dim bs As String = ""
        Dim bt As String = ""

        ba = ""
        bb = ""
        bc = ""
        bd = ""
        be = ""
        bf = ""
        bo = ""
        bp = ""
        br = ""
        bs = ""
        bt = ""
        ' aw and ax are the two variable names used in every term built below.
        aw = "x"
        ax = "y"
        ' The system is a·x + b·y = e and d·x + c·y = f, so x = (ec − bf)/(ac − bd) and y = (ed −
        ' af)/(bd − ac); the loop repeats until the determinant ac − bd is nonzero and both
        ' reduced answers have a denominator below 11 and a numerator smaller than 20 in
        ' magnitude.
        Do

            ' a, b, c and d take magnitudes 1 to 9 and e and f take 1 to 29, each with a random
            ' sign, so none of them is zero.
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
            f = rnd.Next(1, 30)
            If rnd.Next(0, 2) < 1 Then f = -1 * f
            o = e * c - b * f
            n = a * c - b * d
            ' Moving the sign onto the numerator keeps the denominator positive, so a minus sign
            ' is printed only in front of the whole fraction.
            If n < 0 Then
                n = -1 * n
                o = -1 * o
            End If
            ' m ends as the largest z up to 2000 dividing both values, and dividing by it puts the
            ' fraction in lowest terms; for example 2x+3y=8 with x−y=−1 gives o = 5, n = 5, m = 5
            ' and "x=1". When n is 0 every z divides it, but such a draw fails the loop test
            ' anyway.
            m = 1
            For z = 1 To 2000
                If o Mod z = 0 And n Mod z = 0 Then m = z
            Next
            o = o / m
            n = n / m
            ' A denominator of 1 prints a whole number; otherwise the fraction goes between '#'
            ' marks with the minus outside, e.g. o = −3, n = 4 gives "x=-#3/4#".
            If n = 1 Then
                bs = "x=" & o.ToString
            Else
                If o < 0 Then
                    bs = "x=-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                Else
                    bs = "x=#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                End If
            End If

            ' Same reduction for y; p starts as bd − ac, the same magnitude as n before reduction,
            ' and the example above gives r = 10, p = 5, then "y=2".
            r = e * d - a * f
            p = b * d - a * c
            If p < 0 Then p = -1 * p : r = -1 * r
            m = 1
            For z = 1 To 2000
                If r Mod z = 0 And p Mod z = 0 Then m = z
            Next
            r = r / m
            p = p / m


            If p = 1 Then
                bt = "y=" & r.ToString
            Else
                If r < 0 Then
                    bt = "y=-#" & Math.Abs(r).ToString & "/" & p.ToString & "#"
                Else
                    bt = "y=#" & Math.Abs(r).ToString & "/" & p.ToString & "#"
                End If
            End If
        Loop Until a * c <> b * d And n < 11 And p < 11 And Math.Abs(o) < 20 And Math.Abs(r) < 20

        ' The first equation is divided by the common factor of a, b and e (up to 10) before
        ' display; 2x+3y=8 has factor 1 and stays as it is.
        o = a
        q = b
        r = e
        m = 1
        For z = 1 To 10
            If o Mod z = 0 And q Mod z = 0 And r Mod z = 0 Then m = z
        Next
        a = o / m
        b = q / m
        e = r / m

        ' Each number of the first equation is shown divided by s = 10; since |a| and |b| are 1 to
        ' 9 those ratios never reduce to whole numbers and print as decimals, e.g. a = 2 gives 1/5
        ' and "0.2x", b = 3 gives "+0.3y", e = 8 gives "0.8".
        s = 10
        o = a
        n = s
        If n < 0 Then o = -1 * o : n = -1 * n
        m = 1
        For z = 1 To 1000
            If o Mod z = 0 And n Mod z = 0 Then m = z
        Next
        o = o / m
        n = n / m

        If n = 1 Then
            Select Case o
                Case Is < -1
                    ba = o.ToString & aw
                Case -1
                    ba = "-" & aw
                Case 1
                    ba = aw
                Case Is > 1
                    ba = o.ToString & aw
            End Select
        Else
            ' o / n is a Double, so its text uses the current culture's decimal separator.
            ba = (o / n).ToString & aw
        End If
        o = b
        n = s
        If n < 0 Then o = -1 * o : n = -1 * n
        m = 1
        For z = 1 To 1000
            If o Mod z = 0 And n Mod z = 0 Then m = z
        Next
        o = o / m
        n = n / m

        If n = 1 Then
            ' A coefficient of ±1 prints as a bare sign with the variable; the y term carries a
            ' "+" when positive, while the leading x term never does.
            Select Case o
                Case Is < -1
                    bb = o.ToString & ax
                Case -1
                    bb = "-" & ax
                Case 1
                    bb = "+" & ax
                Case Is > 1
                    bb = "+" & o.ToString & ax
            End Select
        Else
            If o < 0 Then
                bb = (o / n).ToString & ax
            Else
                bb = "+" & (o / n).ToString & ax
            End If


        End If

        o = e
        n = s
        If n < 0 Then o = -1 * o : n = -1 * n
        m = 1
        For z = 1 To 1000
            If o Mod z = 0 And n Mod z = 0 Then m = z
        Next
        o = o / m
        n = n / m
        If n = 1 Then
            Select Case o
                Case Is < 0
                    bc = o.ToString
                Case 0
                    bc = "0"
                Case Is > 0
                    bc = o.ToString
            End Select
        Else
            If o = 0 Then
                bc = "0"
            Else
                bc = (o / n).ToString
            End If
        End If

        ' For the second equation m is the common factor of d, c and f, and t, u and v are the
        ' further common factors of each pair left after that; o, q and r are copies, so d, c and
        ' f themselves are not changed here.
        o = d
        q = c
        r = f
        m = 1
        For z = 1 To 10
            If o Mod z = 0 And q Mod z = 0 And r Mod z = 0 Then m = z
        Next
        o = o / m
        q = q / m
        r = r / m
        t = 1
        For z = 1 To 10
            If o Mod z = 0 And q Mod z = 0 Then t = z
        Next
        o = o / t
        q = q / t
        u = 1
        For z = 1 To 10
            If q Mod z = 0 And r Mod z = 0 Then u = z
        Next
        q = q / u
        r = r / u
        v = 1
        For z = 1 To 10
            If o Mod z = 0 And r Mod z = 0 Then v = z
        Next
        o = o / v
        r = r / v


        ' The denominator s is a random product of these reduced values and factors, so some terms
        ' divide evenly and others stay fractions. s can be negative, and the sign is then moved
        ' onto the numerators below. Example: d = 1, c = −1, f = −1 give all factors 1, and case 2
        ' gives s = −1, so the equation prints "-x+y=1".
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
        If n < 0 Then o = -1 * o : n = -1 * n
        m = 1
        For z = 1 To 1000
            If o Mod z = 0 And n Mod z = 0 Then m = z
        Next
        o = o / m
        n = n / m

        If n = 1 Then
            Select Case o
                Case Is < -1
                    bo = o.ToString & aw
                Case -1
                    bo = "-" & aw
                Case 1
                    bo = aw
                Case Is > 1
                    bo = o.ToString & aw
            End Select
        Else
            ' Fraction terms use the same '#' form as the answers with the sign outside, e.g. d =
            ' 3, s = 4 gives "#3/4#x".
            If o < 0 Then
                bo = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & aw
            Else
                bo = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & aw
            End If
        End If

        o = c
        n = s
        If n < 0 Then o = -1 * o : n = -1 * n
        m = 1
        For z = 1 To 1000
            If o Mod z = 0 And n Mod z = 0 Then m = z
        Next
        o = o / m
        n = n / m

        If n = 1 Then
            Select Case o
                Case Is < -1
                    bp = o.ToString & ax
                Case -1
                    bp = "-" & ax
                Case 1
                    bp = "+" & ax
                Case Is > 1
                    bp = "+" & o.ToString & ax
            End Select
        Else
            If o < 0 Then
                bp = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & ax
            Else
                bp = "+#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & ax
            End If


        End If
        o = f
        n = s
        If n < 0 Then o = -1 * o : n = -1 * n
        m = 1
        For z = 1 To 1000
            If o Mod z = 0 And n Mod z = 0 Then m = z
        Next
        o = o / m
        n = n / m
        If n = 1 Then
            Select Case o
                Case Is < 0
                    bd = o.ToString
                Case 0
                    bd = "0"
                Case Is > 0
                    bd = o.ToString
            End Select
        Else
            If o = 0 Then
                bd = "0"
            Else
                If o < 0 Then
                    bd = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                Else
                    bd = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                End If

            End If
        End If

        ' Each equation is "left=right"; a backslash separates the two equations in monst0 and the
        ' two answers in mkota0.
        bg = ba & bb & "=" & bc
        bh = bo & bp & "=" & bd
        monst0 = bg & "\" & bh
        mkota0 = bs & "\" & bt


        ' The worked solutions use the integer system, with each equation divided by the common
        ' factor of its three numbers (up to 20), which leaves the solution unchanged.
        m = 1
        For z = 1 To 20
            If a Mod z = 0 And b Mod z = 0 And e Mod z = 0 Then m = z
        Next
        a = a / m
        b = b / m
        e = e / m
        m = 1
        For z = 1 To 20
            If a Mod z = 0 And b Mod z = 0 And e Mod z = 0 Then m = z
        Next
        a = a / m
        b = b / m
        e = e / m
        m = 1
        For z = 1 To 20
            If d Mod z = 0 And c Mod z = 0 And f Mod z = 0 Then m = z
        Next
        d = d / m
        c = c / m
        f = f / m
        m = 1
        For z = 1 To 20
            If d Mod z = 0 And c Mod z = 0 And f Mod z = 0 Then m = z
        Next
        d = d / m
        c = c / m
        f = f / m

        '1
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        ' i and j are Smallbai of |a| and |d| divided by |a| and |d| respectively, and they scale
        ' the two equations before x is cancelled; these Select blocks print ±1 as a bare sign and
        ' put "+" only before the y term.
        Select Case a * i
            Case Is < -1
                at = (a * i).ToString & aw
            Case -1
                at = "-" & aw
            Case 1
                at = aw
            Case Is > 1
                at = (a * i).ToString & aw
        End Select
        Select Case b * i
            Case Is < -1
                au = (b * i).ToString & ax
            Case -1
                au = "-" & ax
            Case 1
                au = "+" & ax
            Case Is > 1
                au = "+" & (b * i).ToString & ax
        End Select
        be = (e * i).ToString
        j = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * j
            Case Is < -1
                av = (d * j).ToString & aw
            Case -1
                av = "-" & aw
            Case 1
                av = aw
            Case Is > 1
                av = (d * j).ToString & aw
        End Select
        Select Case c * j
            Case Is < -1
                ay = (c * j).ToString & ax
            Case -1
                ay = "-" & ax
            Case 1
                ay = "+" & ax
            Case Is > 1
                ay = "+" & (c * j).ToString & ax
        End Select
        bf = (f * j).ToString
        ' When a and d share a sign the scaled x terms agree, so the rows are subtracted ("-)");
        ' otherwise they are added ("+)"). The remaining y coefficient is never zero, since that
        ' would need ac = bd, which the loop rejects. Example: if Smallbai(2, 1) returns 2, then i
        ' = 1 and j = 2, and 2x+3y=8 with x−y=−1 gives "-)" and 5y=10.
        If a * d > 0 Then
            bi = "-)"
            Select Case i * b - j * c
                Case Is < -1
                    br = (i * b - j * c).ToString & ax
                Case -1
                    br = "-" & ax
                Case 1
                    br = ax
                Case Is > 1
                    br = (i * b - j * c).ToString & ax
            End Select
            bc = (e * i - f * j).ToString
        Else
            bi = "+)"
            Select Case i * b + j * c
                Case Is < -1
                    br = (i * b + j * c).ToString & ax
                Case -1
                    br = "-" & ax
                Case 1
                    br = ax
                Case Is > 1
                    br = (i * b + j * c).ToString & ax
            End Select
            bc = (e * i + f * j).ToString
        End If
        ' Padding each term to five characters lines the scaled rows up in columns; br gets five
        ' spaces in front so its y term sits under the y column.
        at = at.PadLeft(5)
        au = au.PadLeft(5)
        av = av.PadLeft(5)
        ay = ay.PadLeft(5)
        br = "     " & br.PadLeft(5)

        ' The lines are the two scaled equations, the operation mark, the reduced equation and
        ' finally the y answer bt.
        stkota0 = at & au & "=" & be & "\" & av & ay & "=" & bf & "\" & bi & "\" & br & "=" & bc & "\" & bt
        '2
        k = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        ' The second route cancels y: k and l come from Smallbai of |b| and |c|, and the sign of
        ' b·c picks subtraction or addition as before. In the same example, if Smallbai(3, 1)
        ' returns 3, then k = 1 and l = 3, giving "+)" and 5x=5.
        Select Case a * k
            Case Is < -1
                at = (a * k).ToString & aw
            Case -1
                at = "-" & aw
            Case 1
                at = aw
            Case Is > 1
                at = (a * k).ToString & aw
        End Select
        Select Case b * k
            Case Is < -1
                au = (b * k).ToString & ax
            Case -1
                au = "-" & ax
            Case 1
                au = "+" & ax
            Case Is > 1
                au = "+" & (b * k).ToString & ax
        End Select
        be = (e * k).ToString
        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case Is < -1
                av = (d * l).ToString & aw
            Case -1
                av = "-" & aw
            Case 1
                av = aw
            Case Is > 1
                av = (d * l).ToString & aw
        End Select
        Select Case c * l
            Case Is < -1
                ay = (c * l).ToString & ax
            Case -1
                ay = "-" & ax
            Case 1
                ay = "+" & ax
            Case Is > 1
                ay = "+" & (c * l).ToString & ax
        End Select
        bf = (f * l).ToString
        If b * c > 0 Then
            bi = "-)"
            Select Case k * a - l * d
                Case Is < -1
                    br = (k * a - l * d).ToString & aw
                Case -1
                    br = "-" & aw
                Case 1
                    br = aw
                Case Is > 1
                    br = (k * a - l * d).ToString & aw
            End Select
            bc = (e * k - f * l).ToString
        Else
            bi = "+)"
            Select Case k * a + l * d
                Case Is < -1
                    br = (k * a + l * d).ToString & aw
                Case -1
                    br = "-" & aw
                Case 1
                    br = aw
                Case Is > 1
                    br = (k * a + l * d).ToString & aw
            End Select
            bc = (e * k + f * l).ToString
        End If

        at = at.PadLeft(5)
        au = au.PadLeft(5)
        av = av.PadLeft(5)
        ay = ay.PadLeft(5)
        ' Here the five spaces follow the x term so it lines up under the x column.
        br = br.PadLeft(5) & "     "


        ' Same layout as stkota0, ending with the x answer bs.
        stkota1 = at & au & "=" & be & "\" & av & ay & "=" & bf & "\" & bi & "\" & br & "=" & bc & "\" & bs


        ' stkota2 holds both equations in reduced integer form, e.g. "2x+3y=8\x-y=-1".
        Select Case a
            Case Is < -1
                ba = a.ToString & aw
            Case -1
                ba = "-" & aw
            Case 1
                ba = aw
            Case Is > 1
                ba = a.ToString & aw
        End Select
        Select Case b
            Case Is < -1
                bb = b.ToString & ax
            Case -1
                bb = "-" & ax
            Case 1
                bb = "+" & ax
            Case Is > 1
                bb = "+" & b.ToString & ax

        End Select

        bc = e.ToString

        Select Case d
            Case Is < -1
                bo = d.ToString & aw
            Case -1
                bo = "-" & aw
            Case 1
                bo = aw
            Case Is > 1
                bo = d.ToString & aw
        End Select
        Select Case c
            Case Is < -1
                bp = c.ToString & ax
            Case -1
                bp = "-" & ax
            Case 1
                bp = "+" & ax
            Case Is > 1
                bp = "+" & c.ToString & ax

        End Select
        bd = f.ToString


        stkota2 = ba & bb & "=" & bc & "\" & bo & bp & "=" & bd


    End Sub

End Class
