' Builds ten random pairs of linear equations in x and y, each with nonzero integer answers of
' size below 10, and draws the first three onto an image shown in PictureBox1. Each pair is picked
' in expanded form ax+by=e, dx+cy=f and solved by determinants; a pair is redrawn until both
' answers reduce to integers. It is then rewritten with a bracket and decimal or fractional
' multipliers for display. Per problem, monst receives the question, mkota the answers, and stkota
' three texts: a row combination leaving only y, one leaving only x, and the plain expanded
' system. Pieces inside one entry are joined by backslashes and split again for drawing.
Option Strict Off

Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    Public Sub Mon10()
        Dim i, j, k, l, m, n, o, p, q, r, s, t, u, v As Integer
        Dim a, b, c, d, e, f, h As Integer
        Dim a1, b1, ra, rb, c1, d1, rc, rd As Integer
        Dim idx, tok, pi As Integer
        Dim qa, qb, qc, qd, qe, qf, qg, qh, qj, qb2 As String
        Dim kb, fb, kotax, kotay, za, ga, st As String
        Dim gb, fa, tb, ya, yb, ta, oa, ob As String
        Dim sa, sb, sc, sd As String
        Dim gaku As Integer
        syoki()
        miti(1) = 8

        ' Paints a 600 by 610 white rectangle through g so the new problems are drawn over a blank
        ' area.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の連立方程式を解きなさい。"
        For gaku = 1 To 10
            ' Every piece is reset per problem because several Select Case blocks below have no
            ' branch for 0 and would otherwise keep a string from the previous problem.
            sa = "" : sb = "" : sc = "" : qa = "" : sd = "" : qb2 = ""
            ob = "" : gb = "" : fa = "" : ya = "" : yb = "" : ta = "" : tb = "" : oa = ""
            kotax = "" : za = "" : kotay = "" : ga = ""
            qb = "" : qh = "" : qe = "" : qj = "" : qc = "" : qg = "" : qd = "" : qf = ""
            ' kb and fb are the variable letters appended to the x and y terms.
            kb = "x" : fb = "y"
            ' Outer retry loop: a fresh system is drawn until its determinant a*c - b*d is
            ' nonzero, both reduced denominators are 1, and x and y are nonzero integers with
            ' magnitude below 10.
            Do
                Do
                    ' Each parameter is a magnitude from rnd.Next(1, 10), negated when rnd.Next(0,
                    ' 2) returns 0. The first equation is a1(b1x + ra y) + rb y = e, so it expands
                    ' to a = a1*b1 and b = a1*ra + rb.
                    a1 = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a1 = -1 * a1
                    b1 = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b1 = -1 * b1
                    ra = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then ra = -1 * ra
                    rb = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then rb = -1 * rb
                    ' a1 and b1 are nonzero, so a can never be zero and only b = 0 forces a
                    ' redraw, e.g. a1=2, ra=3, rb=-6.
                    a = a1 * b1 : b = a1 * ra + rb
                Loop While Not (a <> 0 And b <> 0)
                Do
                    ' The second equation is c1x + d1(rc x + rd y) = f, expanding to d = c1 +
                    ' d1*rc for x and c = d1*rd for y, so c is the y coefficient here.
                    c1 = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c1 = -1 * c1
                    d1 = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then d1 = -1 * d1
                    rc = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then rc = -1 * rc
                    rd = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then rd = -1 * rd
                    d = c1 + d1 * rc : c = d1 * rd
                Loop While Not (d <> 0 And c <> 0)
                e = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then e = -1 * e
                f = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then f = -1 * f

                ' Cramer's rule: x = (e*c - b*f)/(a*c - b*d). For example a=6, b=1, d=3, c=2, e=8,
                ' f=7 gives r=9, q=9.
                r = e * c - b * f : q = a * c - b * d
                ' In a single-line If both statements after Then are conditional, so the sign
                ' moves to the numerator and q stays positive.
                If q < 0 Then q = -1 * q : r = -1 * r
                ' m ends as the largest h up to 2000 dividing both; in the example m=9, leaving
                ' x=1.
                m = 1 : For h = 1 To 2000
                    If r Mod h = 0 And q Mod h = 0 Then
                        m = h
                    End If
                Next
                ' With Option Strict Off, / yields a Double that is converted back to Integer; the
                ' value is exact because m divides both.
                r = r / m : q = q / m
                ' Only a denominator of 1 passes the retry test, so the fraction branches shape
                ' only candidates that get rejected.
                If q = 1 Then
                    kotax = "x=" & r.ToString
                Else
                    If r < 0 Then
                        kotax = "x=-#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                    Else
                        kotax = "x=#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                    End If
                End If
                ' y = (e*d - a*f)/(b*d - a*c) with the same sign and reduction steps; the example
                ' gives t=-18, s=-9, flipped to 18/9 and reduced to y=2.
                t = e * d - a * f : s = b * d - a * c
                If s < 0 Then s = -1 * s : t = -1 * t
                m = 1 : For h = 1 To 2000
                    If t Mod h = 0 And s Mod h = 0 Then
                        m = h
                    End If
                Next
                t = t / m : s = s / m

                If s = 1 Then
                    kotay = "y=" & t.ToString
                Else
                    If t < 0 Then
                        kotay = "y=-#" & Math.Abs(t).ToString & "/" & s.ToString & "#"
                    Else
                        kotay = "y=#" & Math.Abs(t).ToString & "/" & s.ToString & "#"
                    End If
                End If

            Loop While Not (a * c <> b * d And q = 1 And s = 1 And Math.Abs(r) < 10 And Math.Abs(t) < 10 And kotax <> "x=0" And kotay <> "y=0")

            ' These four blocks divide out common factors up to 10 while keeping each equation
            ' equivalent: a1, rb, e and then b1, ra, rb, e each scale every term of the first
            ' equation, and c1, d1, f and c1, rc, rd, f do the same for the second. The solution
            ' found above is unchanged.
            r = a1 : t = rb : q = e
            m = 1 : For h = 1 To 10
                If r Mod h = 0 And t Mod h = 0 And q Mod h = 0 Then
                    m = h
                End If
            Next
            a1 = r / m : rb = t / m : e = q / m

            r = b1 : t = ra : q = rb : s = e
            m = 1 : For h = 1 To 10
                If r Mod h = 0 And t Mod h = 0 And q Mod h = 0 And s Mod h = 0 Then
                    m = h
                End If
            Next
            b1 = r / m : ra = t / m : rb = q / m : e = s / m

            r = c1 : t = d1 : q = f
            m = 1 : For h = 1 To 10
                If r Mod h = 0 And t Mod h = 0 And q Mod h = 0 Then
                    m = h
                End If
            Next
            c1 = r / m : d1 = t / m : f = q / m

            r = c1 : t = rc : q = rd : s = f
            m = 1 : For h = 1 To 10
                If r Mod h = 0 And t Mod h = 0 And q Mod h = 0 And s Mod h = 0 Then
                    m = h
                End If
            Next
            c1 = r / m : rc = t / m : rd = q / m : f = s / m

            ' Splits a1, rb and e into shared factors: m is common to all three, then n to a1 and
            ' rb, o to rb and e, p to a1 and e, each divided out as found. The example's a1=2,
            ' rb=-1, e=8 gives m=n=o=1, p=2, leaving r=1, u=-1, t=4.
            r = a1 : u = rb : t = e
            m = 1 : For h = 1 To 10
                If r Mod h = 0 And u Mod h = 0 And t Mod h = 0 Then
                    m = h
                End If
            Next
            r = r / m : u = u / m : t = t / m

            n = 1 : For h = 1 To 10
                If r Mod h = 0 And u Mod h = 0 Then
                    n = h
                End If
            Next
            r = r / n : u = u / n

            o = 1 : For h = 1 To 10
                If u Mod h = 0 And t Mod h = 0 Then
                    o = h
                End If
            Next
            u = u / o : t = t / o

            p = 1 : For h = 1 To 10
                If r Mod h = 0 And t Mod h = 0 Then
                    p = h
                End If
            Next
            r = r / p : t = t / p

            ' v is one of seven products of the leftover parts with all the shared factors. a1, rb
            ' and e are each shown divided by v, which scales the first equation by 1/v. Case 5 in
            ' the example gives v=1*4*1*1*1*2=8.
            Select Case rnd.Next(0, 7)
                Case 0
                    v = r * u * t * m * n * o * p
                Case 1
                    v = r * m * n * o * p
                Case 2
                    v = u * m * n * o * p
                Case 3
                    v = t * m * n * o * p
                Case 4
                    v = r * u * m * n * o * p
                Case 5
                    v = r * t * m * n * o * p
                Case 6
                    v = u * t * m * n * o * p
            End Select

            ' v can be negative because r, u and t keep their signs, so the sign moves onto the
            ' numerator before a1/v is reduced.
            r = a1 : q = v
            If q < 0 Then
                r = -1 * r
                q = -1 * q
            End If

            m = 1 : For h = 1 To 1000
                If r Mod h = 0 And q Mod h = 0 Then
                    m = h
                End If
            Next
            r = r / m : q = q / m

            ' A whole multiplier stands before the bracket, so 1 prints as nothing and -1 as a
            ' bare minus; in the example 2/8 reduces to 1/4.
            If q = 1 Then

                Select Case r
                    Case Is < -1
                        qc = r.ToString
                    Case -1
                        qc = "-"
                    Case 1
                        qc = ""
                    Case Is > 1
                        qc = r.ToString
                End Select
            Else

                ' These denominators have no prime factors other than 2 and 5, so the quotient is
                ' a terminating decimal and prints as a Double, e.g. 1/4 as 0.25. Other
                ' denominators use the #numerator/denominator# form.
                If q = 2 Or q = 4 Or q = 5 Or q = 8 Or q = 10 Or q = 20 Or q = 25 Or q = 40 Or q = 50 Then
                    qc = (r / q).ToString
                Else

                    If r < 0 Then
                        qc = "-#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                    Else
                        qc = "#" & Math.Abs(r).ToString & "/" & q.ToString & "#"

                    End If
                End If
            End If

            ' qf and qd are the bracket's x and y terms, taken from b1 and ra without scaling;
            ' only the y term gets an explicit plus sign.
            Select Case b1
                Case Is < -1
                    qf = b1.ToString & kb
                Case -1
                    qf = "-" & kb
                Case 1
                    qf = kb
                Case Is > 1
                    qf = b1.ToString & kb
            End Select

            Select Case ra
                Case Is < -1
                    qd = ra.ToString & fb
                Case -1
                    qd = "-" & fb
                Case 1
                    qd = "+" & fb
                Case Is > 1
                    qd = "+" & ra.ToString & fb
            End Select

            ' rb/v becomes the y term after the bracket and always carries a sign; the example's
            ' -1/8 prints as -0.125y.
            r = rb : q = v
            If q < 0 Then
                r = -1 * r
                q = -1 * q
            End If

            m = 1 : For h = 1 To 1000
                If r Mod h = 0 And q Mod h = 0 Then
                    m = h
                End If
            Next
            r = r / m : q = q / m
            If q = 1 Then

                Select Case r
                    Case Is < -1
                        qg = r.ToString & fb
                    Case -1
                        qg = "-" & fb
                    Case 1
                        qg = "+" & fb
                    Case Is > 1
                        qg = "+" & r.ToString & fb
                End Select

            Else
                If q = 2 Or q = 4 Or q = 5 Or q = 8 Or q = 10 Or q = 20 Or q = 25 Or q = 40 Or q = 50 Then
                    If r < 0 Then
                        qg = (r / q).ToString & fb
                    Else
                        qg = "+" & (r / q).ToString & fb
                    End If
                Else

                    If r < 0 Then
                        qg = "-#" & Math.Abs(r).ToString & "/" & q.ToString & "#" & fb
                    Else
                        qg = "+#" & Math.Abs(r).ToString & "/" & q.ToString & "#" & fb
                    End If
                End If
            End If

            ' e/v is the right side. e is never zero, so the two q=1 branches cover every case,
            ' and the example's 8/8 prints as 1.
            r = e : q = v
            If q < 0 Then
                r = -1 * r
                q = -1 * q
            End If
            m = 1 : For h = 1 To 1000
                If r Mod h = 0 And q Mod h = 0 Then
                    m = h
                End If
            Next
            r = r / m : q = q / m
            If q = 1 Then

                Select Case r
                    Case Is < 0
                        qa = r.ToString
                    Case Is > 0
                        qa = r.ToString
                End Select

            Else

                If q = 2 Or q = 4 Or q = 5 Or q = 8 Or q = 10 Or q = 20 Or q = 25 Or q = 40 Or q = 50 Then
                    qa = (r / q).ToString
                Else

                    If r < 0 Then
                        qa = "-#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                    Else
                        qa = "#" & Math.Abs(r).ToString & "/" & q.ToString & "#"

                    End If
                End If
            End If


            ' The same factor split and random v are repeated for c1, d1 and f, so the second
            ' equation gets its own divisor.
            r = c1 : u = d1 : t = f
            m = 1 : For h = 1 To 10
                If r Mod h = 0 And u Mod h = 0 And t Mod h = 0 Then
                    m = h
                End If
            Next
            r = r / m : u = u / m : t = t / m

            n = 1 : For h = 1 To 10
                If r Mod h = 0 And u Mod h = 0 Then
                    n = h
                End If
            Next
            r = r / n : u = u / n

            o = 1 : For h = 1 To 10
                If u Mod h = 0 And t Mod h = 0 Then
                    o = h
                End If
            Next
            u = u / o : t = t / o

            p = 1 : For h = 1 To 10
                If r Mod h = 0 And t Mod h = 0 Then
                    p = h
                End If
            Next
            r = r / p : t = t / p

            Select Case rnd.Next(0, 7)
                Case 0
                    v = r * u * t * m * n * o * p
                Case 1
                    v = r * m * n * o * p
                Case 2
                    v = u * m * n * o * p
                Case 3
                    v = t * m * n * o * p
                Case 4
                    v = r * u * m * n * o * p
                Case 5
                    v = r * t * m * n * o * p
                Case 6
                    v = u * t * m * n * o * p
            End Select


            ' c1/v becomes the leading x term, with 1 and -1 shown as x and -x.
            r = c1 : q = v
            If q < 0 Then
                r = -1 * r
                q = -1 * q
            End If
            m = 1 : For h = 1 To 1000
                If r Mod h = 0 And q Mod h = 0 Then
                    m = h
                End If
            Next
            r = r / m : q = q / m
            If q = 1 Then

                Select Case r
                    Case Is < -1
                        qb = r.ToString & kb
                    Case -1
                        qb = "-" & kb
                    Case 1
                        qb = kb
                    Case Is > 1
                        qb = r.ToString & kb
                End Select
            Else

                If q = 2 Or q = 4 Or q = 5 Or q = 8 Or q = 10 Or q = 20 Or q = 25 Or q = 40 Or q = 50 Then
                    qb = (r / q).ToString & kb
                Else

                    If r < 0 Then
                        qb = "-#" & Math.Abs(r).ToString & "/" & q.ToString & "#" & kb
                    Else
                        qb = "#" & Math.Abs(r).ToString & "/" & q.ToString & "#" & kb
                    End If
                End If
            End If

            ' d1/v is the signed multiplier before the second bracket, so 1 prints as a bare plus.
            r = d1 : q = v
            If q < 0 Then
                r = -1 * r
                q = -1 * q
            End If
            m = 1 : For h = 1 To 1000
                If r Mod h = 0 And q Mod h = 0 Then
                    m = h
                End If
            Next
            r = r / m : q = q / m
            If q = 1 Then

                Select Case r
                    Case Is < -1
                        qh = r.ToString
                    Case -1
                        qh = "-"
                    Case 1
                        qh = "+"
                    Case Is > 1
                        qh = "+" & r.ToString
                End Select
            Else

                If q = 2 Or q = 4 Or q = 5 Or q = 8 Or q = 10 Or q = 20 Or q = 25 Or q = 40 Or q = 50 Then
                    If r < 0 Then
                        qh = (r / q).ToString
                    Else
                        qh = "+" & (r / q).ToString
                    End If
                Else


                    If r < 0 Then
                        qh = "-#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                    Else
                        qh = "+#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                    End If
                End If
            End If

            ' rc and rd fill the second bracket unscaled.
            Select Case rc
                Case Is < -1
                    qe = rc.ToString & kb
                Case -1
                    qe = "-" & kb
                Case 1
                    qe = kb
                Case Is > 1
                    qe = rc.ToString & kb
            End Select

            Select Case rd
                Case Is < -1
                    qj = rd.ToString & fb
                Case -1
                    qj = "-" & fb
                Case 1
                    qj = "+" & fb
                Case Is > 1
                    qj = "+" & rd.ToString & fb
            End Select

            ' f/v is the right side of the second equation.
            r = f : q = v
            If q < 0 Then
                r = -1 * r
                q = -1 * q
            End If
            m = 1 : For h = 1 To 1000
                If r Mod h = 0 And q Mod h = 0 Then
                    m = h
                End If
            Next
            r = r / m : q = q / m
            If q = 1 Then

                Select Case r
                    Case Is < 0
                        qb2 = r.ToString
                    Case Is > 0
                        qb2 = r.ToString
                End Select
            Else
                If q = 2 Or q = 4 Or q = 5 Or q = 8 Or q = 10 Or q = 20 Or q = 25 Or q = 40 Or q = 50 Then
                    qb2 = (r / q).ToString
                Else
                    If r < 0 Then
                        qb2 = "-#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                    Else
                        qb2 = "#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                    End If
                End If
            End If

            ' With the example's values the first line reads 0.25(3x+y)-0.125y=1, which expands to
            ' 0.75x + 0.125y = 1 and holds at x=1, y=2.
            za = qc & "(" & qf & qd & ")" & qg & "=" & qa
            ga = qb & qh & "(" & qe & qj & ")=" & qb2

            ' Each entry joins its two lines with a backslash, and they are split again when
            ' drawn.
            monst(gaku) = za & "\" & ga
            mkota(gaku) = kotax & "\" & kotay



            ' Expanded coefficients are rebuilt from the reduced parts. They may be a scaled copy
            ' of the system solved above, with the same solution.
            a = a1 * b1 : b = a1 * ra + rb
            d = c1 + d1 * rc : c = d1 * rd
            'ソロバン
            i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
            ' i and k, from Smallbai over |a| and |d|, scale the two rows. The combined row keeps
            ' only a y term, so the x terms are treated as cancelling. A row's first term gets no
            ' plus sign and its second always gets a sign.
            Select Case a * i
                Case Is < -1
                    gb = (a * i).ToString & kb
                Case -1
                    gb = "-" & kb
                Case 1
                    gb = kb
                Case Is > 1
                    gb = (a * i).ToString & kb
            End Select

            Select Case b * i
                Case Is < -1
                    fa = (b * i).ToString & fb
                Case -1
                    fa = "-" & fb
                Case 1
                    fa = "+" & fb
                Case Is > 1
                    fa = "+" & (b * i).ToString & fb
            End Select

            tb = (e * i).ToString

            k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)

            Select Case d * k
                Case Is < -1
                    ya = (d * k).ToString & kb
                Case -1
                    ya = "-" & kb
                Case 1
                    ya = kb
                Case Is > 1
                    ya = (d * k).ToString & kb
            End Select

            Select Case c * k
                Case Is < -1
                    yb = (c * k).ToString & fb
                Case -1
                    yb = "-" & fb
                Case 1
                    yb = "+" & fb
                Case Is > 1
                    yb = "+" & (c * k).ToString & fb
            End Select

            ta = (f * k).ToString
            ' When a and d share a sign the scaled rows are subtracted, otherwise added. ob holds
            ' the operator mark, and oa and qa hold the resulting y coefficient and right side.
            If a * d > 0 Then
                ob = "-)"
                Select Case i * b - k * c
                    Case Is < -1
                        oa = (i * b - k * c).ToString & fb
                    Case -1
                        oa = "-" & fb
                    Case 1
                        oa = fb
                    Case Is > 1
                        oa = (i * b - k * c).ToString & fb
                End Select

                qa = (e * i - f * k).ToString
            Else
                ob = "+)"
                Select Case i * b + k * c
                    Case Is < -1
                        oa = (i * b + k * c).ToString & fb
                    Case -1
                        oa = "-" & fb
                    Case 1
                        oa = fb
                    Case Is > 1
                        oa = (i * b + k * c).ToString & fb
                End Select

                qa = (e * i + f * k).ToString
            End If


            ' Padding each term to five characters lines up the x and y columns, and the five
            ' leading spaces place the result under the y column.
            gb = gb.PadLeft(5) : fa = fa.PadLeft(5) : ya = ya.PadLeft(5) : yb = yb.PadLeft(5)
            oa = "     " & oa.PadLeft(5)


            ' The lines are the two scaled rows, the operator, the result row and then the y
            ' answer, separated by backslashes. This working goes in slots 1 to 10.
            stkota(gaku) = gb & fa & "=" & tb & "\" & ya & yb & "=" & ta & "\" & ob & "\" & oa & "=" & qa & "\" & kotay


            ' j and l use b and c to scale the rows so that y drops instead, and the result row
            ' keeps only x.
            j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
            Select Case a * j
                Case Is < -1
                    gb = (a * j).ToString & kb
                Case -1
                    gb = "-" & kb
                Case 1
                    gb = kb
                Case Is > 1
                    gb = (a * j).ToString & kb
            End Select

            Select Case b * j
                Case Is < -1
                    fa = (b * j).ToString & fb
                Case -1
                    fa = "-" & fb
                Case 1
                    fa = "+" & fb
                Case Is > 1
                    fa = "+" & (b * j).ToString & fb
            End Select

            tb = (e * j).ToString
            l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
            Select Case d * l
                Case Is < -1
                    ya = (d * l).ToString & kb
                Case -1
                    ya = "-" & kb
                Case 1
                    ya = kb
                Case Is > 1
                    ya = (d * l).ToString & kb
            End Select

            Select Case c * l
                Case Is < -1
                    yb = (c * l).ToString & fb
                Case -1
                    yb = "-" & fb
                Case 1
                    yb = "+" & fb
                Case Is > 1
                    yb = "+" & (c * l).ToString & fb
            End Select

            ta = (f * l).ToString
            ' Same-signed b and c mean subtraction, giving the x coefficient and right side of the
            ' result.
            If b * c > 0 Then
                ob = "-)"
                Select Case j * a - l * d
                    Case Is < -1
                        oa = (j * a - l * d).ToString & kb
                    Case -1
                        oa = "-" & kb
                    Case 1
                        oa = kb
                    Case Is > 1
                        oa = (j * a - l * d).ToString & kb
                End Select

                qa = (e * j - f * l).ToString
            Else
                ob = "+)"
                Select Case j * a + l * d
                    Case Is < -1
                        oa = (j * a + l * d).ToString & kb
                    Case -1
                        oa = "-" & kb
                    Case 1
                        oa = kb
                    Case Is > 1
                        oa = (j * a + l * d).ToString & kb
                End Select

                qa = (e * j + f * l).ToString
            End If

            gb = gb.PadLeft(5) : fa = fa.PadLeft(5) : ya = ya.PadLeft(5) : yb = yb.PadLeft(5)
            ' Trailing spaces keep the x result under the x column. This working ends with the x
            ' answer and goes in slots 11 to 20.
            oa = oa.PadLeft(5) & "     "
            stkota(gaku + 10) = gb & fa & "=" & tb & "\" & ya & yb & "=" & ta & "\" & ob & "\" & oa & "=" & qa & "\" & kotax

            ' The unscaled expanded system ax+by=e, dx+cy=f goes in slots 21 to 30 with the same
            ' sign rules.
            Select Case a
                Case Is < -1
                    sa = a.ToString & kb
                Case -1
                    sa = "-" & kb
                Case 1
                    sa = kb
                Case Is > 1
                    sa = a.ToString & kb
            End Select
            Select Case b
                Case Is < -1
                    sb = b.ToString & fb
                Case -1
                    sb = "-" & fb
                Case 1
                    sb = "+" & fb
                Case Is > 1
                    sb = "+" & b.ToString & fb
            End Select
            qa = e.ToString

            Select Case d
                Case Is < -1
                    sc = d.ToString & kb
                Case -1
                    sc = "-" & kb
                Case 1
                    sc = kb
                Case Is > 1
                    sc = d.ToString & kb
            End Select

            Select Case c
                Case Is < -1
                    sd = c.ToString & fb
                Case -1
                    sd = "-" & fb
                Case 1
                    sd = "+" & fb
                Case Is > 1
                    sd = "+" & c.ToString & fb
            End Select

            qb2 = f.ToString

            stkota(gaku + 20) = sa & sb & "=" & qa & "\" & sc & sd & "=" & qb2

        Next
        ' The instruction line from monst(0) is drawn at the top, and then only the first three
        ' problems are drawn.
        Gyou2(0, 0, monst(0), 25)
        For i = 1 To 3
            If i < 4 Then
                ' tok and pi shift every draw position horizontally and vertically; both stay 0,
                ' so the problems stack in one column.
                tok = 0
                pi = 0
            Else
                tok = 300
                pi = -510
            End If
            ' The question and answer strings are split at their backslash into the two equations
            ' and the x and y answers.
            st = monst(i)
            idx = st.IndexOf("\")
            za = st.Substring(0, idx)
            ga = st.Substring(idx + 1)
            st = mkota(i)
            idx = st.IndexOf("\")
            kotax = st.Substring(0, idx)
            kotay = st.Substring(idx + 1)
            ' Each problem takes a band of 170 starting at 170*i - 100, so at 70, 240 and 410. The
            ' label, the Gkakko call and the two equation lines sit inside it, with the equations
            ' 55 apart.
            Gyou2(0 + tok, 170 * i - 100 + pi, "(" & i.ToString & ")", 20)
            Gkakko(70 + tok, 170 * i - 90 + pi, 150)
            Gyou2(100 + tok - 14, 170 * i - 100 + pi, za, 20)
            Gyou2(100 + tok - 14, 170 * i - 100 + 55 + pi, ga, 20)
            ' The answers are drawn 110 below the band's top only while RadioButton5 is checked.
            If RadioButton5.Checked Then Gyou2(100 + tok, 170 * i - 100 + 110 + pi, kotax & "," & kotay, 30)
        Next
        ' img is assigned to PictureBox1 so the drawn page is displayed.
        PictureBox1.Image = img

    End Sub
End Class
