' Generates ten random systems of two linear equations in x and y, each with a unique solution,
' and stores their text into the form's arrays: monst for the problems, mkota for the answers and
' stkota for three kinds of worked-solution text. Each equation starts with integer coefficients
' and is then divided by a randomly chosen factor of those coefficients, so the shown form can
' carry fractions written as #numerator/denominator#. The worked text covers elimination of x,
' elimination of y and the reduced integer form, with backslashes separating lines. Only after all
' ten are stored are the heading and the first three problems drawn through g with Gyou2 and
' Gkakko; answers are added when RadioButton5 is checked, and img is then put into PictureBox1.
Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Mon3 takes no arguments and returns nothing; it works through form-level state (rnd, g, img,
    ''' monst, mkota, stkota, miti). monst and mkota need indices 0 to 10, and stkota needs indices
    ''' up to 30, because the worked text is stored at mei, mei + 10 and mei + 20.
    ''' </summary>
    Sub Mon3()
        syoki()
        miti(1) = 7
        ' The 600 by 610 white fill clears the drawing area before the new page is drawn.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        ' Index 0 of monst holds the heading ("Solve the following simultaneous equations"), which
        ' is drawn at the top; problems use indices 1 to 10.
        monst(0) = "次の連立方程式を解きなさい。"
        ' The system is a·x + b·y = e and d·x + c·y = f. The letters o, n, p, q, r, m, t, u and v
        ' are scratch values whose meaning changes from block to block below.
        Dim a, b, c, d, e, f, h, i, k, l, m, n, o, p, q, r, s, t, u, v, kai, kai1, An, Bn, Cn, I1, J1, Syu As Integer
        Dim s1, s2, s3, s4, s5, s6, sx, sy As String
        Dim stex, smon2, mon1, tex, mon2, skota, s11, s22, s44, s45, s66, s77 As String
        ' mei is the number of the problem being built, 1 to 10, and is reused later for the
        ' problem being drawn.
        Dim mei As Integer = 1

        Do
            s1 = "" : s2 = "" : s3 = "" : s4 = "" : s6 = "" : s5 = ""
            h = 0

            s2 = ""
            smon2 = ""
            mon1 = ""
            mon2 = ""
            s3 = ""
            s4 = ""
            stex = ""
            tex = ""
            skota = ""
            s5 = ""
            s66 = ""

            s44 = ""
            s45 = ""
            s77 = ""
            s11 = ""
            s22 = ""
            s3 = ""

            sx = "x"
            sy = "y"

            ' Coefficients are drawn again until the system has a unique solution that is small.
            ' Random.Next excludes its upper bound, so a, b, c, d and f fall in ±1..9 and e in
            ' ±1..29, and none is zero. The exit test also needs reduced denominators below 11 and
            ' absolute numerators below 20.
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
                f = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    f = -1 * f
                End If

                ' Cramer's rule gives x = (e·c − b·f)/(a·c − b·d). Example: a=1, b=1, e=5, d=1,
                ' c=−1, f=1 gives o=−6 and n=−2, and the sign flip below turns them into o=6, n=2.
                o = e * c - b * f
                n = a * c - b * d
                If n < 0 Then
                    n = -1 * n
                    o = -1 * o
                End If
                m = 1
                ' m ends as the largest i up to 200 that divides both values. With o=6 and n=2
                ' this is 2, which gives x=3. A zero determinant raises no error here, because i
                ' is the only divisor; the loop's exit test rejects that case.
                For i = 1 To 200
                    If o Mod i = 0 And n Mod i = 0 Then
                        m = i
                    End If
                Next i
                ' The result of "/" is assigned to an Integer, and it is exact because m divides
                ' both values.
                o = o / m
                n = n / m
                ' A denominator of 1 prints as a plain integer. Otherwise the fraction markup is
                ' used, with any minus sign placed before the opening #.
                If n = 1 Then
                    s11 = "x=" & o.ToString
                Else
                    If o < 0 Then
                        s11 = "x=-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"

                    Else
                        s11 = "x=#" & Math.Abs(o).ToString & "/" & n.ToString & "#"

                    End If
                End If


                ' y = (a·f − e·d)/(b·d − a·c), written with both signs flipped. In the example, r
                ' = 5 − 1 = 4 and p = 1 + 1 = 2, so y = 2, and (3, 2) satisfies both equations.
                r = e * d - a * f
                p = b * d - a * c
                If p < 0 Then
                    p = -1 * p
                    r = -1 * r
                End If

                m = 1
                For i = 1 To 200
                    If r Mod i = 0 And p Mod i = 0 Then
                        m = i
                    End If
                Next i
                r = r / m
                p = p / m
                If p = 1 Then
                    s22 = "y=" & r.ToString
                Else
                    If r < 0 Then
                        s22 = "y=-#" & Math.Abs(r).ToString & "/" & p.ToString & "#"

                    Else
                        s22 = "y=#" & Math.Abs(r).ToString & "/" & p.ToString & "#"

                    End If
                End If

            Loop Until a * c <> b * d And n < 11 And p < 11 And Math.Abs(o) < 20 And Math.Abs(r) < 20

            ' The first equation is now rewritten with a divisor s. a, b and e are copied to o, q
            ' and r, and their shared factor m is removed (the search only goes up to 10). With
            ' a=4, b=6, e=10 this gives m=2 and o=2, q=3, r=5.
            o = a
            q = b
            r = e

            m = 1
            For An = 1 To 10
                If o Mod An = 0 And q Mod An = 0 And r Mod An = 0 Then
                    m = An
                End If
            Next
            o = o / m
            q = q / m
            r = r / m
            'ー－ーーーーーーーーーーーーーーーーーーーーーーーー
            t = 1
            ' t, u and v remove any further factor shared by the pairs (o,q), (q,r) and (o,r). As
            ' a result, every choice of s below is built from factors of the original
            ' coefficients.
            For Bn = 1 To 10
                If o Mod Bn = 0 And q Mod Bn = 0 Then
                    t = Bn
                End If
            Next
            o = o / t
            q = q / t
            'ー－ーーーーーーーーー－ーーーーーーー
            u = 1
            For Cn = 1 To 10
                If q Mod Cn = 0 And r Mod Cn = 0 Then
                    u = Cn
                End If
            Next
            q = q / u
            r = r / u
            'ー－ーーーーーーーーー－ーー－ーーーーー
            v = 1
            For I1 = 1 To 10
                If o Mod I1 = 0 And r Mod I1 = 0 Then
                    v = I1
                End If
            Next
            o = o / v
            r = r / v
            ' s is one of seven random products of those factors. It is never zero, because a, b
            ' and e are nonzero and m, t, u and v are at least 1. In the example, case 1 gives s =
            ' 2·2·1·1·1 = 4.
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


            'ー－ーーーーーーー－ーーーーーーーーーーーーーーーーーーーーーーーー
            o = a
            ' Each coefficient is divided by s and reduced, with the search going up to 1000. A
            ' negative s flips both parts, so the sign always sits in the numerator. With s=4: a/s
            ' = 4/4 gives "x", b/s = 6/4 gives "+#3/2#y", and e/s gives "#5/2#". The equation
            ' becomes x + 3/2 y = 5/2 and keeps the same solution.
            n = s
            If n < 0 Then
                o = -1 * o
                n = -1 * n
            End If
            m = 1
            For J1 = 1 To 1000
                If o Mod J1 = 0 And n Mod J1 = 0 Then
                    m = J1
                End If
            Next J1
            o = o / m
            n = n / m
            ' The x term leads the equation, so it has no "+" sign; a coefficient of 1 prints as
            ' "x" and −1 as "-x".
            If n = 1 Then
                Select Case o
                    Case Is < -1
                        s1 = o.ToString & sx
                    Case -1
                        s1 = "-" & sx
                    Case 1
                        s1 = sx
                    Case Is > 1
                        s1 = o.ToString & sx
                End Select
            Else
                If o < 0 Then
                    s1 = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & sx
                Else
                    s1 = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & sx
                End If
            End If
            '＋－×÷×÷×÷×÷×÷－－－－－－－－－－
            o = b
            n = s
            If n < 0 Then
                o = -1 * o
                n = -1 * n
            End If
            m = 1
            For J1 = 1 To 1000
                If o Mod J1 = 0 And n Mod J1 = 0 Then
                    m = J1
                End If
            Next J1
            o = o / m
            n = n / m
            ' The y term follows the x term, so a positive coefficient gets an explicit "+".
            If n = 1 Then
                Select Case o
                    Case Is < -1
                        s2 = o.ToString & sy
                    Case -1
                        s2 = "-" & sy
                    Case 1
                        s2 = "+" & sy
                    Case Is > 1
                        s2 = "+" & o.ToString & sy
                End Select
            Else
                If o < 0 Then
                    s2 = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & sy
                Else
                    s2 = "+#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & sy
                End If

            End If
            '＋－×÷×÷×÷×÷×÷－－－－－－－－－－－
            o = e
            n = s
            If n < 0 Then
                o = -1 * o
                n = -1 * n
            End If
            m = 1
            For J1 = 1 To 1000
                If o Mod J1 = 0 And n Mod J1 = 0 Then
                    m = J1
                End If
            Next J1
            o = o / m
            n = n / m
            ' The right-hand constant has no variable name; zero prints as "0" in both the integer
            ' branch and the fraction branch.
            If n = 1 Then
                Select Case o
                    Case Is < 0
                        stex = o.ToString
                    Case 0
                        stex = "0"
                    Case Is > 0
                        stex = o.ToString
                End Select
            Else
                If o = 0 Then
                    stex = "0"
                Else
                    If o < 0 Then
                        stex = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                    Else
                        stex = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                    End If
                End If
            End If
            '＋－×÷×÷×÷×÷×÷－－－－－－－－－－－－
            o = d
            ' The same factor removal and division are applied to the second equation d·x + c·y =
            ' f, with its own random choice of s.
            q = c
            r = f

            m = 1
            For An = 1 To 10
                If o Mod An = 0 And q Mod An = 0 And r Mod An = 0 Then
                    m = An
                End If
            Next
            o = o / m
            q = q / m
            r = r / m
            'ー－ーーーーーーーーーーーーーーーーーーーーーーーー
            t = 1
            For Bn = 1 To 10
                If o Mod Bn = 0 And q Mod Bn = 0 Then
                    t = Bn
                End If
            Next
            o = o / t
            q = q / t
            'ー－ーーーーーーーーー－ーーーーーーー
            u = 1
            For Cn = 1 To 10
                If q Mod Cn = 0 And r Mod Cn = 0 Then
                    u = Cn
                End If
            Next
            q = q / u
            r = r / u
            'ー－ーーーーーーーーー－ーー－ーーーーー
            v = 1
            For I1 = 1 To 10
                If o Mod I1 = 0 And r Mod I1 = 0 Then
                    v = I1
                End If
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
            'ー－ーーーーーーー－ーーーーーーーーーーーーーーーーーーーーーーー－ー－ーーーー
            o = d
            n = s
            If n < 0 Then
                o = -1 * o
                n = -1 * n
            End If
            m = 1
            For J1 = 1 To 1000
                If o Mod J1 = 0 And n Mod J1 = 0 Then
                    m = J1
                End If
            Next J1
            o = o / m
            n = n / m
            If n = 1 Then
                Select Case o
                    Case Is < -1
                        s5 = o.ToString & sx
                    Case -1
                        s5 = "-" & sx
                    Case 1
                        s5 = sx
                    Case Is > 1
                        s5 = o.ToString & sx
                End Select
            Else
                If o < 0 Then
                    s5 = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & sx
                Else
                    s5 = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & sx
                End If
            End If
            '＋－×÷×÷×÷×÷×÷－－－－－－－－－－
            o = c
            n = s
            If n < 0 Then
                o = -1 * o
                n = -1 * n
            End If
            m = 1
            For J1 = 1 To 1000
                If o Mod J1 = 0 And n Mod J1 = 0 Then
                    m = J1
                End If
            Next J1
            o = o / m
            n = n / m
            If n = 1 Then
                Select Case o
                    Case Is < -1
                        s6 = o.ToString & sy
                    Case -1
                        s6 = "-" & sy
                    Case 1
                        s6 = "+" & sy
                    Case Is > 1
                        s6 = "+" & o.ToString & sy
                End Select
            Else
                If o < 0 Then
                    s6 = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & sy
                Else
                    s6 = "+#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & sy
                End If

            End If
            '＋－×÷×÷×÷×÷×÷－－－－－－－－－－－
            o = f
            n = s
            If n < 0 Then
                o = -1 * o
                n = -1 * n
            End If
            m = 1
            For J1 = 1 To 1000
                If o Mod J1 = 0 And n Mod J1 = 0 Then
                    m = J1
                End If
            Next J1
            o = o / m
            n = n / m

            If n = 1 Then
                Select Case o
                    Case Is < 0
                        s3 = o.ToString
                    Case 0
                        s3 = "0"
                    Case Is > 0
                        s3 = o.ToString
                End Select
            Else
                If o = 0 Then
                    s3 = "0"
                Else
                    If o < 0 Then
                        s3 = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                    Else
                        s3 = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                    End If
                End If
            End If
            ' s44 and s45 are the two equations as shown, and s11 and s22 are the reduced answers
            ' from the first loop.
            s44 = s1 & s2 & "=" & stex
            s45 = s5 & s6 & "=" & s3

            ' The backslash joins the two equations, and the two answers, so that the drawing loop
            ' can split them with IndexOf.
            monst(mei) = s44 & "\" & s45
            mkota(mei) = s11 & "\" & s22
            '－＝－＝－＝－＝－－－－－－－－－もしもa,bに公約数があったら
            m = 1
            ' The integer coefficients themselves are now divided by the largest factor up to 20
            ' shared by each equation's three values. This gives the worked solution the smallest
            ' integer form; the second pass on each equation divides only if a factor is still
            ' left.
            For An = 1 To 20
                If a Mod An = 0 And b Mod An = 0 And e Mod An = 0 Then
                    m = An
                End If
            Next
            a = a / m
            b = b / m
            e = e / m
            'ー－ーーーーーーーーーーーーーーーーーーーーーーーー
            m = 1
            For Bn = 1 To 20
                If a Mod Bn = 0 And b Mod Bn = 0 And e Mod Bn = 0 Then
                    m = Bn
                End If
            Next
            a = a / m
            b = b / m
            e = e / m
            'ー－ーーーーーーーーー－ーーーーーーー
            m = 1
            For Cn = 1 To 20
                If d Mod Cn = 0 And c Mod Cn = 0 And f Mod Cn = 0 Then
                    m = Cn
                End If
            Next
            d = d / m
            c = c / m
            f = f / m
            'ー－ーーーーーーーーー－ーー－ーーーーー
            m = 1
            For I1 = 1 To 20
                If d Mod I1 = 0 And c Mod I1 = 0 And f Mod I1 = 0 Then
                    m = I1
                End If
            Next
            d = d / m
            c = c / m
            f = f / m
            '＝＝＝＝＝＝＝＝＝＝＝＝＝
            k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
            kai = a * k
            Select Case kai
                Case Is < -1
                    s4 = (a * k).ToString & sx
                Case -1
                    s4 = "-" & sx
                Case 1
                    s4 = sx
                Case Is > 1
                    s4 = (a * k).ToString & sx
            End Select
            'ー－ーーーーーーーーーーーーーーーーーーーーーーーー
            kai1 = b * k
            Select Case kai1
                Case Is < -1
                    s5 = (b * k).ToString & sy
                Case -1
                    s5 = "-" & sy
                Case 1
                    s5 = "+" & sy
                Case Is > 1
                    s5 = "+" & (b * k).ToString & sy
            End Select
            'ー－ーーーーーーーーーーー－ーーーーーーー
            tex = (e * k).ToString

            'ー－ーーーーーーーーー－ーー－ーーーーー
            h = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
            kai = d * h
            Select Case kai
                Case Is < -1
                    mon1 = (d * h).ToString & sx
                Case -1
                    mon1 = "-" & sx
                Case 1
                    mon1 = sx
                Case Is > 1
                    mon1 = (d * h).ToString & sx
            End Select


            kai1 = c * h
            Select Case kai1
                Case Is < -1
                    mon2 = (c * h).ToString & sy
                Case -1
                    mon2 = "-" & sy
                Case 1
                    mon2 = "+" & sy
                Case Is > 1
                    mon2 = "+" & (c * h).ToString & sy
            End Select

            'ー－ーーーーーーーーー－ーー－ーーーーー
            skota = (f * h).ToString

            'ー－ーーーーーーーーー－ーー－ーーーーー

            If a * d > 0 Then
                ' When the x coefficients have the same sign (a·d > 0), the equations are
                ' subtracted, marked "-)"; otherwise they are added, marked "+)". s66 holds the y
                ' coefficient that remains, shown without a leading "+", and s77 holds the
                ' constant.
                smon2 = "-)"

                'ー－ーーーーーーーーー－ーー－ーーーーー
                kai = k * b - h * c
                Select Case kai
                    Case Is < -1
                        s66 = (k * b - h * c).ToString & sy
                    Case -1
                        s66 = "-" & sy
                    Case 1
                        s66 = sy
                    Case Is > 1
                        s66 = (k * b - h * c).ToString & sy
                End Select
                'ー－ーーーーーーーーー－ーー－ーーーーー
                s77 = (e * k - f * h).ToString
            Else
                smon2 = "+)"
                'ー－ーーーーーーーーー－ーー－ーーーーー
                kai = k * b + h * c
                Select Case kai
                    Case Is < -1
                        s66 = (k * b + h * c).ToString & sy
                    Case -1
                        s66 = "-" & sy
                    Case 1
                        s66 = sy
                    Case Is > 1
                        s66 = (k * b + h * c).ToString & sy
                End Select
                'ー－ーーーーーーーーー－ーー－ーーーーー
                s77 = (e * k + f * h).ToString
            End If
            ' PadLeft(5) lines up the x and y columns of the two scaled equations. The five
            ' leading spaces on s66 move the y-only result under the y column.
            s4 = s4.PadLeft(5)
            s5 = s5.PadLeft(5)
            mon1 = mon1.PadLeft(5)
            mon2 = mon2.PadLeft(5)
            s66 = "     " & s66.PadLeft(5)
            ' stkota(1..10) holds the scaled first equation, the scaled second equation, the
            ' operator, the result line and the y answer, separated by backslashes.
            stkota(mei) = s4 & s5 & "=" & tex & "\" & mon1 & mon2 & "=" & skota & "\" & smon2 & "\" & s66 & "=" & s77 & "\" & s22
            '＝＝＝＝＝＝＝＝＝＝＝＝＝
            h = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
            kai = a * h
            Select Case kai
                Case Is < -1
                    s4 = (a * h).ToString & sx
                Case -1
                    s4 = "-" & sx
                Case 1
                    s4 = sx
                Case Is > 1
                    s4 = (a * h).ToString & sx
            End Select
            'ー－ーーーーーーーーーーーーーーーーーーーーーーーー
            kai1 = b * h
            Select Case kai1
                Case Is < -1
                    s5 = (b * h).ToString & sy
                Case -1
                    s5 = "-" & sy
                Case 1
                    s5 = "+" & sy
                Case Is > 1
                    s5 = "+" & (b * h).ToString & sy
            End Select
            'ー－ーーーーーーーーーーー－ーーーーーーー
            tex = (e * h).ToString

            'ー－ーーーーーーーーー－ーー－ーーーーー
            l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
            kai = d * l
            Select Case kai
                Case Is < -1
                    mon1 = (d * l).ToString & sx
                Case -1
                    mon1 = "-" & sx
                Case 1
                    mon1 = sx
                Case Is > 1
                    mon1 = (d * l).ToString & sx
            End Select


            kai1 = c * l
            Select Case kai1
                Case Is < -1
                    mon2 = (c * l).ToString & sy
                Case -1
                    mon2 = "-" & sy
                Case 1
                    mon2 = "+" & sy
                Case Is > 1
                    mon2 = "+" & (c * l).ToString & sy
            End Select


            'ー－ーーーーーーーーー－ーー－ーーーーー
            skota = (f * l).ToString

            'ー－ーーーーーー－ーーーーーー

            If b * c > 0 Then

                'ー－ーーーーーー－ーーーーーーーー
                smon2 = "-)"
                'ー－ーーーーーーーーー－ーー－ーーーーー
                kai = h * a - l * d
                Select Case kai
                    Case Is < -1
                        s66 = (h * a - l * d).ToString & sx
                    Case -1
                        s66 = "-" & sx
                    Case 1
                        s66 = sx
                    Case Is > 1

                        s66 = (h * a - l * d).ToString & sx
                End Select
                'ー－ーーーーーーーーー－ーー－ーーーーー
                s77 = (e * h - f * l).ToString
            Else
                smon2 = "+)"
                'ー－ーーーーーーーーー－ーー－ーーーーー
                kai = h * a + l * d
                Select Case kai
                    Case Is < -1
                        s66 = (h * a + l * d).ToString & sx
                    Case -1
                        s66 = "-" & sx
                    Case 1
                        s66 = sx
                    Case Is > 1
                        s66 = (h * a + l * d).ToString & sx

                End Select
                'ー－ーーーーーーーーー－ーー－ーーーーー
                s77 = (e * h + f * l).ToString
            End If
            s4 = s4.PadLeft(5)
            s5 = s5.PadLeft(5)
            mon1 = mon1.PadLeft(5)
            mon2 = mon2.PadLeft(5)
            s66 = s66.PadLeft(5) & "     "
            stkota(mei + 10) = s4 & s5 & "=" & tex & "\" & mon1 & mon2 & "=" & skota & "\" & smon2 & "\" & s66 & "=" & s77 & "\" & s11

            'ー－ーーーーー－ーーーーーーーーーー－ーーーーーーーーーー－ーー－ーーーーー
            kai = a
            ' stkota(21..30) holds the system in its reduced integer form, without the fractional
            ' division.
            Select Case kai
                Case Is < -1
                    s1 = a.ToString & sx
                Case -1
                    s1 = "-" & sx
                Case 1
                    s1 = sx
                Case Is > 1
                    s1 = a.ToString & sx
            End Select

            kai1 = b
            Select Case kai1
                Case Is < -1
                    s2 = b.ToString & sy
                Case -1
                    s2 = "-" & sy
                Case 1
                    s2 = "+" & sy
                Case Is > 1
                    s2 = "+" & b.ToString & sy
            End Select
            tex = e.ToString

            kai = d
            Select Case kai
                Case Is < -1
                    mon1 = d.ToString & sx
                Case -1
                    mon1 = "-" & sx
                Case 1
                    mon1 = sx
                Case Is > 1
                    mon1 = d.ToString & sx
            End Select

            kai1 = c
            Select Case kai1
                Case Is < -1
                    mon2 = c.ToString & sy
                Case -1
                    mon2 = "-" & sy
                Case 1
                    mon2 = "+" & sy
                Case Is > 1
                    mon2 = "+" & c.ToString & sy
            End Select

            skota = f.ToString

            stkota(mei + 20) = s1 & s2 & "=" & tex & "\" & mon1 & mon2 & "=" & skota
            ' mei reaches 11 after ten problems, which ends the loop.
            mei += 1
        Loop Until mei > 10

        ' The heading is drawn at the origin, above all problems.
        Gyou2(0, 0, monst(0), 25)

        ' Only problems 1 to 3 are drawn, each in a 170-pixel band whose top is at y = 170·mei −
        ' 100, so the first starts at 70.
        For mei = 1 To 3


            ' a and b are reused as drawing offsets. They are 0 for numbers below 4; other numbers
            ' would shift 300 pixels right and 510 pixels up.
            If mei < 4 Then
                a = 0
                b = 0
            Else
                a = 300
                b = -510
            End If

            ' Splitting at the first backslash needs the separator to be present; without it
            ' IndexOf returns −1 and Substring(0, −1) throws. The generated strings always contain
            ' it.
            s6 = monst(mei)
            Syu = s6.IndexOf("\")
            s44 = s6.Substring(0, Syu)
            s45 = s6.Substring(Syu + 1)
            s6 = mkota(mei)
            Syu = s6.IndexOf("\")
            s66 = s6.Substring(0, Syu)
            s77 = s6.Substring(Syu + 1)

            ' The problem number goes at the left edge, Gkakko is called at x = 70 with 150, and
            ' the two equations are drawn at x = 86, 55 pixels apart.
            Gyou2(0 + a, 170 * mei - 100 + b, "(" & mei.ToString & ")", 20)
            Gkakko(70 + a, 170 * mei - 90 + b, 150)
            Gyou2(100 + a - 14, 170 * mei - 100 + b, s44, 20)
            Gyou2(100 + a - 14, 170 * mei - 100 + 55 + b, s45, 20)
            ' The answers are drawn as "x=...,y=..." 110 pixels below the top of the band, and
            ' only when RadioButton5 is checked.
            If RadioButton5.Checked Then
                Gyou2(100 + a, 170 * mei - 100 + 110 + b, s66 & "," & s77, 30)
            End If

        Next
        ' img is put into PictureBox1 only after every draw call, so the page is shown complete.
        PictureBox1.Image = img
    End Sub

End Class
