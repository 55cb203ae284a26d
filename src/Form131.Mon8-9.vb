' Generates a random two-line problem. Each method picks two lattice points per line, reduces the
' slope and intercept to fractions, and retries until both intercepts are integers with small
' denominators. Both lines are plotted on g4 over a ±10 grid at 25 pixels per unit, with the grid
' and axes added, and img4 is drawn onto g. The intersection is then solved exactly from the
' stored numerators and denominators, with the equations in monkotas(1) and (2) and the point in
' monkotas(5). Mon8 retries until the intersection has a fractional x and an integer y, Mon9 until
' the reverse, with Form139 shown as a wait notice meanwhile.
Partial Public Class Form131
    Inherits Form

    Public Sub Mon8()
        syoki()
        Dim x2(), um, sum As Integer
        ReDim x2(6)
        Dim kotae, kotae2, bun1 As String
        Dim x3, x4, x5, x6, x7, x8, x0, yx, yx2, a1, b1, a3, b3, y2, y3, sum2 As Integer
        Dim huhen, huhen3 As Boolean
        Dim penk As New Pen(Color.Black, 1) '波線設定
        ' The dotted pen is used only for the grid and is disposed once a problem is accepted.
        penk.DashStyle = Drawing2D.DashStyle.Dot
        moniti(1) = 4
        ' All five surfaces are blanked first, so nothing from a previous problem remains.
        g3.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g4.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' Form139 stays open while the retry loops run, and its label is refreshed on each outer
        ' pass.
        Form139.Show()
        ' Outer retry loop: it regenerates both lines and redraws the whole graph until the
        ' intersection has the shape tested at its Loop Until.
        Do
            Do
                x3 = rnd.Next(2, 8)
                x4 = rnd.Next(0, 8)
                x5 = -1 * rnd.Next(2, 8)   '座標
                x6 = -1 * rnd.Next(2, 8)
                a1 = x6 - x4
                b1 = (x5 - x3)
                ' Moving the sign into the numerator keeps the denominator positive, which the b1
                ' = 1 test and the fraction strings depend on.
                If b1 < 0 Then
                    a1 = -1 * a1
                    b1 = -1 * b1
                End If
                ' The divisor is the largest i up to 100 dividing both values. A zero numerator is
                ' divisible by every i, so 0/5 reduces to 0/1. Example: -10/-5 becomes 10/5 after
                ' the flip, um = 5, giving 2/1.
                um = 1
                For i = 1 To 100
                    If a1 Mod i = 0 And b1 Mod i = 0 Then
                        um = i
                    End If
                Next
                ' "/" yields a Double that is assigned back to Integer, and the result is exact
                ' because um divides both values.
                a1 = a1 / um
                b1 = b1 / um
                ' Slope text: an integer slope prints as nx, with 1 and -1 shortened to x and -x.
                ' Otherwise the fraction is wrapped in # marks with the sign outside, e.g.
                ' -#2/3#x.
                If b1 = 1 Then
                    monkotas(1) = (a1).ToString + "x"
                    If a1 = -1 Then monkotas(1) = "-x"
                    If a1 = 1 Then monkotas(1) = "x"
                Else
                    If a1 < 0 Then
                        monkotas(1) = "-#" + (Math.Abs(a1)).ToString + "/" + (b1).ToString + "#" + "x"
                    Else
                        monkotas(1) = "#" + (Math.Abs(a1)).ToString + "/" + (b1).ToString + "#" + "x"
                    End If
                End If
                monkotas(1) = "y" + "=" + monkotas(1)
                ' x0/yx keep the reduced slope for the plot and for the intersection step.
                x0 = a1
                yx = b1
                ' The intercept is x4 - slope*x3 over the common denominator x5 - x3. With (3, 5)
                ' and (-2, -5) the slope is 2, a1 = 5*(-5) - (-10)*3 = 5 and b1 = -5, which flips
                ' to -5/5 and reduces to -1, so monkotas(1) becomes y=2x-1.
                a1 = (x4 * (x5 - x3) - (x6 - x4) * x3)
                b1 = (x5 - x3)
                If b1 < 0 Then
                    a1 = -1 * a1
                    b1 = -1 * b1
                End If
                um = 1
                ' Only divisors up to 20 are tried here, so an intercept left with a denominator
                ' other than 1 is rejected by the y2 = 1 test.
                For i = 1 To 20
                    If a1 Mod i = 0 And b1 Mod i = 0 Then
                        um = i
                    End If
                Next
                a1 = a1 / um
                b1 = b1 / um

                ' The intercept text carries its own sign (+3, -#1/2#) so it can follow the slope
                ' term, and a zero intercept adds nothing.
                If b1 = 1 Then
                    If a1 < 0 Then
                        kotae = a1.ToString
                    Else
                        kotae = "+" + a1.ToString
                    End If
                    If a1 = 0 Then kotae = ""
                Else
                    If a1 < 0 Then
                        kotae = "-#" + (Math.Abs(a1)).ToString + "/" + (b1).ToString + "#"
                    Else
                        kotae = "+#" + (Math.Abs(a1)).ToString + "/" + (b1).ToString + "#"
                    End If
                    If a1 = 0 Then kotae = ""
                End If
                monkotas(1) = monkotas(1) + kotae
                ' The vertical and horizontal cases replace the whole equation with an x= or y=
                ' form.
                If x3 = x5 Then monkotas(1) = "x=" + x3.ToString
                If x4 = x6 Then monkotas(1) = "y=" + x4.ToString
                sum = a1
                y2 = b1
            Loop Until yx < 10 And y2 < 10 And x4 <> 0 And x3 <> 0 And y2 = 1
            ' These offsets place the 500-pixel plot square at x 75..575 and y 98..598, with the
            ' origin at (325, 348) and one unit as 25 pixels.
            a3 = 25
            b3 = 28
            g4.FillRectangle(Brushes.White, 0, 0, 600, 600)
            ' These are the pixel rows of the line at x = -10 (left edge) and x = 10 (right edge),
            ' computed as origin row minus 25 times y. For y = 2x - 1 they give 873 and -127, far
            ' outside the square; the overshoot is hidden later.
            x2(5) = (10 * x0 * 25) / yx + 70 + b3 + (10 * 1 * 25) / 1 - (25 * sum) / y2
            x2(6) = (-10 * x0 * 25) / yx + 70 + b3 + (10 * 1 * 25) / 1 - (25 * sum) / y2
            g4.DrawLine(pen2b, 50 + a3, x2(5), 550 + a3, x2(6))

            '傾き２、座標２
            b3 = 28 : a3 = 25
            Do
                x4 = rnd.Next(2, 8)
                x5 = -1 * rnd.Next(2, 8)
                x6 = -1 * rnd.Next(2, 8)
                x7 = rnd.Next(0, 7) '座標
                a1 = x7 - x5
                b1 = (x6 - x4)
                If b1 < 0 Then
                    a1 = -1 * a1
                    b1 = -1 * b1
                End If
                um = 1
                For i = 1 To 100
                    If a1 Mod i = 0 And b1 Mod i = 0 Then
                        um = i
                    End If
                Next
                a1 = a1 / um
                b1 = b1 / um
                If b1 = 1 Then
                    monkotas(2) = (a1).ToString + "x"
                    If a1 = -1 Then monkotas(2) = "-x"
                    If a1 = 1 Then monkotas(2) = "x"
                Else
                    If a1 < 0 Then
                        monkotas(2) = "-#" + (Math.Abs(a1)).ToString + "/" + (b1).ToString + "#" + "x"
                    Else
                        monkotas(2) = "#" + (Math.Abs(a1)).ToString + "/" + (b1).ToString + "#" + "x"
                    End If
                End If
                monkotas(2) = "y" + "=" + monkotas(2)
                x8 = a1
                yx2 = b1
                a1 = (x5 * (x6 - x4) - (x7 - x5) * x4)
                b1 = (x6 - x4)
                If b1 < 0 Then
                    a1 = -1 * a1
                    b1 = -1 * b1
                End If
                um = 1
                For i = 1 To 20
                    If a1 Mod i = 0 And b1 Mod i = 0 Then
                        um = i
                    End If
                Next
                a1 = a1 / um
                b1 = b1 / um

                If b1 = 1 Then
                    If a1 < 0 Then
                        kotae2 = a1.ToString
                    Else
                        kotae2 = "+" + a1.ToString
                    End If
                    If a1 = 0 Then kotae2 = ""
                Else
                    If a1 < 0 Then
                        kotae2 = "-#" + (Math.Abs(a1)).ToString + "/" + (b1).ToString + "#"
                    Else
                        kotae2 = "+#" + (Math.Abs(a1)).ToString + "/" + (b1).ToString + "#"
                    End If
                    If a1 = 0 Then kotae2 = ""
                End If
                monkotas(2) = monkotas(2) + kotae2
                If x4 = x6 Then monkotas(2) = "x=" + x4.ToString
                If x5 = x7 Then monkotas(2) = "y=" + x5.ToString
                sum2 = a1
                y3 = b1
            Loop Until yx2 < 10 And y3 < 10 And x4 <> 0 And x5 <> 0 And y3 = 1
            x2(3) = (10 * x8 * 25) / yx2 + 70 + b3 + (10 * 1 * 25) / 1 - (25 * sum2) / y3
            x2(4) = (-10 * x8 * 25) / yx2 + 70 + b3 + (10 * 1 * 25) / 1 - (25 * sum2) / y3
            g4.DrawLine(pen2b, 50 + a3, x2(3), 550 + a3, x2(4))
            ' Whitening everything outside the plot square clips both lines. It must come after
            ' both DrawLine calls and before the grid, or the overshoot would show or the grid
            ' would be erased.
            g4.FillRectangle(Brushes.White, 0, 0, 600, 70 + b3 - 1)
            g4.FillRectangle(Brushes.White, 0, 0, 50 + a3 - 1, 600)
            g4.FillRectangle(Brushes.White, 550 + a3 + 1, 0, 600, 600)
            g4.FillRectangle(Brushes.White, 0, 570 + b3 + 1, 600, 600)

            '方眼
            For i = 0 To 20
                ' 21 dotted horizontal and 21 dotted vertical lines, 25 pixels apart, span -10..10
                ' on both axes.
                g4.DrawLine(penk, 50 + a3, 70 + i * 25 + b3, 550 + a3, 70 + i * 25 + b3)
                g4.DrawLine(penk, 50 + a3 + (i * 25), 70 + b3, 50 + i * 25 + a3, 570 + b3)
            Next
            ' Solid axes run through the origin row 320 + b3 and the origin column 300 + a3.
            g4.DrawLine(pen3b, 50 + a3, 320 + b3, 550 + a3, 320 + b3)

            g4.DrawLine(pen3b, 50 + a3 + 250, 70 + b3, 300 + a3, 570 + b3)
            ' Tick labels sit five units (125 pixels) from the origin, shifted so the text clears
            ' the axes.
            g4.DrawString("5", fntg, Brushes.Black, 280 + a3, 183 + b3)

            g4.DrawString("-5", fntg, Brushes.Black, 270 + a3, 433 + b3)
            g4.DrawString("5", fntg, Brushes.Black, 415 + a3, 324 + b3)
            g4.DrawString("-5", fntg, Brushes.Black, 161 + a3, 324 + b3)
            g4.DrawString("O", fntg, Brushes.Black, 280 + a3, 324 + b3)
            g4.DrawString("x", fntge, Brushes.Black, 553 + a3, 306 + b3)
            g4.DrawString("y", fntge, Brushes.Black, 293 + a3, 45 + b3)
            ' img4 is drawn onto g at (-20, 60), scaled to 550 by 550.
            g.DrawImage(img4, -20, 60, 550, 550)

            '交点
            huhen = False
            ' x = (c2 - c1)/(m1 - m2) with all fractions cleared. Because m1 > 0 > m2, the
            ' denominator y2*y3*(x0*yx2 - x8*yx) is positive and never zero. Example: y = 2x - 1
            ' and y = -x + 2 give 3/3, which reduces to 1.
            a1 = (yx * yx2 * ((sum2 * y2) - (sum * y3)))
            b1 = (y2 * y3 * ((x0 * yx2) - (x8 * yx)))
            If b1 < 0 Then
                a1 = -1 * a1
                b1 = -1 * b1
            End If
            um = 1
            For i = 1 To 100
                If a1 Mod i = 0 And b1 Mod i = 0 Then
                    um = i
                End If
            Next
            a1 = a1 / um
            b1 = b1 / um
            ' A second pass removes any common factor left when the first pass could only find a
            ' divisor capped at 100.
            um = 1
            For i = 1 To 100
                If a1 Mod i = 0 And b1 Mod i = 0 Then
                    um = i
                End If
            Next
            a1 = a1 / um
            b1 = b1 / um
            ' huhen becomes True only for a non-zero x that is not a whole number.
            If b1 = 1 Then
                monkotas(3) = (a1).ToString
            Else
                If a1 < 0 Then
                    monkotas(3) = "-#" + CStr(Math.Abs(a1)) + "/" + (b1).ToString + "#"
                Else
                    monkotas(3) = "#" + CStr(Math.Abs(a1)) + "/" + (b1).ToString + "#"
                End If
                huhen = True
                If a1 = 0 Then
                    monkotas(3) = "0"
                    huhen = False
                End If
            End If
            ' x5/x6 now hold the reduced x coordinate, and x6 is the denominator tested by the
            ' outer Loop Until.
            x5 = a1
            x6 = b1
            huhen3 = False
            ' y = (m1*c2 - m2*c1)/(m1 - m2) over the same denominator. For the example above, a1 =
            ' 4 - 1 = 3 and b1 = 3, so y = 1.
            a1 = (x0 * sum2 * y2 * yx2 - sum * x8 * yx * y3)
            b1 = (y2 * y3 * ((x0 * yx2) - (x8 * yx)))
            If b1 < 0 Then
                a1 = -1 * a1
                b1 = -1 * b1
            End If
            um = 1
            For i = 1 To 100
                If a1 Mod i = 0 And b1 Mod i = 0 Then
                    um = i
                End If
            Next
            a1 = a1 / um
            b1 = b1 / um
            um = 1
            For i = 1 To 100
                If a1 Mod i = 0 And b1 Mod i = 0 Then
                    um = i
                End If
            Next
            a1 = a1 / um
            b1 = b1 / um
            If b1 = 1 Then
                monkotas(4) = (a1).ToString
            Else
                If a1 < 0 Then
                    monkotas(4) = "-#" + CStr(Math.Abs(a1)) + "/" + (b1).ToString + "#"
                Else
                    monkotas(4) = "#" + CStr(Math.Abs(a1)) + "/" + (b1).ToString + "#"
                End If
                huhen3 = True
                If a1 = 0 Then
                    monkotas(4) = "0"
                    huhen3 = False
                End If
            End If
            ' Plain parentheses are used only when both coordinates are whole; otherwise Í and Ì
            ' enclose the pair.
            If huhen = False And huhen3 = False Then
                monkotas(5) = "交点" + "(" + monkotas(3) + "," + monkotas(4) + ")"
            Else
                monkotas(5) = "交点Í" + monkotas(3) + "," + monkotas(4) + "Ì"
            End If
            ' Update repaints the label at once, since the running loop gives the form no other
            ' chance to paint.
            Form139.Label1.Text = "処理中　お待ちください！"
            Form139.Label1.Update()
        Loop Until x6 < 10 And b1 < 10 And Not x6 = 1 And b1 = 1
        Form139.Close()
        penk.Dispose()
        ' The question text goes into mondai(1) and is drawn at the top through Gyou2. The answer,
        ' with both equations and the intersection, is added only when RadioButton5 is checked.
        bun1 = "2直線の式と交点の座標を求めなさい。"
        mondai(1) = bun1
        Gyou2(0, 0, bun1, 20)
        If RadioButton5.Checked Then Gyou2(30, 40, "式 " + monkotas(1) + "と" + monkotas(2) + " " + monkotas(5), 20)
        PictureBox1.Image = img
    End Sub
    Public Sub Mon9()
        syoki()
        Dim x2(), um, sum As Integer
        ReDim x2(6)
        Dim kotae, kotae2, bun1 As String
        Dim x3, x4, x5, x6, x7, x8, x0, yx, yx2, a1, b1, a3, b3, y2, y3, sum2 As Integer
        Dim huhen, huhen3 As Boolean
        Dim penk As New Pen(Color.Black, 1) '波線設定
        penk.DashStyle = Drawing2D.DashStyle.Dot
        moniti(1) = 4
        g3.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g4.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Form139.Show()
        ' Each outer pass regenerates and redraws both lines until the Loop Until at the end is
        ' met.
        Do
            Do
                x3 = rnd.Next(2, 8)
                x4 = rnd.Next(0, 8)
                x5 = -1 * rnd.Next(2, 8)   '座標
                x6 = -1 * rnd.Next(2, 8)
                a1 = x6 - x4
                b1 = (x5 - x3)
                If b1 < 0 Then
                    a1 = -1 * a1
                    b1 = -1 * b1
                End If
                um = 1
                For i = 1 To 100
                    If a1 Mod i = 0 And b1 Mod i = 0 Then
                        um = i
                    End If
                Next
                a1 = a1 / um
                b1 = b1 / um
                If b1 = 1 Then
                    monkotas(1) = (a1).ToString + "x"
                    If a1 = -1 Then monkotas(1) = "-x"
                    If a1 = 1 Then monkotas(1) = "x"
                Else
                    If a1 < 0 Then
                        monkotas(1) = "-#" + (Math.Abs(a1)).ToString + "/" + (b1).ToString + "#" + "x"
                    Else
                        monkotas(1) = "#" + (Math.Abs(a1)).ToString + "/" + (b1).ToString + "#" + "x"
                    End If
                End If
                monkotas(1) = "y" + "=" + monkotas(1)
                x0 = a1
                yx = b1
                a1 = (x4 * (x5 - x3) - (x6 - x4) * x3)
                b1 = (x5 - x3)
                If b1 < 0 Then
                    a1 = -1 * a1
                    b1 = -1 * b1
                End If
                um = 1
                For i = 1 To 20
                    If a1 Mod i = 0 And b1 Mod i = 0 Then
                        um = i
                    End If
                Next
                a1 = a1 / um
                b1 = b1 / um

                If b1 = 1 Then
                    If a1 < 0 Then
                        kotae = a1.ToString
                    Else
                        kotae = "+" + a1.ToString
                    End If
                    If a1 = 0 Then kotae = ""
                Else
                    If a1 < 0 Then
                        kotae = "-#" + (Math.Abs(a1)).ToString + "/" + (b1).ToString + "#"
                    Else
                        kotae = "+#" + (Math.Abs(a1)).ToString + "/" + (b1).ToString + "#"
                    End If
                    If a1 = 0 Then kotae = ""
                End If
                monkotas(1) = monkotas(1) + kotae
                If x3 = x5 Then monkotas(1) = "x=" + x3.ToString
                If x4 = x6 Then monkotas(1) = "y=" + x4.ToString
                sum = a1
                y2 = b1
            Loop Until yx < 10 And y2 < 10 And x4 <> 0 And x3 <> 0 And y2 = 1
            a3 = 25
            b3 = 28
            g4.FillRectangle(Brushes.White, 0, 0, 600, 600)
            ' The left and right edge rows use the same mapping, origin row 348 minus 25 pixels
            ' per unit of y.
            x2(5) = (10 * x0 * 25) / yx + 70 + b3 + (10 * 1 * 25) / 1 - (25 * sum) / y2
            x2(6) = (-10 * x0 * 25) / yx + 70 + b3 + (10 * 1 * 25) / 1 - (25 * sum) / y2
            g4.DrawLine(pen2b, 50 + a3, x2(5), 550 + a3, x2(6))

            '傾き２、座標２
            b3 = 28 : a3 = 25
            Do
                x4 = rnd.Next(2, 8)
                x5 = -1 * rnd.Next(2, 8)
                x6 = -1 * rnd.Next(2, 8)
                x7 = rnd.Next(0, 7) '座標
                a1 = x7 - x5
                b1 = (x6 - x4)
                If b1 < 0 Then
                    a1 = -1 * a1
                    b1 = -1 * b1
                End If
                um = 1
                For i = 1 To 100
                    If a1 Mod i = 0 And b1 Mod i = 0 Then
                        um = i
                    End If
                Next
                a1 = a1 / um
                b1 = b1 / um
                If b1 = 1 Then
                    monkotas(2) = (a1).ToString + "x"
                    If a1 = -1 Then monkotas(2) = "-x"
                    If a1 = 1 Then monkotas(2) = "x"
                Else
                    If a1 < 0 Then
                        monkotas(2) = "-#" + (Math.Abs(a1)).ToString + "/" + (b1).ToString + "#" + "x"
                    Else
                        monkotas(2) = "#" + (Math.Abs(a1)).ToString + "/" + (b1).ToString + "#" + "x"
                    End If
                End If
                monkotas(2) = "y" + "=" + monkotas(2)
                x8 = a1
                yx2 = b1
                a1 = (x5 * (x6 - x4) - (x7 - x5) * x4)
                b1 = (x6 - x4)
                If b1 < 0 Then
                    a1 = -1 * a1
                    b1 = -1 * b1
                End If
                um = 1
                ' Divisors up to 100 are tried here, where Mon8 stops at 20, so larger common
                ' factors reduce before the y3 = 1 test.
                For i = 1 To 100
                    If a1 Mod i = 0 And b1 Mod i = 0 Then
                        um = i
                    End If
                Next
                a1 = a1 / um
                b1 = b1 / um

                If b1 = 1 Then
                    If a1 < 0 Then
                        kotae2 = a1.ToString
                    Else
                        kotae2 = "+" + a1.ToString
                    End If
                    If a1 = 0 Then kotae2 = ""
                Else
                    If a1 < 0 Then
                        kotae2 = "-#" + (Math.Abs(a1)).ToString + "/" + (b1).ToString + "#"
                    Else
                        kotae2 = "+#" + (Math.Abs(a1)).ToString + "/" + (b1).ToString + "#"
                    End If
                    If a1 = 0 Then kotae2 = ""
                End If
                monkotas(2) = monkotas(2) + kotae2
                If x4 = x6 Then monkotas(2) = "x=" + x4.ToString
                If x5 = x7 Then monkotas(2) = "y=" + x5.ToString
                sum2 = a1
                y3 = b1
            Loop Until yx2 < 10 And y3 < 10 And x4 <> 0 And x5 <> 0 And y3 = 1
            x2(3) = (10 * x8 * 25) / yx2 + 70 + b3 + (10 * 1 * 25) / 1 - (25 * sum2) / y3
            x2(4) = (-10 * x8 * 25) / yx2 + 70 + b3 + (10 * 1 * 25) / 1 - (25 * sum2) / y3
            g4.DrawLine(pen2b, 50 + a3, x2(3), 550 + a3, x2(4))
            ' The four white bands cover the area outside x 75..575 and y 98..598, cutting both
            ' lines at the frame.
            g4.FillRectangle(Brushes.White, 0, 0, 600, 70 + b3 - 1)
            g4.FillRectangle(Brushes.White, 0, 0, 50 + a3 - 1, 600)
            g4.FillRectangle(Brushes.White, 550 + a3 + 1, 0, 600, 600)
            g4.FillRectangle(Brushes.White, 0, 570 + b3 + 1, 600, 600)

            '方眼
            For i = 0 To 20
                g4.DrawLine(penk, 50 + a3, 70 + i * 25 + b3, 550 + a3, 70 + i * 25 + b3)
                g4.DrawLine(penk, 50 + a3 + (i * 25), 70 + b3, 50 + i * 25 + a3, 570 + b3)
            Next
            g4.DrawLine(pen3b, 50 + a3, 320 + b3, 550 + a3, 320 + b3)

            g4.DrawLine(pen3b, 50 + a3 + 250, 70 + b3, 300 + a3, 570 + b3)
            g4.DrawString("5", fntg, Brushes.Black, 280 + a3, 183 + b3)

            g4.DrawString("-5", fntg, Brushes.Black, 270 + a3, 433 + b3)
            g4.DrawString("5", fntg, Brushes.Black, 415 + a3, 324 + b3)
            g4.DrawString("-5", fntg, Brushes.Black, 161 + a3, 324 + b3)
            g4.DrawString("O", fntg, Brushes.Black, 280 + a3, 324 + b3)
            g4.DrawString("x", fntge, Brushes.Black, 553 + a3, 306 + b3)
            g4.DrawString("y", fntge, Brushes.Black, 293 + a3, 45 + b3)
            g.DrawImage(img4, -20, 60, 550, 550)

            '交点
            huhen = False
            ' The same cleared-fraction formula as in Mon8 yields the x numerator and denominator
            ' of the intersection.
            a1 = (yx * yx2 * ((sum2 * y2) - (sum * y3)))
            b1 = (y2 * y3 * ((x0 * yx2) - (x8 * yx)))
            If b1 < 0 Then
                a1 = -1 * a1
                b1 = -1 * b1
            End If
            um = 1
            For i = 1 To 100
                If a1 Mod i = 0 And b1 Mod i = 0 Then
                    um = i
                End If
            Next
            a1 = a1 / um
            b1 = b1 / um
            um = 1
            For i = 1 To 100
                If a1 Mod i = 0 And b1 Mod i = 0 Then
                    um = i
                End If
            Next
            a1 = a1 / um
            b1 = b1 / um
            If b1 = 1 Then
                monkotas(3) = (a1).ToString
            Else
                If a1 < 0 Then
                    monkotas(3) = "-#" + CStr(Math.Abs(a1)) + "/" + (b1).ToString + "#"
                Else
                    monkotas(3) = "#" + CStr(Math.Abs(a1)) + "/" + (b1).ToString + "#"
                End If
                huhen = True
                If a1 = 0 Then
                    monkotas(3) = "0"
                    huhen = False
                End If
            End If
            ' x6, the x denominator, must come out as 1 for this problem to be accepted.
            x5 = a1
            x6 = b1
            huhen3 = False
            ' The y coordinate's denominator ends in b1, which the final test requires to be 2..9.
            a1 = (x0 * sum2 * y2 * yx2 - sum * x8 * yx * y3)
            b1 = (y2 * y3 * ((x0 * yx2) - (x8 * yx)))
            If b1 < 0 Then
                a1 = -1 * a1
                b1 = -1 * b1
            End If
            um = 1
            For i = 1 To 100
                If a1 Mod i = 0 And b1 Mod i = 0 Then
                    um = i
                End If
            Next
            a1 = a1 / um
            b1 = b1 / um
            um = 1
            For i = 1 To 100
                If a1 Mod i = 0 And b1 Mod i = 0 Then
                    um = i
                End If
            Next
            a1 = a1 / um
            b1 = b1 / um
            ' A whole y leaves huhen3 False; only a non-zero fraction sets it.
            If b1 = 1 Then
                monkotas(4) = (a1).ToString
            Else
                If a1 < 0 Then
                    monkotas(4) = "-#" + CStr(Math.Abs(a1)) + "/" + (b1).ToString + "#"
                Else
                    monkotas(4) = "#" + CStr(Math.Abs(a1)) + "/" + (b1).ToString + "#"
                End If
                huhen3 = True
                If a1 = 0 Then
                    monkotas(4) = "0"
                    huhen3 = False
                End If
            End If
            ' The delimiters switch to Í and Ì whenever either coordinate is a fraction, which
            ' here means y.
            If huhen = False And huhen3 = False Then
                monkotas(5) = "交点" + "(" + monkotas(3) + "," + monkotas(4) + ")"
            Else
                monkotas(5) = "交点Í" + monkotas(3) + "," + monkotas(4) + "Ì"
            End If
            Form139.Label1.Text = "処理中　お待ちください！"
            Form139.Label1.Update()
        Loop Until x6 < 10 And b1 < 10 And x6 = 1 And Not b1 = 1
        ' The wait form and the dotted pen are released only after an accepted problem.
        Form139.Close()
        penk.Dispose()
        bun1 = "2直線の式と交点の座標を求めなさい。"
        mondai(1) = bun1
        Gyou2(0, 0, bun1, 20)
        ' The answer line appears only when RadioButton5 is checked, and the finished img is shown
        ' in PictureBox1.
        If RadioButton5.Checked Then Gyou2(30, 40, "式 " + monkotas(1) + "と" + monkotas(2) + " " + monkotas(5), 20)
        PictureBox1.Image = img
    End Sub

End Class
