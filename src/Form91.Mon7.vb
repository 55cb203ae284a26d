' Builds ten random simultaneous linear equations in x and y, with their answers and worked
' elimination steps, and draws the first three on the form's picture. Mon7 picks random
' coefficients and solves each system by Cramer's rule as reduced fractions. It retries until the
' answers are small, then formats each system as text. Results go into the shared arrays: monst
' holds the title and each problem's two equations joined by a backslash, mkota the x and y
' answers, and stkota three step sets per problem at offsets 0, 10 and 20. Drawing goes through
' the shared g, and the finished img is shown in PictureBox1.
Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------------------------------------------------------------------------------

    Sub Mon7()
        syoki()
        miti(1) = 7
        ' Clears a 600 by 610 area so nothing from an earlier worksheet shows through.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' The title reads "Solve the following simultaneous equations." It is slot 0, so the
        ' problems use slots 1 to 10.
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f, h, i, j, k, l, m, n, o, p, q, r, s, t, u, v As Integer
        Dim w, x, y, z, aa, ab, AC, ad, AE, af, ag, ah, ai, aj, ak, al, am, an, ao, ap, aq, ar, asd, at, au, av, aw, ax, ay, az, ba, bb As String
        Dim c3 As Integer
        ' Problem index, running 1 to 10; it also picks the stkota slots zz1, zz1+10 and zz1+20.
        Dim zz1 As Integer = 1
        Do
            h = 0
            ' Every piece string is reset for each problem so that no text from the previous
            ' problem is carried into the new one.
            w = "" : x = "" : z = "" : aa = "" : AC = "" : ab = "" : y = "" : ad = "" : aj = "" : ak = "" : al = "" : am = "" : an = "" : ao = "" : ap = ""
            at = "" : aq = "" : ar = "" : asd = "" : AE = "" : ag = "" : af = "" : ah = "" : ax = "" : au = "" : aw = "" : av = "" : ay = "" : ba = "" : az = "" : bb = ""
            aa = "x" : ab = "y"
            Do
                Do
                    ' The second equation is built as s x + r y = u x + t y + e. Requiring s <> u
                    ' and r <> t keeps a = s-u and b = r-t nonzero once terms are moved to the
                    ' left.
                    s = rnd.Next(1, 16)
                    If rnd.Next(0, 2) < 1 Then s = -1 * s
                    r = rnd.Next(1, 16)
                    If rnd.Next(0, 2) < 1 Then r = -1 * r
                    u = rnd.Next(1, 16)
                    If rnd.Next(0, 2) < 1 Then u = -1 * u
                    t = rnd.Next(1, 16)
                    If rnd.Next(0, 2) < 1 Then t = -1 * t
                Loop Until s <> u And r <> t
                d = rnd.Next(1, 16)
                If rnd.Next(0, 2) < 1 Then d = -1 * d
                c = rnd.Next(1, 16)
                If rnd.Next(0, 2) < 1 Then c = -1 * c
                a = s - u
                b = r - t
                ' Next(1, 60) yields 1 to 59, so e and f fall in -29 to 29.
                e = rnd.Next(1, 60) - 30
                f = rnd.Next(1, 60) - 30
                ' Cramer's rule for a x + b y = e, d x + c y = f gives x = o/n. For example, a=2,
                ' b=1, d=1, c=-1, e=4, f=-1 gives o=-3 and n=-3; after the sign flip and
                ' reduction, x=1.
                o = e * c - b * f
                n = a * c - b * d
                If n < 0 Then
                    n = -1 * n
                    o = -1 * o
                End If
                m = 1
                ' Keeps the largest c3 dividing both, which is the gcd because |o| stays at most
                ' 1247 and |n| at most 840. If o is 0, m becomes the largest divisor of n, so n
                ' reduces to 1 and the answer prints as "x=0".
                For c3 = 1 To 2000
                    If o Mod c3 = 0 And n Mod c3 = 0 Then m = c3
                Next
                ' Exact, because m divides both values; "/" gives a Double that is stored back as
                ' an Integer.
                o = o / m
                n = n / m
                ' A denominator of 1 prints as a whole number. Otherwise the fraction is wrapped
                ' in '#' markers, with the minus sign placed before the first marker.
                If n = 1 Then
                    AE = "x=" + o.ToString
                Else
                    If o < 0 Then
                        AE = "x=-#" + Math.Abs(o).ToString + "/" + n.ToString + "" + "#"
                    Else
                        AE = "x=" + "#" + Math.Abs(o).ToString + "/" + n.ToString + "" + "#"
                    End If
                End If
                ' Same rule for y with the sign arranged so that p = -n. In the example, q = 6 and
                ' p = 3, which gives y = 2.
                q = e * d - a * f
                p = b * d - a * c
                If p < 0 Then
                    p = -1 * p
                    q = -1 * q
                End If
                m = 1
                For c3 = 1 To 2000
                    If q Mod c3 = 0 And p Mod c3 = 0 Then m = c3
                Next
                q = q / m
                p = p / m
                If p = 1 Then
                    af = "y=" + q.ToString
                Else
                    If q < 0 Then
                        af = "y=-" + "#" + Math.Abs(q).ToString + "/" + p.ToString + "" + "#"
                    Else
                        af = "y=#" + Math.Abs(q).ToString + "/" + p.ToString + "" + "#"
                    End If
                End If
            Loop Until a * c <> b * d And n < 11 And p < 11 And Math.Abs(o) < 10 And Math.Abs(q) < 10
            '-------------------------
            'ag = 連立方程式
            '式を簡単にする
            o = d
            q = c
            n = f
            m = 1
            For c3 = 1 To 20
                If o Mod c3 = 0 And q Mod c3 = 0 And n Mod c3 = 0 Then m = c3
            Next
            d = o / m
            c = q / m
            f = n / m
            ' The same reduction for all five numbers of the second equation, which leaves its
            ' solution unchanged.
            o = s
            v = r
            q = u
            n = t
            p = e
            m = 1
            For c3 = 1 To 20
                If o Mod c3 = 0 And q Mod c3 = 0 And n Mod c3 = 0 And v Mod c3 = 0 And p Mod c3 = 0 Then m = c3
            Next
            s = o / m
            r = v / m
            u = q / m
            t = n / m
            e = p / m
            ' Leading terms get no "+", a coefficient of ±1 drops the digit, and y terms carry an
            ' explicit sign. Every value here is nonzero, so one case always matches.
            Select Case s
                Case Is < -1
                    ax = s.ToString + aa
                Case -1
                    ax = "-" + aa
                Case 1
                    ax = aa
                Case Is > 1
                    ax = s.ToString + aa
            End Select
            Select Case r
                Case Is < -1
                    au = r.ToString + ab
                Case -1
                    au = "-" + ab
                Case 1
                    au = "+" + ab
                Case Is > 1
                    au = "+" + r.ToString + ab
            End Select
            Select Case u
                Case Is < -1
                    aw = u.ToString + aa
                Case -1
                    aw = "-" + aa
                Case 1
                    aw = aa
                Case Is > 1
                    aw = u.ToString + aa
            End Select
            Select Case t
                Case Is < -1
                    av = t.ToString + ab
                Case -1
                    av = "-" + ab
                Case 1
                    av = "+" + ab
                Case Is > 1
                    av = "+" + t.ToString + ab
            End Select

            Select Case d
                Case Is < -1
                    z = d.ToString + aa
                Case -1
                    z = "-" + aa
                Case 1
                    z = aa
                Case Is > 1
                    z = d.ToString + aa
            End Select
            Select Case c
                Case Is < -1
                    y = c.ToString + ab
                Case -1
                    y = "-" + ab
                Case 1
                    y = "+" + ab
                Case Is > 1
                    y = "+" + c.ToString + ab
            End Select
            ' The constant on the right of the second equation is omitted when 0 and gets a "+"
            ' when positive.
            Select Case e
                Case Is < 0
                    AC = e.ToString
                Case 0
                    AC = ""
                Case Is > 0
                    AC = "+" + e.ToString
            End Select
            ad = f.ToString
            ' ah is the displayed second equation, for example 3x-y=x+2y+4. ag is the first, for
            ' example 2x+3y=5, and it is stored first.
            ah = ax + au + "=" + aw + av + AC
            ag = z + y + "=" + ad
            monst(zz1) = ag + "\" + ah
            mkota(zz1) = AE + "\" + af

            '----------------------------------------------------

            a = s - u
            b = r - t
            ' i and k are Smallbai's result divided by |a| and |d|. The scaled x coefficients a*i
            ' and d*k therefore share that magnitude, and x cancels.
            i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
            Select Case a * i
                Case Is < -1
                    ak = (a * i).ToString + aa
                Case -1
                    ak = "-" + aa
                Case 1
                    ak = aa
                Case Is > 1
                    ak = (a * i).ToString + aa
            End Select
            Select Case b * i
                Case Is < -1
                    al = (b * i).ToString + ab
                Case -1
                    al = "-" + ab
                Case 1
                    al = "+" + ab
                Case Is > 1
                    al = "+" + (b * i).ToString + ab
            End Select
            at = (e * i).ToString
            k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
            Select Case d * k
                Case Is < -1
                    am = (d * k).ToString + aa
                Case -1
                    am = "-" + aa
                Case 1
                    am = aa
                Case Is > 1
                    am = (d * k).ToString + aa
            End Select
            Select Case c * k
                Case Is < -1
                    an = (c * k).ToString + ab
                Case -1
                    an = "-" + ab
                Case 1
                    an = "+" + ab
                Case Is > 1
                    an = "+" + (c * k).ToString + ab
            End Select
            ap = (f * k).ToString
            ' If the x coefficients have the same sign, the scaled equations are subtracted
            ' ("-)"); otherwise they are added ("+)"). Either way the x term disappears.
            If a * d > 0 Then
                aj = "-)"
                Select Case i * b - k * c
                    Case Is < -1
                        asd = (i * b - k * c).ToString + ab
                    Case -1
                        asd = "-" + ab
                    Case 1
                        ' This is the only term left in the result line, so a coefficient of 1
                        ' gets no leading "+".
                        asd = ab
                    Case Is > 1
                        asd = (i * b - k * c).ToString + ab
                End Select
                AC = (e * i - f * k).ToString
            Else
                aj = "+)"
                Select Case i * b + k * c
                    Case Is < -1
                        asd = (i * b + k * c).ToString + ab
                    Case -1
                        asd = "-" + ab
                    Case 1
                        asd = ab
                    Case Is > 1
                        asd = (i * b + k * c).ToString + ab
                End Select
                AC = (e * i + f * k).ToString
            End If
            ' Padding every term to 5 characters lines up the columns of the stacked equations.
            ak = ak.PadLeft(5)
            al = al.PadLeft(5)
            am = am.PadLeft(5)
            an = an.PadLeft(5)
            ' Five leading spaces push the remaining y term under the y column, since the x column
            ' is gone.
            asd = "     " + asd.PadLeft(5)

            ' Step set for eliminating x: both scaled equations, the operator, the resulting
            ' equation in y, then the y answer.
            stkota(zz1) = ak + al + "=" + at + "\" + am + an + "=" + ap + "\" + aj + "\" + asd + "=" + AC + "\" + af

            '----------------------------------------------------

            j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
            Select Case a * j
                Case Is < -1
                    ak = (a * j).ToString + aa
                Case -1
                    ak = "-" + aa
                Case 1
                    ak = aa
                Case Is > 1
                    ak = (a * j).ToString + aa
            End Select
            Select Case b * j
                Case Is < -1
                    al = (b * j).ToString + ab
                Case -1
                    al = "-" + ab
                Case 1
                    al = "+" + ab
                Case Is > 1
                    al = "+" + (b * j).ToString + ab
            End Select
            at = (e * j).ToString
            l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
            Select Case d * l
                Case Is < -1
                    am = (d * l).ToString + aa
                Case -1
                    am = "-" + aa
                Case 1
                    am = aa
                Case Is > 1
                    am = (d * l).ToString + aa
            End Select
            Select Case c * l
                Case Is < -1
                    an = (c * l).ToString + ab
                Case -1
                    an = "-" + ab
                Case 1
                    an = "+" + ab
                Case Is > 1
                    an = "+" + (c * l).ToString + ab
            End Select
            ap = (f * l).ToString
            If b * c > 0 Then
                aj = "-)"
                Select Case j * a - l * d
                    Case Is < -1
                        asd = (j * a - l * d).ToString + aa
                    Case -1
                        asd = "-" + aa
                    Case 1
                        asd = aa
                    Case Is > 1
                        asd = (j * a - l * d).ToString + aa
                End Select
                AC = (e * j - f * l).ToString
            Else
                aj = "+)"
                Select Case j * a + l * d
                    Case Is < -1
                        asd = (j * a + l * d).ToString + aa
                    Case -1
                        asd = "-" + aa
                    Case 1
                        asd = aa
                    Case Is > 1
                        asd = (j * a + l * d).ToString + aa
                End Select
                AC = (e * j + f * l).ToString
            End If
            ak = ak.PadLeft(5)
            al = al.PadLeft(5)
            am = am.PadLeft(5)
            an = an.PadLeft(5)
            ' The remaining x term stays in the x column, with trailing spaces standing in for the
            ' eliminated y column.
            asd = asd.PadLeft(5) + "     "
            ' Ends with the x answer, since this block solves for x.
            stkota(zz1 + 10) = ak + al + "=" + at + "\" + am + an + "=" + ap + "\" + aj + "\" + asd + "=" + AC + "\" + AE

            ' The third step set is the second equation rearranged to a x + b y = e, followed by
            ' the reduced first equation.
            Select Case a
                Case Is < -1
                    w = a.ToString + aa
                Case -1
                    w = "-" + aa
                Case 1
                    w = aa
                Case Is > 1
                    w = a.ToString + aa
            End Select
            Select Case b
                Case Is < -1
                    x = b.ToString + ab
                Case -1
                    x = "-" + ab
                Case 1
                    x = "+" + ab
                Case Is > 1
                    x = "+" + b.ToString + ab
            End Select
            ' Unlike the display form, a positive constant here needs no "+", because it stands
            ' alone on the right side.
            AC = e.ToString
            Select Case d
                Case Is < -1
                    z = d.ToString + aa
                Case -1
                    z = "-" + aa
                Case 1
                    z = aa
                Case Is > 1
                    z = d.ToString + aa
            End Select
            Select Case c
                Case Is < -1
                    y = c.ToString + ab
                Case -1
                    y = "-" + ab
                Case 1
                    y = "+" + ab
                Case Is > 1
                    y = "+" + c.ToString + ab
            End Select
            ad = f.ToString
            stkota(zz1 + 20) = w + x + "=" + AC + "\" + z + y + "=" + ad


            ' Ten problems are produced per call, although only the first three are drawn below.
            zz1 = zz1 + 1
        Loop Until zz1 > 10
        Dim c1 As Integer
        Gyou2(0, 0, monst(0), 25)
        ' Since c1 only runs 1 to 3, the offsets a and b stay 0. Each problem is then placed 170
        ' pixels lower, at 70, 240 and 410.
        For c1 = 1 To 3
            If c1 < 4 Then
                a = 0
                b = 0
            Else
                a = 300
                b = -510
            End If
            ai = monst(c1)
            ' Splits at the backslash set when the problem was stored: ag and ah are the two
            ' equations, and AE and af the x and y answers.
            c3 = ai.IndexOf("\")
            ag = ai.Substring(0, c3)
            ah = ai.Substring(c3 + 1)
            ai = mkota(c1)
            c3 = ai.IndexOf("\")
            AE = ai.Substring(0, c3)
            af = ai.Substring(c3 + 1)
            Gyou2(0 + a, 170 * c1 - 100 + b, "(" + c1.ToString + ")", 20)
            Gkakko(70 + a, 170 * c1 - 90 + b, 150)
            Gyou2(100 + a - 14, 170 * c1 - 100 + b, ag, 20)
            Gyou2(100 + a - 14, 170 * c1 - 100 + 55 + b, ah, 20)
            ' Answers are drawn below each problem only when RadioButton5 is checked.
            If RadioButton5.Checked = True Then
                Gyou2(100 + a, 170 * c1 - 100 + 110 + b, AE + "," + af, 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub

End Class
