' Generates ten random pairs of linear equations in x and y, one plain and one with a bracketed
' term, and draws the first three on the image img. Each pair has a unique solution whose reduced
' fractions stay small. For each problem, results go to arrays kept outside the method: the two
' equation lines in monst, the answer in mkota, the worked elimination of x in stkota(vv), the
' elimination of y in stkota(vv + 10), and the expanded system in stkota(vv + 20). Each entry
' joins its parts with a backslash, and the display loop splits on it. Coefficients of 1 and -1
' print as a bare sign, and any term after the first carries an explicit plus.
Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call overwrites indexes 1 to 10 of monst and mkota and 1 to 30 of stkota, while index 0
    ''' of monst holds the heading.
    ''' </summary>
    Public Sub Mon5()
        syoki()

        miti(1) = 7
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)  '白紙で塗りつぶす
        monst(0) = "次の連立方程式を解きなさい。"

        Dim a As Integer
        Dim b As Integer
        ' a, b and e describe the first equation a x + b y = e. s, r, u, t and f describe the
        ' second, s x + r(u x + t y) = f, and d and c hold its expanded x and y coefficients. The
        ' other letters are reused as scratch numerators, denominators, divisors and multipliers.
        Dim c, d, e, f, h, i, j, k, l, m, n, o, p, q, r, s, t, u As Integer
        Dim x1 As String
        Dim x2 As String
        Dim y1 As String
        Dim y2 As String
        Dim z1 As String
        Dim z2 As String
        Dim z3 As String
        Dim s1 As String
        Dim s2 As String
        Dim s3 As String
        Dim s4 As String
        Dim mon As String
        Dim kota As String
        Dim s5 As String
        Dim s6 As String
        Dim s7 As String
        Dim s8 As String
        Dim s9 As String
        Dim kotax As String
        Dim kotay As String

        ' Each pass builds one problem. Every string is cleared first, and z1 and z2 are restored
        ' to the variable names because the end of the pass overwrites them.
        For vv = 1 To 10
            h = 0
            x1 = ""
            x2 = ""
            y1 = ""
            y2 = ""
            z1 = ""
            z2 = ""
            z3 = ""
            s6 = ""
            s7 = ""
            s1 = ""
            s2 = ""
            s3 = ""
            s4 = ""
            s5 = ""
            s6 = ""
            s7 = ""
            mon = ""
            kota = ""
            s5 = ""
            s6 = ""
            s7 = ""
            s8 = ""
            s9 = ""
            kotax = ""
            kotay = ""
            z1 = "x"
            z2 = "y"

Mon5re:         'やり直し
            ' The outer loop repeats until the system has a unique, small solution; the inner loop
            ' only rejects draws whose expanded second equation would lack an x or y term.
            Do
                Do
                    a = rnd.Next(1, 10)     '1 から 9 までの数
                    If rnd.Next(0, 2) < 1 Then
                        a = -1 * a
                    End If
                    b = rnd.Next(1, 10)     '1 から 9 までの数
                    If rnd.Next(0, 2) < 1 Then
                        b = -1 * b
                    End If
                    s = rnd.Next(1, 10)     '1 から 9 までの数
                    If rnd.Next(0, 2) < 1 Then
                        s = -1 * s
                    End If
                    r = rnd.Next(1, 10)     '1 から 9 までの数
                    If rnd.Next(0, 2) < 1 Then
                        r = -1 * r
                    End If
                    u = rnd.Next(1, 10)     '1 から 9 までの数
                    If rnd.Next(0, 2) < 1 Then
                        u = -1 * u
                    End If
                    t = rnd.Next(1, 10)     '1 から 9 までの数
                    If rnd.Next(0, 2) < 1 Then
                        t = -1 * t
                    End If
                    ' Expanding s x + r(u x + t y) = f gives (s + r u) x + r t y = f. Example: s =
                    ' 2, r = -3, u = 1, t = 4 gives d = -1 and c = -12.
                    d = s + r * u        'じゃまな分数係数をかける
                    c = r * t        'じゃまな分数係数をかける
                    e = rnd.Next(1, 60) - 30     '-29 から 29 までの数
                    f = rnd.Next(1, 60) - 30     '-29 から 29 までの数

                Loop While d = 0 Or c = 0

                'x
                o = e * c - b * f
                ' Cramer's rule: x = (e c - b f) / (a c - b d), with o the numerator and n the
                ' denominator.
                n = a * c - b * d

                ' Moving the sign onto the numerator keeps the denominator positive, so a negative
                ' answer prints its sign once, in front of the fraction.
                If n < 0 Then
                    n = -1 * n
                    o = -1 * o
                End If
                m = 1
                ' m ends as the largest w up to 2000 dividing both values. Example: o = -6, n = 4
                ' gives m = 2, so x = -3/2. The division is exact, so converting back to Integer
                ' loses nothing.
                For w = 1 To 2000
                    If o Mod w = 0 And n Mod w = 0 Then
                        m = w
                    End If
                Next
                o = o / m
                n = n / m

                ' A denominator of 1 prints as a whole number. Otherwise the fraction is wrapped
                ' in # markers with the sign before the first marker, e.g. x=-#3/2#.
                If n = 1 Then
                    kotax = "x=" + o.ToString
                Else
                    If o < 0 Then
                        kotax = "x=-#" + (Math.Abs(o)).ToString + "/" + n.ToString + "#"
                    Else
                        kotax = "x=#" + (Math.Abs(o)).ToString + "/" + n.ToString + "#"
                    End If
                End If

                'y
                q = e * d - a * f
                ' Same steps for y = (e d - a f) / (b d - a c). Before sign normalisation, p is
                ' the negative of n.
                p = b * d - a * c

                If p < 0 Then
                    p = -1 * p
                    q = -1 * q
                End If
                m = 1
                For w = 1 To 2000
                    If q Mod w = 0 And p Mod w = 0 Then
                        m = w
                    End If
                Next
                q = q / m
                p = p / m

                If p = 1 Then
                    kotay = "y=" + q.ToString
                Else
                    If q < 0 Then
                        kotay = "y=-#" + (Math.Abs(q)).ToString + "/" + p.ToString + "#"
                    Else
                        kotay = "y=#" + (Math.Abs(q)).ToString + "/" + p.ToString + "#"
                    End If
                End If

                ' a c = b d means a zero determinant, so there is no single solution. Both reduced
                ' denominators must also be below 11 and both numerators below 10 in size. Failing
                ' any test redraws every coefficient, so only answer strings from an accepted draw
                ' survive.
                If Not (a * c = b * d) And n < 11 And p < 11 _
                         And Math.Abs(o) < 10 And Math.Abs(q) < 10 Then
                    Exit Do

                End If

            Loop

            '式を簡単にします
            o = a
            ' Each of the three passes below divides a group of coefficients by their largest
            ' common divisor from 1 to 10, which divides a whole equation and leaves the solution
            ' unchanged. This first pass reduces a, b and e, e.g. 4x + 6y = 10 becomes 2x + 3y =
            ' 5.
            q = b
            n = e
            m = 1
            For w = 1 To 10
                If o Mod w = 0 And q Mod w = 0 And n Mod w = 0 Then
                    m = w
                End If
            Next
            a = o / m
            b = q / m
            e = n / m
            ' Dividing s, r and f by one m divides the whole second equation, and its expanded x
            ' coefficient becomes d / m.
            o = s
            q = r
            n = f
            m = 1
            For w = 1 To 10
                If o Mod w = 0 And q Mod w = 0 And n Mod w = 0 Then
                    m = w
                End If
            Next
            s = o / m
            r = q / m
            f = n / m

            ' Leaving r alone is still a whole-equation division, because r(u x + t y) / m equals
            ' r(u/m x + t/m y). Every coefficient stays nonzero since m is positive and divides it
            ' exactly.
            o = s
            q = u
            n = t
            p = f
            m = 1
            For w = 1 To 10
                If o Mod w = 0 And q Mod w = 0 And n Mod w = 0 And p Mod w = 0 Then
                    m = w
                End If
            Next
            s = o / m
            u = q / m
            t = n / m
            f = p / m

            'x
            Select Case a
                ' No Case 0 is needed here or below: each coefficient started between 1 and 9 in
                ' size and was only divided exactly. The x term leads the line, so it gets no plus
                ' sign.
                Case Is < -1
                    x1 = a.ToString + z1
                Case -1
                    x1 = "-" + z1
                Case 1
                    x1 = z1
                Case Is > 1
                    x1 = a.ToString + z1
            End Select

            'y
            Select Case b
                Case Is < -1
                    x2 = b.ToString + z2
                Case -1
                    x2 = "-" + z2
                Case 1
                    x2 = "+" + z2
                Case Is > 1
                    x2 = "+" + b.ToString + z2
            End Select

            Select Case s
                Case Is < -1
                    s7 = s.ToString + z1
                Case -1
                    s7 = "-" + z1
                Case 1
                    s7 = z1
                Case Is > 1
                    s7 = s.ToString + z1
            End Select

            ' s6 is only the signed multiplier in front of the bracket, with no variable. For
            ' example, r = -3 gives 2x-3(x+4y)=5, and r = 1 gives +( before the bracket.
            Select Case r
                Case Is < -1
                    s6 = r.ToString
                Case -1
                    s6 = "-"
                Case 1
                    s6 = "+"
                Case Is > 1
                    s6 = "+" + r.ToString
            End Select

            ' Inside the bracket the x term comes first, so u takes no plus sign while t does.
            Select Case u
                Case Is < -1
                    s8 = u.ToString + z1
                Case -1
                    s8 = "-" + z1
                Case 1
                    s8 = z1
                Case Is > 1
                    s8 = u.ToString + z1
            End Select

            Select Case t
                Case Is < -1
                    s9 = t.ToString + z2
                Case -1
                    s9 = "-" + z2
                Case 1
                    s9 = "+" + z2
                Case Is > 1
                    s9 = "+" + t.ToString + z2
            End Select

            y1 = e.ToString
            y2 = f.ToString

Mon5siki:

            ' A coin flip decides which equation is printed first. kota holds the second line
            ' here, not an answer.
            If rnd.Next(0, 2) < 1 Then
                mon = x1 + x2 + "=" + y1
                kota = s7 + s6 + "(" + s8 + s9 + ")=" + y2
            Else
                kota = x1 + x2 + "=" + y1
                mon = s7 + s6 + "(" + s8 + s9 + ")=" + y2
            End If
            ' The display loop splits these strings at the first backslash. mkota pairs the x and
            ' y answers the same way.
            monst(vv) = mon + "\" + kota
            mkota(vv) = kotax + "\" + kotay

            ' Recomputed from the simplified s, r, u and t so the worked steps match the system
            ' the problem shows. The earlier solution still holds because each simplification
            ' divided a whole equation.
            d = s + r * u
            c = r * t

            '下にニタイします
            '消去 x
            'a*i + b*j = d*i + c*j  -->  a*i - d*i +b*j-c*j
            '最小公倍数　a b d　符合が違えば-1を掛ける
            'a-d = (a,d の最小公倍数)÷a  --- i
            'b-c = (b,c の最小公倍数)÷b  --- j

            '一段目  全体に (a,d の最小公倍数)÷a をかける
            i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
            ' i and k scale the two rows so their x coefficients reach the same size, the value
            ' Smallbai returns for |a| and |d| (the comments call it the least common multiple).
            ' Example: a = 2, d = -3 gives 6, so i = 3 and k = 2.
            Select Case a * i
                Case Is < -1
                    s3 = (a * i).ToString + z1
                Case -1
                    s3 = "-" + z1
                Case 1
                    s3 = z1
                Case Is > 1
                    s3 = (a * i).ToString + z1
            End Select
            Select Case b * i
                Case Is < -1
                    s4 = (b * i).ToString + z2
                Case -1
                    s4 = "-" + z2
                Case 1
                    s4 = "+" + z2
                Case Is > 1
                    s4 = "+" + (b * i).ToString + z2
            End Select
            s2 = (e * i).ToString

            '二段目  全体に (a,d の最小公倍数)÷d をかける
            k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
            Select Case d * k
                Case Is < -1
                    s5 = (d * k).ToString + z1
                Case -1
                    s5 = "-" + z1
                Case 1
                    s5 = z1
                Case Is > 1
                    s5 = (d * k).ToString + z1
            End Select
            Select Case c * k
                Case Is < -1
                    s6 = (c * k).ToString + z2
                Case -1
                    s6 = "-" + z2
                Case 1
                    s6 = "+" + z2
                Case Is > 1
                    s6 = "+" + (c * k).ToString + z2
            End Select
            s7 = (f * k).ToString

            ' With equal-sized x coefficients, the rows are subtracted when the signs agree and
            ' added when they differ; s1 records which. The leftover y coefficient is never 0,
            ' because that would force a c = b d, which the acceptance test excludes.
            If (a * d) > 0 Then
                s1 = "-)"
                Select Case i * b - k * c
                    Case Is < -1
                        z3 = (i * b - k * c).ToString + z2
                    Case -1
                        z3 = "-" + z2
                    Case 1
                        z3 = z2
                    Case Is > 1
                        z3 = (i * b - k * c).ToString + z2
                End Select
                y1 = (e * i - f * k).ToString
            Else
                s1 = "+)"
                Select Case i * b + k * c
                    Case Is < -1
                        z3 = (i * b + k * c).ToString + z2
                    Case -1
                        z3 = "-" + z2
                    Case 1
                        z3 = z2
                    Case Is > 1
                        z3 = (i * b + k * c).ToString + z2
                End Select
                y1 = (e * i + f * k).ToString
            End If

            '整形
            s3 = s3.PadLeft(5)
            s4 = s4.PadLeft(5)
            s5 = s5.PadLeft(5)
            s6 = s6.PadLeft(5)
            ' With x eliminated, five spaces fill the x column so the y term lines up under the y
            ' column of the rows above.
            z3 = "     " + z3.PadLeft(5)

            ' Five parts: both scaled rows, the operator, the one-variable equation, and the y
            ' answer it leads to.
            stkota(vv) = s3 + s4 + "=" + s2 + "\" + s5 + s6 + "=" + s7 + "\" + s1 + "\" + z3 + "=" + y1 + "\" + kotay

            '消去 y
            '一段目  全体に (b,c の最小公倍数)÷b をかける
            j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
            Select Case a * j
                Case Is < -1
                    s3 = (a * j).ToString + z1
                Case -1
                    s3 = "-" + z1
                Case 1
                    s3 = z1
                Case Is > 1
                    s3 = (a * j).ToString + z1
            End Select
            Select Case b * j
                Case Is < -1
                    s4 = (b * j).ToString + z2
                Case -1
                    s4 = "-" + z2
                Case 1
                    s4 = "+" + z2
                Case Is > 1
                    s4 = "+" + (b * j).ToString + z2
            End Select
            s2 = (e * j).ToString

            '二段目  全体に (b,c の最小公倍数)÷c をかける
            l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
            Select Case d * l
                Case Is < -1
                    s5 = (d * l).ToString + z1
                Case -1
                    s5 = "-" + z1
                Case 1
                    s5 = z1
                Case Is > 1
                    s5 = (d * l).ToString + z1
            End Select
            Select Case c * l
                Case Is < -1
                    s6 = (c * l).ToString + z2
                Case -1
                    s6 = "-" + z2
                Case 1
                    s6 = "+" + z2
                Case Is > 1
                    s6 = "+" + (c * l).ToString + z2
            End Select
            s7 = (f * l).ToString

            ' Same-signed y coefficients are subtracted and opposite ones added. The remaining x
            ' coefficient is nonzero for the same reason as before.
            If (b * c) > 0 Then
                s1 = "-)"
                Select Case j * a - l * d
                    Case Is < -1
                        z3 = (j * a - l * d).ToString + z1
                    Case -1
                        z3 = "-" + z1
                    Case 1
                        z3 = z1
                    Case Is > 1
                        z3 = (j * a - l * d).ToString + z1
                End Select
                y1 = (e * j - f * l).ToString
            Else
                s1 = "+)"
                Select Case j * a + l * d
                    Case Is < -1
                        z3 = (j * a + l * d).ToString + z1
                    Case -1
                        z3 = "-" + z1
                    Case 1
                        z3 = z1
                    Case Is > 1
                        z3 = (j * a + l * d).ToString + z1
                End Select
                y1 = (e * j + f * l).ToString
            End If

            '整形
            s3 = s3.PadLeft(5)
            s4 = s4.PadLeft(5)
            s5 = s5.PadLeft(5)
            s6 = s6.PadLeft(5)
            ' The x term keeps the left column, and the padding goes after it, where the removed y
            ' term would sit.
            z3 = z3.PadLeft(5) + "     "

            stkota(vv + 10) = s3 + s4 + "=" + s2 + "\" + s5 + s6 + "=" + s7 + "\" + s1 + "\" + z3 + "=" + y1 + "\" + kotax

            '左の式
            Select Case a
                Case Is < -1
                    x1 = a.ToString + z1
                Case -1
                    x1 = "-" + z1
                Case 1
                    x1 = z1
                Case Is > 1
                    x1 = a.ToString + z1
            End Select
            Select Case b
                Case Is < -1
                    x2 = b.ToString + z2
                Case -1
                    x2 = "-" + z2
                Case 1
                    x2 = "+" + z2
                Case Is > 1
                    x2 = "+" + b.ToString + z2
            End Select
            y1 = e.ToString

            '右の式
            Select Case d
                ' The expanded second equation d x + c y = f reuses y2, z1 and z2. Order matters
                ' here: z1 is read as "x" before it is replaced, and z2 as "y" before it is
                ' replaced. The loop restores both at the top of the next pass.
                Case Is < -1
                    y2 = d.ToString + z1
                Case -1
                    y2 = "-" + z1
                Case 1
                    y2 = z1
                Case Is > 1
                    y2 = d.ToString + z1
            End Select
            Select Case c
                Case Is < -1
                    z1 = c.ToString + z2
                Case -1
                    z1 = "-" + z2
                Case 1
                    z1 = "+" + z2
                Case Is > 1
                    z1 = "+" + c.ToString + z2
            End Select
            z2 = f.ToString

            ' The system with the bracket multiplied out, as two lines joined by a backslash.
            stkota(vv + 20) = x1 + x2 + "=" + y1 + "\" + y2 + z1 + "=" + z2

        Next

        '------------------------------------------------
        '設問の表示
        '------------------------------------------------

        Gyou2(0, 0, monst(0), 25)
        ' Only the first three of the ten problems are drawn, each in a band 170 pixels tall: vv =
        ' 1, 2 and 3 put the label at y = 70, 240 and 410.
        For vv = 1 To 3
            If vv < 4 Then
                ' a and b are reused as horizontal and vertical offsets added to every drawing
                ' position below.
                a = 0 : b = 0
            Else
                a = 300 : b = -510
            End If

            '問題
            mon = monst(vv)
            ' Splits at the first backslash into the two equation lines, then splits the answer
            ' into its x and y parts.
            i = mon.IndexOf("\")
            x1 = mon.Substring(0, i)
            x2 = mon.Substring(i + 1)

            '答え
            kota = mkota(vv)
            i = kota.IndexOf("\")
            y1 = kota.Substring(0, i)
            y2 = kota.Substring(i + 1)

            ' The label sits at the left edge, Gkakko is drawn at x = 70 and 10 pixels below the
            ' band top, and the two equations are drawn at x = 86, 55 pixels apart.
            Gyou2(0 + a, 170 * vv - 100 + b, "(" + vv.ToString + ")", 20)
            Gkakko(70 + a, 170 * vv - 90 + b, 150)
            Gyou2(100 + a - 14, 170 * vv - 100 + b, x1, 20)
            Gyou2(100 + a - 14, 170 * vv - 100 + 55 + b, x2, 20)
            ' The answer line, 110 pixels below the band top, is drawn only while RadioButton5 is
            ' checked.
            If RadioButton5.Checked Then
                Gyou2(100 + a, 170 * vv - 100 + 110 + b, y1 + "," + y2, 30)
            End If
        Next

        ' Assigning img shows everything drawn during this call.
        PictureBox1.Image = img

    End Sub

End Class
