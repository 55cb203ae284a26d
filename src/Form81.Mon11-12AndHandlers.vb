' Generates and draws worksheets of two-variable linear systems, and passes the results to other
' forms or redraws them with answers. Mon11 and Mon12 each build ten random problems. Each writes
' the two equations to monst, the answers to mkota and the worked steps to stkota, and writes a
' type code to miti(1). Multi-line texts are joined with "\" and fractions are written as
' "#num/den#". The first six problems are drawn onto g and shown through img in PictureBox1. The
' copy buttons and Button12_Click only read these shared arrays, so a generator must have filled
' them first.
Partial Public Class Form81
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds substitution problems from a random integer solution (h, i), so the answer is known
    ''' before the equations are written. The first equation is already solved for x and the second
    ''' has the form d*x + c*y = f.
    ''' </summary>
    Sub Mon11()

        Dim a, b, c, d, e, f, h, i, j As Integer
        Dim k, l, m, n, o, p, q, r, s, t, u, v, x, y, z As String
        Dim aa, ab, ac, ad, ae, af, ag As String
        Dim k0 As Integer
        Call syoki()
        ' Button12_Click reads miti(1) as the type code, and 6 selects its Case 5 To 7 layout.
        miti(1) = 6
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の連立方程式を解きなさい。"
        ' Each pass writes monst(x11), mkota(x11), stkota(x11), stkota(x11 + 10) and stkota(x11 +
        ' 20), so problems 1 to 10 fill stkota slots 1 to 30.
        For x11 = 1 To 10
            j = 0
            k = ""
            l = ""
            n = ""
            o = ""
            q = ""
            p = ""
            m = ""
            r = ""
            x = ""
            y = ""
            z = ""
            aa = ""
            ab = ""
            ac = ""
            ad = ""
            ae = ""
            af = ""
            ag = ""
            s = ""
            u = ""
            t = ""
            v = ""

            o = "x"
            p = "y"
            Do
                ' a is fixed at 1, so the first equation has a bare x and the later Select Case a
                ' always takes Case 1.
                a = 1
                ' b, c and d come from 1..9 with a random sign and are never 0, which is why the
                ' Select Case blocks below have no 0 branch.
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If
                d = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    d = -1 * d
                End If
                ' The solution values h and i lie in -9..9 because the upper bound of Next is
                ' exclusive, and 0 is allowed. ae and af hold them in parentheses when negative,
                ' for use inside products.
                h = rnd.Next(1, 20) - 10
                i = rnd.Next(1, 20) - 10
                Select Case h
                    Case Is < 0
                        ae = "(" & h.ToString & ")"
                    Case 0
                        ae = "0"
                    Case Is > 0
                        ae = h.ToString
                End Select
                Select Case i
                    Case Is < 0
                        af = "(" & i.ToString & ")"
                    Case 0
                        af = "0"
                    Case Is > 0
                        af = i.ToString
                End Select
                ' The right-hand sides come from the solution, so the system is x + b*y = e and
                ' d*x + c*y = f. For example, b=2, c=-3, d=4, h=1 and i=-2 give e = 1-4 = -3 and f
                ' = 4+6 = 10.
                e = a * h + b * i
                f = d * h + c * i
            Loop Until a * c <> b * d And Math.Abs(e) < 30 And Math.Abs(f) < 30
            Select Case a
                Case Is < -1
                    k = a.ToString & o
                Case -1
                    k = "-" & o
                Case 1
                    k = o
                Case Is > 1
                    k = a.ToString & o
            End Select
            ' l shows -b*y because the first equation is displayed as x = -b*y + e. b=2 gives
            ' "-2y" and b=-1 gives plain "y".
            Select Case b
                Case Is < -1
                    l = (-1 * b).ToString & p
                Case -1
                    l = p
                Case 1
                    l = "-" & p
                Case Is > 1
                    l = (-1 * b).ToString & p
            End Select
            Select Case d
                Case Is < -1
                    n = d.ToString & o
                    aa = d.ToString & "("
                Case -1
                    n = "-" & o
                    aa = "-("
                Case 1
                    n = o
                    aa = "("
                Case Is > 1
                    n = d.ToString & o
                    aa = d.ToString & "("
            End Select
            ' m always carries an explicit sign because it follows the x term. A coefficient of ±1
            ' is shown as a bare sign with y.
            Select Case c
                Case Is < -1
                    m = c.ToString & p
                Case -1
                    m = "-" & p
                Case 1
                    m = "+" & p
                Case Is > 1
                    m = "+" & c.ToString & p
            End Select
            ' q follows l, so a positive constant gets "+" and a zero constant is left out
            ' entirely.
            Select Case e
                Case Is < 0
                    q = e.ToString
                Case 0
                    q = ""
                Case Is > 0
                    q = "+" & e.ToString
            End Select
            r = f.ToString

            ' In the example, monst becomes "x=-2y-3\4x-3y=10" and mkota becomes "x=1\y=-2".
            u = k & "=" & l & q
            v = n & m & "=" & r
            monst(x11) = u + "\" + v

            s = "x=" & h.ToString
            t = "y=" & i.ToString
            mkota(x11) = s & "\" & t

            ' z is the y coefficient after expanding d*(-b*y), which is -b*d. It can't be 0
            ' because b and d are nonzero.
            Select Case -1 * b * d
                Case Is < -1
                    z = (-1 * b * d).ToString & p
                Case -1
                    z = "-" & p
                Case 1
                    z = p
                Case Is > 1
                    z = (-1 * b * d).ToString & p
            End Select

            ' ad is the expanded constant d*e with its sign. When e is 0 it would read "+0", and
            ' the e = 0 branch below then replaces this working.
            If d * e < 0 Then
                ad = (d * e).ToString
            Else
                ad = "+" & (d * e).ToString
            End If

            ' The collected y coefficient is c - b*d, which the loop guarantees is nonzero. In the
            ' example it is -3 - 8 = -11, giving "-11y".
            Select Case -1 * d * b + c
                Case Is < -1
                    y = (-1 * d * b + c) & p
                Case -1
                    y = "-" & p
                Case 1
                    y = p
                Case Is > 1
                    y = (-1 * d * b + c).ToString & p
            End Select

            ' The three working lines are substituted, expanded and collected. The example gives
            ' "4(-2y-3)-3y=10\-8y-12-3y=10\-11y=22", where 22 = f - e*d = 10 + 12.
            stkota(x11) = aa & l & q & ")" & m & "=" & r & "\" & z & ad & m & "=" & r & "\" & y & "=" & (f - e * d).ToString

            ' With e = 0 the first equation has no constant, so the working skips the
            ' parenthesised line and ends with "y=i". Its middle right side (c - b*d)*i equals f,
            ' because f = d*h + c*i and h = -b*i.
            If e = 0 Then
                Select Case -1 * d * b
                    Case Is < -1
                        aa = (-1 * b * d).ToString & p
                    Case -1
                        aa = "-" & p
                    Case 1
                        aa = p
                    Case Is > 1
                        aa = (-1 * b * d).ToString & p
                End Select

                Select Case -1 * d * b + c
                    Case Is < -1
                        ab = (-1 * d * b + c).ToString & p
                    Case -1
                        ab = "-" & p
                    Case 1
                        ab = p
                    Case Is > 1
                        ab = (-1 * b * d + c).ToString & p
                End Select

                stkota(x11) = aa & m & "=" & r & "\" & ab & "=" & ((-1 * b * d + c) * i).ToString & "\" & t
            End If

            ' The back-substitution line puts i into x = -b*y + e, using af to bracket a negative
            ' i. The example gives "x=-2×(-2)-3", and stkota(x11 + 20) then holds the y answer
            ' line.
            stkota(x11 + 10) = o & "=" & (-1 * b).ToString & "×" & af & q
            stkota(x11 + 20) = t

        Next
        Gyou2(0, 0, monst(0), 25)

        ' Only problems 1 to 6 are drawn. Problems 4 to 6 move right by 300 and up by 510, so
        ' problem 4 starts at y = 170*4-100-510 = 70, the same height as problem 1.
        For i11 = 1 To 6
            Select Case i11
                Case < 4
                    a = 0
                    b = 0
                Case Else
                    a = 300
                    b = -510
            End Select

            aa = monst(i11)
            ' Each monst entry was built with exactly one "\" between the two equations, so both
            ' halves always exist here.
            k0 = aa.IndexOf("\")
            k = aa.Substring(0, k0)
            l = aa.Substring(k0 + 1)
            aa = mkota(i11)
            k0 = aa.IndexOf("\")
            s = aa.Substring(0, k0)
            t = aa.Substring(k0 + 1)
            Gyou2(0 + a, 170 * i11 - 100 + b, "(" & i11.ToString & ")", 20)
            Gkakko(70 + a, 170 * i11 - 90 + b, 150)
            Gyou2(100 + a - 14, 170 * i11 - 100 + b, k, 20)
            Gyou2(100 + a - 14, 170 * i11 - 100 + 55 + b, l, 20)

            ' Answers appear only while RadioButton5 is checked, and Button12_Click sets that
            ' check.
            If RadioButton5.Checked = True Then
                Gyou2(100 + a, 170 * i11 - 100 + 110 + b, s & "," & t, 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds elimination problems with random coefficients and right-hand sides, then solves them
    ''' by determinants. A draw is kept only when both answers are non-integer fractions with small
    ''' parts.
    ''' </summary>
    Sub Mon12()

        Dim a, b, c, d, e, f, h, i, j, k, l, m1, n1, o1, p1, q1 As Integer
        Dim r, s, t, u, v, w, x, y, z, aa, ab, ac, ad, ae, af, ag, ah, ai, aj, ak, al, am, an, ao As String
        Call syoki()
        ' The type code 7 also falls in Button12_Click's Case 5 To 7 layout.
        miti(1) = 7
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の連立方程式を解きなさい。"
        For x11 = 1 To 10
            h = 0
            r = ""
            s = ""
            u = ""
            v = ""
            x = ""
            w = ""
            t = ""
            y = ""
            ae = ""
            af = ""
            ag = ""
            ah = ""
            ai = ""
            aj = ""
            ak = ""
            ao = ""
            al = ""
            am = ""
            an = ""
            z = ""
            ab = ""
            aa = ""
            ac = ""
            v = "x"
            w = "y"
            ' The loop condition requires a nonzero determinant, reduced denominators between 2
            ' and 20, and numerators under 20 in magnitude. This rejects integer answers, 0
            ' included.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If
                d = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    d = -1 * d
                End If
                ' The right-hand sides e and f lie in -29..29, and 0 is possible.
                e = rnd.Next(1, 60) - 30
                f = rnd.Next(1, 60) - 30

                ' The first equation is divided by the largest j up to 10 that divides a, b and e.
                ' Since |a| is at most 9, this is their full common factor, and an e of 0 never
                ' limits it. For example, 4x-6y=10 becomes 2x-3y=5.
                m1 = 1
                For j = 1 To 10
                    If a Mod j = 0 And b Mod j = 0 And e Mod j = 0 Then
                        m1 = j
                    End If
                Next
                a = CInt(a / m1)
                b = CInt(b / m1)
                e = CInt(e / m1)
                m1 = 1
                For j = 1 To 10
                    If d Mod j = 0 And c Mod j = 0 And f Mod j = 0 Then
                        m1 = j
                    End If
                Next
                d = CInt(d / m1)
                c = CInt(c / m1)
                f = CInt(f / m1)

                ' By determinants, x = (e*c - b*f)/(a*c - b*d). A negative denominator has its
                ' sign moved into the numerator so that n1 stays positive.
                o1 = e * c - b * f
                n1 = a * c - b * d
                If n1 < 0 Then
                    n1 = -1 * n1
                    o1 = -1 * o1
                End If
                ' |a*c - b*d| is at most 162, so searching up to 200 finds the full common divisor
                ' whenever n1 is nonzero. If o1 is 0, every j divides it and n1 reduces to 1,
                ' which the loop condition then rejects.
                m1 = 1
                For j = 1 To 200
                    If o1 Mod j = 0 And n1 Mod j = 0 Then
                        m1 = j
                    End If
                Next
                o1 = CInt(o1 / m1)
                n1 = CInt(n1 / m1)
                ' Fractions are encoded as "#num/den#" with any minus sign placed before the first
                ' "#". For example, o1=-7 and n1=3 give "x=-#7/3#".
                If n1 = 1 Then
                    z = "x=" & o1.ToString
                    al = o1.ToString
                Else
                    If o1 < 0 Then
                        z = "x=-#" & (Math.Abs(o1)).ToString & "/" & n1.ToString & "#"
                        al = "-#" & (Math.Abs(o1)).ToString & "/" & n1.ToString & "#"
                    Else
                        z = "x=#" & (Math.Abs(o1)).ToString & "/" & n1.ToString & "#"
                        al = "#" & (Math.Abs(o1)).ToString & "/" & n1.ToString & "#"
                    End If
                End If
                ' y = (e*d - a*f)/(b*d - a*c), which is the same value as (a*f - e*d)/(a*c - b*d).
                ' It is normalised and reduced in the same way as x.
                q1 = e * d - a * f
                p1 = b * d - a * c
                If p1 < 0 Then
                    p1 = -1 * p1
                    q1 = -1 * q1
                End If
                m1 = 1
                For j = 1 To 200
                    If q1 Mod j = 0 And p1 Mod j = 0 Then
                        m1 = j
                    End If
                Next
                q1 = CInt(q1 / m1)
                p1 = CInt(p1 / m1)
                If p1 = 1 Then
                    aa = "y=" & q1.ToString
                    am = q1.ToString
                Else
                    If q1 < 0 Then
                        aa = "y=-#" & (Math.Abs(q1)).ToString & "/" & p1.ToString & "#"
                        am = "-#" & (Math.Abs(q1)).ToString & "/" & p1.ToString & "#"
                    Else
                        aa = "y=#" & (Math.Abs(q1)).ToString & "/" & p1.ToString & "#"
                        am = "#" & (Math.Abs(q1)).ToString & "/" & p1.ToString & "#"
                    End If
                End If

            Loop Until a * c <> b * d And n1 < 21 And p1 < 21 And Math.Abs(o1) < 20 And Math.Abs(q1) < 20 And n1 <> 1 And p1 <> 1
            Select Case a
                Case Is < -1
                    r = a.ToString & v
                Case -1
                    r = "-" & v
                Case 1
                    r = v
                Case Is > 1
                    r = a.ToString & v
            End Select
            ' b and c get an explicit "+" when positive because they follow the x term. a and d
            ' lead their equations, so they get none.
            Select Case b
                Case Is < -1
                    s = b.ToString & w
                Case -1
                    s = "-" & w
                Case 1
                    s = "+" & w
                Case Is > 1
                    s = "+" & b.ToString & w
            End Select
            Select Case d
                Case Is < -1
                    u = d.ToString & v
                Case -1
                    u = "-" & v
                Case 1
                    u = v
                Case Is > 1
                    u = d.ToString & v
            End Select
            Select Case c
                Case Is < -1
                    t = c.ToString & w
                Case -1
                    t = "-" & w
                Case 1
                    t = "+" & w
                Case Is > 1
                    t = "+" & c.ToString & w
            End Select
            x = e.ToString
            y = f.ToString
            ab = r & s & "=" & x
            ac = u & t & "=" & y
            monst(x11) = ab + "\" + ac
            mkota(x11) = z + "\" + aa
            ' i and k scale the two equations by Smallbai(|a|,|d|) divided by |a| and by |d|. For
            ' a=2, d=3 and a result of 6, i=3 and k=2, so both x terms become 6x.
            i = CInt(Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a))
            Select Case a * i
                Case Is < -1
                    af = (a * i).ToString & v
                Case -1
                    af = "-" & v
                Case 1
                    af = v
                Case Is > 1
                    af = (a * i).ToString & v
            End Select
            Select Case b * i
                Case Is < -1
                    ag = (b * i).ToString & w
                Case -1
                    ag = "-" & w
                Case 1
                    ag = "+" & w
                Case Is > 1
                    ag = "+" & (b * i).ToString & w
            End Select
            ao = (e * i).ToString
            k = CInt(Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d))
            Select Case d * k
                Case Is < -1
                    ah = (d * k).ToString & v
                Case -1
                    ah = "-" & v
                Case 1
                    ah = v
                Case Is > 1
                    ah = (d * k).ToString & v
            End Select
            Select Case c * k
                Case Is < -1
                    ai = (c * k).ToString & w
                Case -1
                    ai = "-" & w
                Case 1
                    ai = "+" & w
                Case Is > 1
                    ai = "+" & (c * k).ToString & w
            End Select
            ak = (f * k).ToString
            ' Equal-signed x coefficients are subtracted ("-)") and opposite signs are added
            ' ("+)"), which removes x. The remaining y coefficient is a scaled copy of the
            ' determinant, so it is never 0.
            If a * d > 0 Then
                ae = "-)"
                Select Case i * b - k * c
                    Case Is < -1
                        an = (i * b - k * c).ToString & w
                    Case -1
                        an = "-" & w
                    Case 1
                        an = w
                    Case Is > 1
                        an = (i * b - k * c).ToString & w
                End Select
                x = (e * i - f * k).ToString
            Else
                ae = "+)"
                Select Case i * b + k * c
                    Case Is < -1
                        an = (i * b + k * c).ToString & w
                    Case -1
                        an = "-" & w
                    Case 1
                        an = w
                    Case Is > 1
                        an = (i * b + k * c).ToString & w
                End Select
                x = (e * i + f * k).ToString
            End If
            ' PadLeft(5) right-aligns each term in a 5-character column so that the stacked lines
            ' line up. The five leading spaces on an fill the empty x column of the result line.
            af = af.PadLeft(5)
            ag = ag.PadLeft(5)
            ah = ah.PadLeft(5)
            ai = ai.PadLeft(5)
            an = "     " & an.PadLeft(5)
            ' stkota(x11) holds, in order, the scaled first equation, the scaled second equation,
            ' the operator, the equation left in y, and the y answer aa.
            stkota(x11) = af & ag & "=" & ao & "\" & ah & ai & "=" & ak & "\" & ae & "\" & an & "=" & x & "\" & aa
            ' The same steps then eliminate y, using multipliers j and l taken from
            ' Smallbai(|b|,|c|). Here the result line pads on the right for the empty y column and
            ' ends with the x answer z.
            j = CInt(Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b))
            Select Case a * j
                Case Is < -1
                    af = (a * j).ToString & v
                Case -1
                    af = "-" & v
                Case 1
                    af = v
                Case Is > 1
                    af = (a * j).ToString & v
            End Select
            Select Case b * j
                Case Is < -1
                    ag = (b * j).ToString & w
                Case -1
                    ag = "-" & w
                Case 1
                    ag = "+" & w
                Case Is > 1
                    ag = "+" & (b * j).ToString & w
            End Select
            ao = (e * j).ToString
            l = CInt(Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c))
            Select Case d * l
                Case Is < -1
                    ah = (d * l).ToString & v
                Case -1
                    ah = "-" & v
                Case 1
                    ah = v
                Case Is > 1
                    ah = (d * l).ToString & v
            End Select
            Select Case c * l
                Case Is < -1
                    ai = (c * l).ToString & w
                Case -1
                    ai = "-" & w
                Case 1
                    ai = "+" & w
                Case Is > 1
                    ai = "+" & (c * l).ToString & w
            End Select
            ak = (f * l).ToString
            If b * c > 0 Then
                ae = "-)"
                Select Case j * a - l * d
                    Case Is < -1
                        an = (j * a - l * d).ToString & v
                    Case -1
                        an = "-" & v
                    Case 1
                        an = v
                    Case Is > 1
                        an = (j * a - l * d).ToString & v
                End Select
                x = (e * j - f * l).ToString
            Else
                ae = "+)"
                Select Case j * a + l * d
                    Case Is < -1
                        an = (j * a + l * d).ToString & v
                    Case -1
                        an = "-" & v
                    Case 1
                        an = v
                    Case Is > 1
                        an = (j * a + l * d).ToString & v
                End Select
                x = (e * j + f * l).ToString
            End If
            af = af.PadLeft(5)
            ag = ag.PadLeft(5)
            ah = ah.PadLeft(5)
            ai = ai.PadLeft(5)
            an = an.PadLeft(5) & "     "
            stkota(x11 + 10) = af & ag & "=" & ao & "\" & ah & ai & "=" & ak & "\" & ae & "\" & an & "=" & x & "\" & z
            ' This type has no third working block, so its slot holds an empty string.
            stkota(x11 + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 25)

        ' The same two-column layout as in Mon11 is used, with problems 4 to 6 raised by 510 to
        ' line up with problems 1 to 3.
        For i11 = 1 To 6
            Select Case i11
                Case < 4
                    a = 0
                    b = 0
                Case Else
                    a = 300
                    b = -510
            End Select

            ad = monst(i11)
            h = ad.IndexOf("\")
            ab = ad.Substring(0, h)
            ac = ad.Substring(h + 1)
            ad = mkota(i11)
            h = ad.IndexOf("\")
            z = ad.Substring(0, h)
            aa = ad.Substring(h + 1)
            Gyou2(0 + a, 170 * i11 - 100 + b, "(" & i11.ToString & ")", 20)
            Gkakko(70 + a, 170 * i11 - 90 + b, 150)
            Gyou2(100 + a - 14, 170 * i11 - 100 + b, ab, 20)
            Gyou2(100 + a - 14, 170 * i11 - 100 + 55 + b, ac, 20)
            If RadioButton5.Checked = True Then
                Gyou2(100 + a, 170 * i11 - 100 + 110 + b, z & "," & aa, 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Copies the title, the ten problems, the answers and the type codes (indices 0..10), plus
    ''' stkota slots 0..100, into the arrays Form82 reads. Calling Close before Show makes an
    ''' already open default instance give way to a newly shown one.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form82.Close()
        Form82.Show()
    End Sub
    ''' <summary>
    ''' Same copy as Button10_Click, followed by opening Form83.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form83.Close()
        Form83.Show()
    End Sub
    ''' <summary>
    ''' Same copy as Button10_Click, followed by opening Form84.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form84.Close()
        Form84.Show()
    End Sub
    ''' <summary>
    ''' After confirmation, copies the current drawing to the clipboard. Passing True to
    ''' SetDataObject keeps the image there after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        Dim result As DialogResult =
            MessageBox.Show("クリックボードにコピーしますか？", "",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Information)

        If result = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub
    ''' <summary>
    ''' Each of these handlers only calls one generator, and that generator overwrites the shared
    ''' monst, mkota, stkota and miti arrays.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Mon1()

    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Mon2()

    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Mon3()
    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Mon6()

    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Mon5()

    End Sub
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Mon7()

    End Sub
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Mon8()

    End Sub
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Mon9()

    End Sub
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Mon10()

    End Sub
    ''' <summary>
    ''' Unlike the Form82 to Form84 buttons, this handler copies nothing before opening Form85.
    ''' </summary>
    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        Form85.Close()
        Form85.Show()
    End Sub
    ''' <summary>
    ''' Redraws the current set with answers, in the layout chosen by the type code in miti(1).
    ''' </summary>
    Private Sub Button12_Click(sender As System.Object, e As System.EventArgs) Handles Button12.Click
        Dim ba, bb, bc, bd, bf, bh, bl As String

        Dim i, k, an_ As Integer
        For j1 = 0 To 100
            monstkota(j1) = stkota(j1)
        Next
        ' This handler copies miti slots 1 to 20, while the form-opening buttons copy slots 0 to
        ' 10.
        For j1 = 1 To 20
            moniti(j1) = miti(j1)
        Next

        ' Type 5 skips this clear because the Case 5 To 7 branch clears and draws the title
        ' itself.
        If moniti(1) <> 5 Then
            g.FillRectangle(Brushes.White, 0, 0, 600, 610)
            Gyou2(0, 0, monst(0), 25)

        End If
        ' A type code outside the listed cases draws nothing beyond the title.
        Select Case miti(1)
            Case 0 To 2
                For j1 = 1 To 10
                    ' Rows are 55 px apart from y = 55, so problem 10 sits at y = 550.
                    Gyou2(0, 55 * (j1 - 1) + 55, "(" & j1.ToString & ") " & monst(j1) & "=" & mkota(j1), 25)
                Next
            Case 3
                For j1 = 1 To 10
                    Gyou2(0, 55 * (j1 - 1) + 55, "(" & j1.ToString & ") " & monst(j1), 25)
                    Gyou2(400, 55 * (j1 - 1) + 55, mkota(j1), 25)
                Next
            Case 4
                ' The title is drawn again at size 15, over the size-25 title drawn above.
                Gyou2(0, 0, monst(0), 15)

                For j1 = 1 To 5
                    ba = ""
                    bh = ""
                    bf = ""
                    ' Each entry must contain two "\" separators. Otherwise IndexOf returns -1 and
                    ' Substring throws ArgumentOutOfRangeException.
                    bb = monst(j1)
                    Gyou2(0, 110 * (j1 - 1) + 55, "(" & j1.ToString & ") ", 15)
                    i = bb.IndexOf("\")
                    ba = bb.Substring(0, i)
                    bb = bb.Substring(i + 1)
                    i = bb.IndexOf("\")
                    bh = bb.Substring(0, i)
                    bf = bb.Substring(i + 1)
                    ' The middle part bh is drawn left on the second row, the first part ba top
                    ' right, and the last part bf right on the second row. A rule is drawn 72 px
                    ' below the row start.
                    Gyou2(50, 110 * (j1 - 1) + 55 + 30, bh, 15)
                    Gyou2(90, 110 * (j1 - 1) + 55, ba, 15)
                    Gyou2(90, 110 * (j1 - 1) + 55 + 30, bf, 15)
                    g.DrawLine(pen1b, 50, 110 * (j1 - 1) + 55 + 72, 50 + 180, 110 * (j1 - 1) + 55 + 72)
                    If RadioButton5.Checked = True Then
                        Gyou2(90, 110 * (j1 - 1) + 55 + 60, mkota(j1), 15)
                    End If

                Next
                ' Problems 6 to 10 use a second column shifted 300 px right, and (j1 - 6) restarts
                ' their rows at y = 55.
                k = 300
                For j1 = 6 To 10
                    ba = ""
                    bh = ""
                    bf = ""

                    bb = monst(j1)
                    Gyou2(0 + k, 110 * (j1 - 6) + 55, "(" & j1.ToString & ") ", 15)
                    i = bb.IndexOf("\")
                    ba = bb.Substring(0, i)
                    bb = bb.Substring(i + 1)
                    i = bb.IndexOf("\")
                    bh = bb.Substring(0, i)
                    bf = bb.Substring(i + 1)
                    Gyou2(50 + k, 110 * (j1 - 6) + 55 + 30, bh, 15)
                    Gyou2(50 + k + 40, 110 * (j1 - 6) + 55, ba, 15)
                    Gyou2(50 + k + 40, 110 * (j1 - 6) + 55 + 30, bf, 15)
                    g.DrawLine(pen1b, 50 + k, 110 * (j1 - 6) + 55 + 72, 50 + k + 180, 110 * (j1 - 6) + 55 + 72)
                    If RadioButton5.Checked = True Then
                        Gyou2(50 + k + 40, 110 * (j1 - 6) + 55 + 60, mkota(j1), 15)
                    End If
                Next
            ' Mon11 writes type 6 and Mon12 writes type 7. This branch matches their layout but
            ' always draws the answers, without checking RadioButton5.
            Case 5 To 7
                g.FillRectangle(Brushes.White, 0, 0, 600, 610)
                Gyou2(0, 0, monst(0), 25)

                For j1 = 1 To 6
                    Select Case j1
                        Case < 4
                            k = 0
                            an_ = 0
                        Case Else
                            k = 300
                            an_ = -510
                    End Select

                    bb = monst(j1)
                    i = bb.IndexOf("\")
                    ba = bb.Substring(0, i)
                    bc = bb.Substring(i + 1)
                    bb = mkota(j1)
                    i = bb.IndexOf("\")
                    bd = bb.Substring(0, i)
                    bl = bb.Substring(i + 1)
                    Gyou2(0 + k, 170 * j1 - 100 + an_, "(" & j1.ToString & ")", 20)
                    Gkakko(70 + k, 170 * j1 - 90 + an_, 150)
                    Gyou2(86 + k, 170 * j1 - 100 + an_, ba, 20)
                    Gyou2(86 + k, 170 * j1 - 100 + 55 + an_, bc, 20)
                    Gyou2(100 + k, 170 * j1 - 100 + 110 + an_, bd & "," & bl, 30)

                Next
            Case 22
                ' Type 22 uses the same one-line "problem=answer" layout as types 0 to 2.
                For j1 = 1 To 10
                    Gyou2(0, 55 * (j1 - 1) + 55, "(" & j1.ToString & ") " & monst(j1) & "=" & mkota(j1), 25)

                Next


        End Select
        PictureBox1.Image = img

        ' Hides the button and switches the check to RadioButton5, so later runs of Mon11 and
        ' Mon12 also draw their answers.
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True

    End Sub


End Class
