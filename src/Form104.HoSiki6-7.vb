' Generates two kinds of random exercises on two linear equations in x and y, each with question
' text, answers and worked steps. HoSiki6 builds a substitution problem: it fixes an integer
' solution first and derives the equations from it. HoSiki7 builds a general pair whose solutions
' are non-integer fractions, then shows elimination of each variable in turn. Both call syoki()
' first, store their number in miti(1), and leave results in the shared fields monst0 (equations),
' mkota0 (answers) and stkota0, stkota1, stkota2 (steps), with backslashes between displayed
' lines. Coefficients of 1 or -1 drop the digit, and terms after the first on a side carry an
' explicit sign.
Partial Public Class Form104
    Inherits Form

    ''' <summary>
    ''' Picks the solution (x, y) first and builds the equations around it, so the answer is always
    ''' an integer pair in -9..9.
    ''' </summary>
    Sub HoSiki6()
        'Rem 連立方程式
        syoki()
        ' Stores 6 in miti(1); HoSiki7 stores 7 in the same slot.
        miti(1) = 6
        ' Fills a 600 by 610 white rectangle through g before the new problem is set.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f, h, i, j As Integer, a1 As String, b1 As String
        Dim c1 As String, d1 As String, e1 As String, p1 As String
        Dim f1 As String, g1 As String, h1 As String, p2 As String
        Dim i1 As String, j1 As String, k1 As String, l1 As String
        Dim m1 As String, n1 As String, o1 As String, q1 As String
        Dim r1 As String, s1 As String, t1 As String, u1 As String
        Dim v1 As String, w1 As String, x1 As String

        j = j + 0
        a1 = ""
        b1 = ""
        c1 = ""
        d1 = ""
        e1 = ""
        p1 = ""
        p2 = ""
        f1 = ""
        g1 = ""
        h1 = ""
        i1 = ""
        j1 = ""
        k1 = ""
        l1 = ""
        m1 = ""
        n1 = ""
        o1 = ""
        q1 = ""
        r1 = ""
        s1 = ""
        t1 = ""
        u1 = ""
        v1 = ""
        w1 = ""
        x1 = ""
        ' d1 and e1 hold the variable letters that every term below is built from.
        d1 = "x"
        e1 = "y"
        ' Each pass keeps a at 1, so the first equation reads x = (-b)y + e. b, c and d are
        ' nonzero in -9..9, and h and i, the answers for x and y, span -9..9 because rnd.Next(1,
        ' 20) - 10 does.
        Do
            a = 1
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            h = rnd.Next(1, 20) - 10
            i = rnd.Next(1, 20) - 10
            ' The answers are also kept as text, with negatives in parentheses, so that i can be
            ' substituted into a product such as -4×(-3).
            Select Case h
                Case Is < 0
                    l1 = "(" & h.ToString & ")"
                Case 0
                    l1 = "0"
                Case Is > 0
                    l1 = h.ToString
            End Select
            Select Case i
                Case Is < 0
                    m1 = "(" & i.ToString & ")"
                Case 0
                    m1 = "0"
                Case Is > 0
                    m1 = i.ToString
            End Select
            ' e and f are the right-hand sides that make (h, i) satisfy x + by = e and dx + cy =
            ' f; h=2, i=-3, b=4, d=1, c=5 gives e=-10 and f=-13.
            e = a * h + b * i
            f = d * h + c * i
        Loop Until a * c <> b * d And Math.Abs(e) < 30 And Math.Abs(f) < 30
        Select Case a
            Case Is < -1
                a1 = a.ToString & d1
            Case -1
                a1 = "-" & d1
            Case 1
                a1 = d1
            Case Is > 1
                a1 = a.ToString & d1
        End Select
        ' b1 is the y coefficient after it moves to the right of x =, so it shows -b: b = 4 gives
        ' "-4y" and b = -1 gives "y".
        Select Case b
            Case Is < -1
                b1 = (-1 * b).ToString & e1
            Case -1
                b1 = e1
            Case 1
                b1 = "-" & e1
            Case Is > 1
                b1 = (-1 * b).ToString & e1
        End Select
        ' x1 is the opening of d(...), used when the first equation is substituted into the
        ' second.
        Select Case d
            Case Is < -1
                o1 = d.ToString & d1
                x1 = d.ToString & "("
            Case -1
                o1 = "-" & d1
                x1 = "-("
            Case 1
                o1 = d1
                x1 = "("
            Case Is > 1
                o1 = d.ToString & d1
                x1 = d.ToString & "("
        End Select
        Select Case c
            Case Is < -1
                n1 = c.ToString & e1
            Case -1
                n1 = "-" & e1
            Case 1
                n1 = "+" & e1
            Case Is > 1
                n1 = "+" & c.ToString & e1
        End Select
        ' p1 is the first equation's constant with its sign written; a zero constant is left out.
        Select Case e
            Case Is < 0
                p1 = e.ToString
            Case 0
                p1 = ""
            Case Is > 0
                p1 = "+" & e.ToString
        End Select

        p2 = f.ToString
        v1 = a1 & "=" & b1 & p1
        w1 = o1 & n1 & "=" & p2
        ' With the example above, the equations read x=-4y-10\x+5y=-13 and the answers x=2\y=-3.
        monst0 = v1 & "\" & w1
        t1 = "x=" & h.ToString
        u1 = "y=" & i.ToString
        mkota0 = t1 & "\" & u1
        ' q1 is the y coefficient -bd from expanding d(-by + e); it is never zero because b and d
        ' are nonzero.
        Select Case -1 * b * d
            Case Is < -1
                q1 = (-1 * b * d).ToString & e1
            Case -1
                q1 = "-" & e1
            Case 1
                q1 = e1
            Case Is > 1
                q1 = (-1 * b * d).ToString & e1
        End Select
        ' h1 is the expanded constant d*e, always signed so that it can follow q1.
        If d * e < 0 Then
            h1 = (d * e).ToString
        Else
            h1 = "+" & (d * e).ToString
        End If
        ' r1 is the collected y coefficient c - bd, nonzero by the loop condition.
        Select Case -1 * d * b + c
            Case Is < -1
                r1 = (-1 * d * b + c) & e1
            Case -1
                r1 = "-" & e1
            Case 1
                r1 = e1
            Case Is > 1
                r1 = (-1 * d * b + c).ToString & e1
        End Select
        ' The steps substitute, expand and collect; the example gives
        ' (-4y-10)+5y=-13\-4y-10+5y=-13\y=-3.
        stkota0 = x1 & b1 & p1 & ")" & n1 & "=" & p2 & "\" & q1 & h1 & n1 & "=" & p2 & "\" & r1 & "=" & (f - e * d).ToString
        ' With e = 0 there is no constant to expand, so the parenthesised line is dropped. The
        ' steps become -bd y + cy = f, the collected equation and y's value. Here f equals (c -
        ' bd)*i because h = -b*i.
        If e = 0 Then
            Select Case -1 * d * b
                Case Is < -1
                    x1 = (-1 * b * d).ToString & e1
                Case -1
                    x1 = "-" & e1
                Case 1
                    x1 = e1
                Case Is > 1
                    x1 = (-1 * b * d).ToString & e1
            End Select
            Select Case -1 * d * b + c
                Case Is < -1
                    v1 = (-1 * d * b + c).ToString & e1
                Case -1
                    v1 = "-" & e1
                Case 1
                    v1 = e1
                Case Is > 1
                    v1 = (-1 * b * d + c).ToString & e1
            End Select
            stkota0 = x1 & n1 & "=" & p2 & "\" & v1 & "=" & ((-1 * b * d + c) * i).ToString & "\" & u1
        End If
        ' stkota1 substitutes y back into the first equation, e.g. x=-4×(-3)-10, and stkota2
        ' states the resulting x.
        stkota1 = d1 & "=" & (-1 * b).ToString & "×" & m1 & p1
        stkota2 = t1
    End Sub

    ''' <summary>
    ''' Picks coefficients and constants at random and derives the solution by Cramer's rule, then
    ''' writes elimination steps for each variable.
    ''' </summary>
    Sub HoSiki7()
        'Rem 連立方程式
        syoki()
        miti(1) = 7
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f As Integer, h1 As String, i1 As String
        Dim j1 As String, k1 As String, l1 As String, m1 As String
        Dim n1 As String, o1 As String, p1 As String, q1 As String
        Dim r1 As String, s1 As String, t1 As String, u1 As String
        Dim v1 As String, w1 As String, x1 As String, y1 As String
        Dim x2 As String, y2 As String, z1 As String, a2 As String
        Dim g1 As Integer, h2 As Integer, i2 As Integer, j2 As Integer
        Dim k2 As Integer, l2 As Integer, m2 As Integer, n2 As Integer
        Dim o2 As Integer
        h1 = ""
        i1 = ""
        j1 = ""
        k1 = ""
        l1 = ""
        m1 = ""
        n1 = ""
        o1 = ""
        p1 = ""
        q1 = ""
        r1 = ""
        s1 = ""
        t1 = ""
        u1 = ""
        v1 = ""
        w1 = ""
        x1 = ""
        y1 = ""
        x2 = ""
        y2 = ""
        z1 = ""
        a2 = ""
        i1 = "x"
        j1 = "y"
        ' Each pass draws a, b, c and d nonzero in -9..9 and e and f in -29..29 for ax + by = e,
        ' dx + cy = f. Passes repeat until the determinant is nonzero, the reduced denominators
        ' lie in 2..20 and the numerators are below 20 in size.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            e = rnd.Next(1, 60) - 30
            f = rnd.Next(1, 60) - 30
            ' Divides the first equation by the largest g1 up to 10 that divides a, b and e.
            ' Because |a| and |b| are at most 9, this is their greatest common divisor, so the
            ' equation shown is in lowest terms. The division is exact.
            k2 = 1
            For g1 = 1 To 10
                If a Mod g1 = 0 And b Mod g1 = 0 And e Mod g1 = 0 Then k2 = g1
            Next
            a = a / k2
            b = b / k2
            e = e / k2
            k2 = 1
            For g1 = 1 To 10
                If d Mod g1 = 0 And c Mod g1 = 0 And f Mod g1 = 0 Then k2 = g1
            Next
            d = d / k2
            c = c / k2
            f = f / k2
            ' By Cramer's rule, x = (ec - bf)/(ac - bd). Take 2x+y=3 and x-y=1: the raw fraction
            ' is -4/-3. The denominator is made positive and both parts are reduced by their
            ' largest common divisor up to 200, giving x=#4/3#.
            m2 = e * c - b * f
            l2 = a * c - b * d
            ' Both statements after Then belong to the single-line If, so the numerator and
            ' denominator flip sign together.
            If l2 < 0 Then l2 = -1 * l2 : m2 = -1 * m2
            k2 = 1
            For g1 = 1 To 200
                If m2 Mod g1 = 0 And l2 Mod g1 = 0 Then k2 = g1
            Next
            m2 = m2 / k2
            l2 = l2 / k2
            ' A denominator of 1 gives a plain integer. Otherwise the fraction sits between #
            ' markers, with any minus sign placed before the first #.
            If l2 = 1 Then
                x1 = "x=" & m2.ToString
                w1 = m2.ToString
            Else
                If m2 < 0 Then
                    x1 = "x=-#" & (Math.Abs(m2)).ToString & "/" & l2.ToString & "#"
                    w1 = "-#" & (Math.Abs(m2)).ToString & "/" & l2.ToString & "#"
                Else
                    x1 = "x=#" & (Math.Abs(m2)).ToString & "/" & l2.ToString & "#"
                    w1 = "#" & (Math.Abs(m2)).ToString & "/" & l2.ToString & "#"
                End If
            End If
            ' y = (ed - af)/(bd - ac), which has the same denominator with its sign reversed; it
            ' is normalised and reduced the same way, and the example gives 1/3.
            n2 = e * d - a * f
            o2 = b * d - a * c
            If o2 < 0 Then o2 = -1 * o2 : n2 = -1 * n2
            k2 = 1
            For g1 = 1 To 200
                If n2 Mod g1 = 0 And o2 Mod g1 = 0 Then k2 = g1
            Next
            n2 = n2 / k2
            o2 = o2 / k2
            If o2 = 1 Then
                y1 = "y=" & n2.ToString
                x2 = n2.ToString
            Else
                If n2 < 0 Then
                    y1 = "y=-#" & (Math.Abs(n2)).ToString & "/" & o2.ToString & "#"
                    x2 = "-#" & (Math.Abs(n2)).ToString & "/" & o2.ToString & "#"
                Else
                    y1 = "y=#" & (Math.Abs(n2)).ToString & "/" & o2.ToString & "#"
                    x2 = "#" & (Math.Abs(n2)).ToString & "/" & o2.ToString & "#"
                End If
            End If
        Loop Until a * c <> b * d And l2 < 21 And o2 < 21 And Math.Abs(m2) < 20 And Math.Abs(n2) < 20 And l2 <> 1 And o2 <> 1
        ' In the question text, first terms carry only their own sign, positive y terms get an
        ' explicit +, and e and f are printed as they are.
        Select Case a
            Case Is < -1
                h1 = a.ToString & i1
            Case -1
                h1 = "-" & i1
            Case 1
                h1 = i1
            Case Is > 1
                h1 = a.ToString & i1
        End Select
        Select Case b
            Case Is < -1
                r1 = b.ToString & j1
            Case -1
                r1 = "-" & j1
            Case 1
                r1 = "+" & j1
            Case Is > 1
                r1 = "+" & b.ToString & j1
        End Select
        Select Case d
            Case Is < -1
                k1 = d.ToString & i1
            Case -1
                k1 = "-" & i1
            Case 1
                k1 = i1
            Case Is > 1
                k1 = d.ToString & i1
        End Select
        Select Case c
            Case Is < -1
                s1 = c.ToString & j1
            Case -1
                s1 = "-" & j1
            Case 1
                s1 = "+" & j1
            Case Is > 1
                s1 = "+" & c.ToString & j1
        End Select
        p1 = e.ToString
        q1 = f.ToString
        y2 = h1 & r1 & "=" & p1
        z1 = k1 & s1 & "=" & q1
        ' For the example, monst0 becomes 2x+y=3\x-y=1 and mkota0 becomes x=#4/3#\y=#1/3#.
        monst0 = y2 & "\" & z1
        mkota0 = x1 & "\" & y1
        ' To eliminate x, the first equation is multiplied by g1 and the second by i2. Each is
        ' Smallbai(|a|,|d|) divided by that equation's own x coefficient, so a*g1 and d*i2 share
        ' one magnitude when that result is a multiple of both.
        g1 = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        Select Case a * g1
            Case Is < -1
                l1 = (a * g1).ToString & i1
            Case -1
                l1 = "-" & i1
            Case 1
                l1 = i1
            Case Is > 1
                l1 = (a * g1).ToString & i1
        End Select
        Select Case b * g1
            Case Is < -1
                m1 = (b * g1).ToString & j1
            Case -1
                m1 = "-" & j1
            Case 1
                m1 = "+" & j1
            Case Is > 1
                m1 = "+" & (b * g1).ToString & j1
        End Select
        n1 = (e * g1).ToString
        i2 = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * i2
            Case Is < -1
                o1 = (d * i2).ToString & i1
            Case -1
                o1 = "-" & i1
            Case 1
                o1 = i1
            Case Is > 1
                o1 = (d * i2).ToString & i1
        End Select
        Select Case c * i2
            Case Is < -1
                v1 = (c * i2).ToString & j1
            Case -1
                v1 = "-" & j1
            Case 1
                v1 = "+" & j1
            Case Is > 1
                v1 = "+" & (c * i2).ToString & j1
        End Select
        q1 = (f * i2).ToString
        ' If the x coefficients share a sign, the scaled equations are subtracted, shown as "-)";
        ' otherwise they are added, shown as "+)". Either way x cancels, and t1 and p1 hold the
        ' remaining y coefficient and constant. t1 is never zero because the determinant is
        ' nonzero.
        If (a * d) > 0 Then
            h1 = "-)"
            Select Case g1 * b - i2 * c
                Case Is < -1
                    t1 = (g1 * b - i2 * c).ToString & j1
                Case -1
                    t1 = "-" & j1
                Case 1
                    t1 = j1
                Case Is > 1
                    t1 = (g1 * b - i2 * c).ToString & j1
            End Select
            p1 = (e * g1 - f * i2).ToString

        Else
            h1 = "+)"
            Select Case g1 * b + i2 * c
                Case Is < -1
                    t1 = (g1 * b + i2 * c).ToString & j1
                Case -1
                    t1 = "-" & j1
                Case 1
                    t1 = j1
                Case Is > 1
                    t1 = (g1 * b + i2 * c).ToString & j1
            End Select
            p1 = (e * g1 + f * i2).ToString
        End If


        ' PadLeft(5) right-aligns each term in a five-character column so the two scaled equations
        ' line up. The result line gets five leading spaces so it sits under the y column, since
        ' its x term has cancelled.
        l1 = l1.PadLeft(5)
        m1 = m1.PadLeft(5)
        o1 = o1.PadLeft(5)
        v1 = v1.PadLeft(5)

        t1 = ("     ") & t1.PadLeft(5)
        ' stkota0 lists the two scaled equations, the operator, the single-variable result and y's
        ' answer, in that order.
        stkota0 = l1 & m1 & "=" & n1 & "\" & o1 & v1 & "=" & q1 & "\" & h1 & "\" & t1 & "=" & p1 & "\" & y1
        ' y is eliminated the same way: h2 and j2 come from Smallbai(|b|,|c|), and the sign of b*c
        ' chooses subtraction or addition.
        h2 = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        Select Case a * h2
            Case Is < -1
                l1 = (a * h2).ToString & i1
            Case -1
                l1 = "-" & i1
            Case 1
                l1 = i1
            Case Is > 1
                l1 = (a * h2).ToString & i1
        End Select
        Select Case b * h2
            Case Is < -1
                m1 = (b * h2).ToString & j1
            Case -1
                m1 = "-" & j1
            Case 1
                m1 = "+" & j1
            Case Is > 1
                m1 = "+" & (b * h2).ToString & j1
        End Select
        n1 = (e * h2).ToString
        j2 = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * j2
            Case Is < -1
                o1 = (d * j2).ToString & i1
            Case -1
                o1 = "-" & i1
            Case 1
                o1 = i1
            Case Is > 1
                o1 = (d * j2).ToString & i1
        End Select
        Select Case c * j2
            Case Is < -1
                v1 = (c * j2).ToString & j1
            Case -1
                v1 = "-" & j1
            Case 1
                v1 = "+" & j1
            Case Is > 1
                v1 = "+" & (c * j2).ToString & j1
        End Select
        q1 = (f * j2).ToString
        If (b * c) > 0 Then
            h1 = "-)"
            Select Case h2 * a - j2 * d
                Case Is < -1
                    t1 = (h2 * a - j2 * d).ToString & i1
                Case -1
                    t1 = "-" & i1
                Case 1
                    t1 = i1
                Case Is > 1
                    t1 = (h2 * a - j2 * d).ToString & i1
            End Select
            p1 = (e * h2 - f * j2).ToString
        Else
            h1 = "+)"
            Select Case h2 * a + j2 * d
                Case Is < -1
                    t1 = (h2 * a + j2 * d).ToString & i1
                Case -1
                    t1 = "-" & i1
                Case 1
                    t1 = i1
                Case Is > 1
                    t1 = (h2 * a + j2 * d).ToString & i1
            End Select
            p1 = (e * h2 + f * j2).ToString
        End If
        l1 = l1.PadLeft(5)
        m1 = m1.PadLeft(5)
        o1 = o1.PadLeft(5)
        v1 = v1.PadLeft(5)

        ' Here the remaining term is x, so the padding goes after it to leave the y column blank.
        ' These steps end with x's answer, and stkota2 stays empty.
        t1 = t1.PadLeft(5) & ("     ")
        stkota1 = l1 & m1 & "=" & n1 & "\" & o1 & v1 & "=" & q1 & "\" & h1 & "\" & t1 & "=" & p1 & "\" & x1
        stkota2 = ""


    End Sub


End Class
