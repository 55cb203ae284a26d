' Builds ten random pairs of linear equations in x and y, stores each pair's display text, its
' answer and two worked elimination steps, then draws the first three problems. Each system
' ax+by=e, dx+cy=f is redrawn until its determinant is nonzero and its solution reduces to small
' fractions. The first equation is shown with every term divided by ten as a decimal, and the
' second is shown divided by a randomly built integer as # fractions. The texts go into monst,
' mkota and stkota, all indexed by problem number, with their parts joined by backslashes that the
' drawing loop splits apart again.
Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' monst(0..10), mkota(1..10) and stkota(1..30) are filled here; stkota uses mn, mn+10 and
    ''' mn+20 for the three step texts of problem mn.
    ''' </summary>
    Sub mon4()
        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim m, n, o, p, q, r, s, t, u, v As Integer
        Dim k1, k2, k3, k4, s1, s2, s3, k5, k6, k7, k8, s4 As String
        Dim str11, st2, s6, s7, k11, k12, k15, k17 As String
        Dim str2, str3, str4, s9 As String
        Dim kn, mn As Integer
        syoki()
        miti(1) = 7
        ' Paints a white 600 by 610 area from the origin of g before any text is drawn, so earlier
        ' drawing does not show through.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' monst(0) holds the heading, which is drawn at the origin after all problems are built.
        monst(0) = "次の連立方程式を解きなさい。"
        For mn = 1 To 10
            h = 0
            str11 = ""
            st2 = ""
            k11 = ""
            str2 = ""
            k15 = ""
            s2 = ""
            s1 = ""
            k12 = ""
            k3 = ""
            k5 = ""
            k6 = ""
            k8 = ""
            k4 = ""
            s3 = ""
            k7 = ""
            s6 = ""
            str4 = ""
            s9 = ""
            s7 = ""
            k1 = ""
            str3 = ""
            k2 = ""
            s4 = ""
            ' str2 and s2 are the variable letters appended to every x and y term below.
            str2 = "x"
            s2 = "y"
            ' a, b, c and d are drawn from 1 to 9 and e and f from 1 to 29, each with a random
            ' sign, so none is zero. The loop repeats until a*c-b*d is nonzero, both reduced
            ' denominators are below 11 and both reduced numerators are below 20 in size.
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
                e = rnd.Next(1, 30)
                If rnd.Next(0, 2) < 1 Then
                    e = -1 * e
                End If
                f = rnd.Next(1, 30)
                If rnd.Next(0, 2) < 1 Then
                    f = -1 * f
                End If
                ' By Cramer's rule x = (e*c - b*f)/(a*c - b*d). o is the numerator and n the
                ' determinant, and their signs flip together so the denominator is never negative.
                o = e * c - b * f
                n = a * c - b * d
                If n < 0 Then
                    n = -1 * n
                    o = -1 * o
                End If
                m = 1
                ' Keeps the largest kn up to 2000 that divides both, which is their greatest
                ' common divisor because |n| is at most 162. When o is 0, every kn divides it, so
                ' m becomes n and x prints as 0.
                For kn = 1 To 2000
                    If o Mod kn = 0 And n Mod kn = 0 Then
                        m = kn
                    End If
                Next
                ' The division is exact because m divides both, so storing the Double quotient
                ' back in an Integer loses nothing. Example: a=2, b=1, e=5, d=1, c=-1, f=1 gives
                ' o=-6 and n=-3, which flip to 6 and 3 and reduce to 2/1, so k1 is x=2.
                o = o / m
                n = n / m
                ' A denominator of 1 prints a plain integer. Otherwise the fraction is wrapped in
                ' # marks, with any minus sign placed outside them.
                If n = 1 Then
                    k1 = "x=" & o.ToString
                Else
                    If o < 0 Then
                        k1 = "x=-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                    Else
                        k1 = "x=#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                    End If

                End If
                ' y = (a*f - e*d)/(a*c - b*d), written here with both parts negated. For the
                ' example above r=3 and p=3, which gives y=1.
                r = e * d - a * f
                p = b * d - a * c
                If p < 0 Then
                    p = -1 * p
                    r = -1 * r
                End If
                m = 1
                For kn = 1 To 2000
                    If r Mod kn = 0 And p Mod kn = 0 Then
                        m = kn
                    End If
                Next
                r = r / m
                p = p / m
                If p = 1 Then
                    k2 = "y=" & r.ToString
                Else
                    If r < 0 Then
                        k2 = "y=-#" & Math.Abs(r).ToString & "/" & p.ToString & "#"
                    Else
                        k2 = "y=#" & Math.Abs(r).ToString & "/" & p.ToString & "#"
                    End If

                End If
            Loop Until a * c <> b * d And n < 11 And p < 11 And
                Math.Abs(o) < 20 And Math.Abs(r) < 20
            ' Divides the first equation by the common factor of a, b and e. Scaling an equation
            ' does not change its solution, so k1 and k2 stay valid.
            o = a
            q = b
            r = e
            m = 1
            For kn = 1 To 10
                If o Mod kn = 0 And q Mod kn = 0 And r Mod kn = 0 Then
                    m = kn
                End If
            Next
            a = o / m
            b = q / m
            e = r / m
            ' The first equation is shown with each term divided by s=10. a and b are nonzero and
            ' below 10 in size, so their reduced denominator is never 1 and they print as
            ' decimals. For a=-5, -5/10 reduces to -1/2 and prints as -0.5x, using the current
            ' culture's decimal separator.
            s = 10
            o = a
            n = s
            If n < 0 Then
                o = -1 * o
                n = -1 * n
            End If
            m = 1
            For kn = 1 To 1000
                If o Mod kn = 0 And n Mod kn = 0 Then
                    m = kn
                End If
            Next
            o = o / m
            n = n / m
            If n = 1 Then

                Select Case o
                    Case Is < -1
                        str11 = o.ToString & str2
                    Case -1
                        str11 = "-" & str2
                    Case 1
                        str11 = str2
                    Case Is > 1
                        str11 = o.ToString & str2
                End Select
            Else
                str11 = (o / n).ToString & str2
            End If

            o = b
            n = s
            If n < 0 Then
                o = -1 * o
                n = -1 * n
            End If
            m = 1
            For kn = 1 To 1000
                If o Mod kn = 0 And n Mod kn = 0 Then
                    m = kn
                End If
            Next
            o = o / m
            n = n / m

            ' The y term takes a leading + when it is positive, so it can follow the x term
            ' directly.
            If n = 1 Then

                Select Case o
                    Case Is < -1
                        st2 = o.ToString & s2
                    Case -1
                        st2 = "-" & s2
                    Case 1
                        st2 = "+" & s2
                    Case Is > 1
                        st2 = "+" & o.ToString & s2
                End Select
            Else
                If o < 0 Then
                    st2 = (o / n).ToString & s2
                Else
                    st2 = "+" & (o / n).ToString & s2
                End If
            End If
            o = e
            n = s
            If n < 0 Then
                o = -1 * o
                n = -1 * n
            End If
            m = 1
            For kn = 1 To 1000
                If o Mod kn = 0 And n Mod kn = 0 Then
                    m = kn
                End If
            Next
            o = o / m
            n = n / m
            ' A reduced e that is a multiple of 10, such as 20, gets denominator 1 and prints as
            ' the integer 2. Any other value prints as a decimal.
            If n = 1 Then

                Select Case o
                    Case Is < 0
                        k15 = o.ToString
                    Case 0
                        k15 = "0"
                    Case Is > 0
                        k15 = o.ToString
                End Select
            Else
                If o = 0 Then
                    k15 = "0"
                Else
                    k15 = (o / n).ToString
                End If
            End If
            ' Splits d, c and f into m, a factor shared by all three, then into pairwise factors t
            ' (d,c), u (c,f) and v (d,f). This leaves o, q and r with no common factor in any
            ' pair.
            o = d
            q = c
            r = f
            m = 1
            For kn = 1 To 10
                If o Mod kn = 0 And q Mod kn = 0 And r Mod kn = 0 Then
                    m = kn
                End If
            Next
            o = o / m
            q = q / m
            r = r / m
            t = 1
            For kn = 1 To 10
                If o Mod kn = 0 And q Mod kn = 0 Then
                    t = kn
                End If
            Next
            o = o / t
            q = q / t
            u = 1
            For kn = 1 To 10
                If q Mod kn = 0 And r Mod kn = 0 Then
                    u = kn
                End If
            Next
            q = q / u
            r = r / u
            v = 1
            For kn = 1 To 10
                If o Mod kn = 0 And r Mod kn = 0 Then
                    v = kn
                End If
            Next
            o = o / v
            r = r / v
            ' A random product of those factors becomes the divisor s for the second equation.
            ' Example: d=2, c=4, f=6 gives m=2, o=1, q=2, r=3 and t=u=v=1. Choice 1 makes s=2 and
            ' prints x+2y=3, while choice 0 makes s=12 and prints #1/6#x+#1/3#y=#1/2#.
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
            ' s can be negative when o, q or r is, so the sign moves to the numerator as before.
            ' Checking 1000 candidates is enough because the common factor can be no larger than
            ' |d|, |c| or |f|.
            o = d
            n = s
            If n < 0 Then
                o = -1 * o
                n = -1 * n
            End If
            m = 1
            For kn = 1 To 1000
                If o Mod kn = 0 And n Mod kn = 0 Then
                    m = kn
                End If
            Next
            o = o / m
            n = n / m

            If n = 1 Then

                Select Case o
                    Case Is < -1
                        k11 = o.ToString & str2
                    Case -1
                        k11 = "-" & str2
                    Case 1
                        k11 = str2
                    Case Is > 1
                        k11 = o.ToString & str2
                End Select
            Else
                If o < 0 Then
                    k11 = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & str2
                Else
                    k11 = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & str2
                End If
            End If
            o = c
            n = s
            If n < 0 Then
                o = -1 * o
                n = -1 * n
            End If
            m = 1
            For kn = 1 To 1000
                If o Mod kn = 0 And n Mod kn = 0 Then
                    m = kn
                End If
            Next
            o = o / m
            n = n / m
            If n = 1 Then

                Select Case o
                    Case Is < -1
                        s1 = o.ToString & s2
                    Case -1
                        s1 = "-" & s2
                    Case 1
                        s1 = "+" & s2
                    Case Is > 1
                        s1 = "+" & o.ToString & s2
                End Select
            Else
                If o < 0 Then
                    s1 = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & s2
                Else
                    s1 = "+#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & s2
                End If
            End If

            o = f
            n = s
            If n < 0 Then
                o = -1 * o
                n = -1 * n
            End If
            m = 1
            For kn = 1 To 1000
                If o Mod kn = 0 And n Mod kn = 0 Then
                    m = kn
                End If
            Next
            o = o / m
            n = n / m
            If n = 1 Then

                Select Case o
                    Case Is < 0
                        k12 = o.ToString
                    Case 0
                        k12 = "0"
                    Case Is > 0
                        k12 = o.ToString
                End Select
            Else
                If o = 0 Then
                    k12 = "0"
                Else
                    If o < 0 Then
                        k12 = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                    Else
                        k12 = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                    End If

                End If
            End If
            ' The two equations of a problem are joined with a backslash, and so are its two
            ' answers. The drawing loop splits on that same character.
            str3 = str11 & st2 & "=" & k15
            s4 = k11 & s1 & "=" & k12
            monst(mn) = str3 & "\" & s4
            mkota(mn) = k1 & "\" & k2
            ' a, b, e and then d, c, f are divided by their common factor from 1 to 20, so the
            ' elimination steps start from the smallest integer coefficients of each equation.
            m = 1
            For kn = 1 To 20
                If a Mod kn = 0 And b Mod kn = 0 And e Mod kn = 0 Then
                    m = kn
                End If
            Next
            a = a / m
            b = b / m
            e = e / m
            m = 1
            For kn = 1 To 20
                If a Mod kn = 0 And b Mod kn = 0 And e Mod kn = 0 Then
                    m = kn
                End If
            Next
            a = a / m
            b = b / m
            e = e / m

            m = 1
            For kn = 1 To 20
                If d Mod kn = 0 And c Mod kn = 0 And f Mod kn = 0 Then
                    m = kn
                End If
            Next
            d = d / m
            c = c / m
            f = f / m
            m = 1
            For kn = 1 To 20
                If d Mod kn = 0 And c Mod kn = 0 And f Mod kn = 0 Then
                    m = kn
                End If
            Next
            d = d / m
            c = c / m
            f = f / m
            ' i and k scale the equations so that a*i and d*k have equal size whenever the
            ' Smallbai result is divisible by both |a| and |d|. In that case, subtracting the
            ' scaled equations when a and d share a sign, and adding them otherwise, removes x.
            i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
            Select Case a * i
                Case Is < -1
                    k5 = (a * i).ToString & str2
                Case -1
                    k5 = "-" & str2
                Case 1
                    k5 = str2
                Case Is > 1
                    k5 = (a * i).ToString & str2
            End Select
            Select Case b * i
                Case Is < -1
                    k6 = (b * i).ToString & s2
                Case -1
                    k6 = "-" & s2
                Case 1
                    k6 = "+" & s2
                Case Is > 1
                    k6 = "+" & (b * i).ToString & s2
            End Select
            s6 = (e * i).ToString
            k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
            Select Case d * k
                Case Is < -1
                    k8 = (d * k).ToString & str2
                Case -1
                    k8 = "-" & str2
                Case 1
                    k8 = str2
                Case Is > 1
                    k8 = (d * k).ToString & str2
            End Select
            Select Case c * k
                Case Is < -1
                    k4 = (c * k).ToString & s2
                Case -1
                    k4 = "-" & s2
                Case 1
                    k4 = "+" & s2
                Case Is > 1
                    k4 = "+" & (c * k).ToString & s2
            End Select
            k7 = (f * k).ToString

            ' With a=2, b=1, e=5, d=1, c=-1, f=1 and a Smallbai(2, 1) result of 2, i=1 and k=2.
            ' Since a*d>0 the operator is -), and 1-(-2)=3 and 5-2=3 give the result row 3y=3,
            ' followed by y=1.
            If a * d > 0 Then
                k3 = "-)"

                Select Case i * b - k * c
                    Case Is < -1
                        s7 = (i * b - k * c).ToString & s2
                    Case -1
                        s7 = "-" & s2
                    Case 1
                        s7 = s2
                    Case Is > 1
                        s7 = (i * b - k * c).ToString & s2
                End Select
                k15 = (e * i - f * k).ToString

            Else
                k3 = "+)"

                Select Case i * b + k * c
                    Case Is < -1
                        s7 = (i * b + k * c).ToString & s2
                    Case -1
                        s7 = "-" & s2
                    Case 1
                        s7 = s2
                    Case Is > 1
                        s7 = (i * b + k * c).ToString & s2
                End Select
                k15 = (e * i + f * k).ToString
            End If
            ' Every term is padded to five characters so the rows line up. The five leading spaces
            ' place the y-only result under the y column.
            k5 = k5.PadLeft(5)
            k6 = k6.PadLeft(5)
            k8 = k8.PadLeft(5)
            k4 = k4.PadLeft(5)
            s7 = "     " & s7.PadLeft(5)
            ' stkota(mn) holds five backslash-separated parts: both scaled equations, the
            ' operator, the result row and the y answer.
            stkota(mn) = k5 & k6 & "=" & s6 & "\" & k8 & k4 & "=" & k7 & "\" & k3 &
           "\" & s7 & "=" & k15 & "\" & k2

            ' Repeats the elimination with j and l chosen to cancel y instead, ending with the x
            ' answer. For the example, b*c<0 gives +), and if Smallbai(1, 1) is 1 then j=l=1,
            ' which gives 3x=6 and then x=2.
            j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
            Select Case a * j
                Case Is < -1
                    k5 = (a * j).ToString & str2
                Case -1
                    k5 = "-" & str2
                Case 1
                    k5 = str2
                Case Is > 1
                    k5 = (a * j).ToString & str2
            End Select
            Select Case b * j
                Case Is < -1
                    k6 = (b * j).ToString & s2
                Case -1
                    k6 = "-" & s2
                Case 1
                    k6 = "+" & s2
                Case Is > 1
                    k6 = "+" & (b * j).ToString & s2
            End Select
            s6 = (e * j).ToString
            l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
            Select Case d * l
                Case Is < -1
                    k8 = (d * l).ToString & str2
                Case -1
                    k8 = "-" & str2
                Case 1
                    k8 = str2
                Case Is > 1
                    k8 = (d * l).ToString & str2
            End Select
            Select Case c * l
                Case Is < -1
                    k4 = (c * l).ToString & s2
                Case -1
                    k4 = "-" & s2
                Case 1
                    k4 = "+" & s2
                Case Is > 1
                    k4 = "+" & (c * l).ToString & s2
            End Select
            k7 = (f * l).ToString

            If b * c > 0 Then
                k3 = "-)"

                Select Case j * a - l * d
                    Case Is < -1
                        s7 = (j * a - l * d).ToString & str2
                    Case -1
                        s7 = "-" & str2
                    Case 1
                        s7 = str2
                    Case Is > 1
                        s7 = (j * a - l * d).ToString & str2
                End Select
                k15 = (e * j - f * l).ToString

            Else
                k3 = "+)"

                Select Case j * a + l * d
                    Case Is < -1
                        s7 = (j * a + l * d).ToString & str2
                    Case -1
                        s7 = "-" & str2
                    Case 1
                        s7 = str2
                    Case Is > 1
                        s7 = (j * a + l * d).ToString & str2
                End Select
                k15 = (e * j + f * l).ToString
            End If
            k5 = k5.PadLeft(5)
            k6 = k6.PadLeft(5)
            k8 = k8.PadLeft(5)
            k4 = k4.PadLeft(5)
            ' Trailing spaces keep this x-only result under the x column of the rows above.
            s7 = s7.PadLeft(5) & "     "
            stkota(mn + 10) = k5 & k6 & "=" & s6 & "\" & k8 & k4 & "=" & k7 & "\" & k3 &
           "\" & s7 & "=" & k15 & "\" & k1
            ' stkota(mn+20) gets both equations with their reduced integer coefficients, without
            ' the decimal and fraction scaling used in monst.
            Select Case a
                Case Is < -1
                    str11 = a.ToString & str2
                Case -1
                    str11 = "-" & str2
                Case 1
                    str11 = str2
                Case Is > 1
                    str11 = a.ToString & str2
            End Select
            Select Case b
                Case Is < -1
                    st2 = b.ToString & s2
                Case -1
                    st2 = "-" & s2
                Case 1
                    st2 = "+" & s2
                Case Is > 1
                    st2 = "+" & b.ToString & s2
            End Select
            k15 = e.ToString
            Select Case d
                Case Is < -1
                    k11 = d.ToString & str2
                Case -1
                    k11 = "-" & str2
                Case 1
                    k11 = str2
                Case Is > 1
                    k11 = d.ToString & str2
            End Select
            Select Case c
                Case Is < -1
                    s1 = c.ToString & s2
                Case -1
                    s1 = "-" & s2
                Case 1
                    s1 = "+" & s2
                Case Is > 1
                    s1 = "+" & c.ToString & s2
            End Select
            k12 = f.ToString
            stkota(mn + 20) =
                str11 & st2 & "=" & k15 & "\" & k11 & s1 & "=" & k12
        Next
        Gyou2(0, 0, monst(0), 25)
        ' Only problems 1 to 3 are drawn. i never exceeds 3 here, so both offsets stay 0. The loop
        ' reuses i, which held a multiplier earlier.
        For i = 1 To 3
            If i < 4 Then
                a = 0
                b = 0
            Else
                a = 300
                b = -510
            End If
            ' Every monst and mkota entry was built with one backslash, so IndexOf finds it and
            ' both halves exist.
            k17 = monst(i)
            kn = k17.IndexOf("\")
            str3 = k17.Substring(0, kn)
            s4 = k17.Substring(kn + 1)
            k17 = mkota(i)
            kn = k17.IndexOf("\")
            k1 = k17.Substring(0, kn)
            k2 = k17.Substring(kn + 1)
            ' Each problem takes 170 units of height. For i=2 the label sits at y=240, the second
            ' equation 55 lower at 295, and the answer at 350.
            Gyou2(0 + a, 170 * i - 100 + b, "(" & i.ToString & ")", 20)
            Gkakko(70 + a, 170 * i - 90 + b, 150)
            Gyou2(100 + a - 14, 170 * i - 100 + b, str3, 20)
            Gyou2(100 + a - 14, 170 * i - 100 + 55 + b, s4, 20)
            ' Answers are drawn only when RadioButton5 is checked, with x and y joined by a comma.
            If RadioButton5.Checked Then
                Gyou2(100 + a, 170 * i - 100 + 110 + b, k1 & "," & k2, 30)
            End If
        Next
        ' The image is assigned only after all drawing is finished, so the picture box shows the
        ' complete page.
        PictureBox1.Image = img
    End Sub

End Class
