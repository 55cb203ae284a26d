' Generates random "two lines and their intersection" exercises on the form. Each method picks two
' lattice points per line and turns them into a reduced slope and intercept. It draws both lines
' on a 20-by-20 unit grid through g4, copies img4 onto g, and solves for the intersection as
' reduced fractions. The results go into shared form state: equation and answer text in
' monkotas(1) to monkotas(5), the question in mondai(1), and the picture in img, which is shown in
' PictureBox1. Option Strict Off lets the Double results of "/" be stored in Integer variables,
' which rounds them.
Option Strict Off

Partial Public Class Form131
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a problem in which both lines have integer y-intercepts and the intersection has a
    ''' fractional y-coordinate. The worked answer is drawn only when RadioButton5 is checked.
    ''' </summary>
    Public Sub Mon10()
        syoki()
        Dim xx As Integer
        Dim dx As Integer
        Dim xx2 As Integer
        Dim dx2 As Integer
        Dim xx3 As Integer
        Dim dx3 As Integer
        Dim xx4 As Integer
        Dim dx4 As Integer
        ' Only indices 3 to 6 are used. Each pair holds one line's pixel y at the grid's left edge
        ' (x = -10) and right edge (x = 10).
        Dim ystk(6) As Integer
        Dim asi1 As String
        Dim asi2 As String
        Dim asi3 As String
        ' a and b are pixel offsets of the graph (25 and 28). They are unrelated to a0 to b1,
        ' which hold fractions.
        Dim a As Integer
        Dim b As Integer
        Dim a0 As Integer
        Dim b0 As Integer
        Dim a1 As Integer
        Dim b1 As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim e0 As Integer
        Dim f0 As Integer
        Dim e1 As Integer
        Dim f1 As Integer
        ' Set only when the x (ixy) or y (iixy) coordinate of the intersection is a nonzero
        ' non-integer fraction; they choose the bracket style of the answer.
        Dim ixy As Boolean
        Dim iixy As Boolean
        Dim kyori As Integer
        Dim pen As New Drawing.Pen(Color.Black, 1)     '新しいペンを作成する
        pen.DashStyle = Drawing2D.DashStyle.Dot

        moniti(1) = 4
        ' All five surfaces are whitened so nothing from the previous problem remains.
        g3.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g4.FillRectangle(Brushes.White, 0, 0, 600, 600)

        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)

        ' Regenerates both lines until the intersection's denominators pass the test at the bottom
        ' of the loop.
        Do
            Do
                ' Next's upper bound is exclusive, so the first point has x in 2..7 and y in 0..7,
                ' and the second point has x and y in -7..-2. Because xx2 < xx, d is always
                ' negative here, so the sign swap below makes the slope positive.
                xx = rnd.Next(2, 8)
                dx = rnd.Next(0, 8)
                xx2 = -1 * rnd.Next(2, 8)
                dx2 = -1 * rnd.Next(2, 8)
                c = dx2 - dx
                d = xx2 - xx
                ' The denominator is kept positive so the sign lives only in the numerator, which
                ' the formatting below relies on.
                If d < 0 Then
                    c = -1 * c
                    d = -1 * d
                End If
                ' Takes the largest i up to 100 dividing both. With |c| ≤ 15 and |d| ≤ 14 this is
                ' their gcd. Example: points (4,3) and (-2,-3) give 6/6, kyori 6, slope 1/1.
                kyori = 1 : For i = 1 To 100
                    If c Mod i = 0 And d Mod i = 0 Then kyori = i
                Next : c = c / kyori : d = d / kyori
                ' A slope of ±1 prints as "x" or "-x". Fractions are written "#num/den#x" with the
                ' sign outside the # marks.
                If d = 1 Then
                    monkotas(1) = c.ToString & "x"
                    If c = -1 Then monkotas(1) = "-x"
                    If c = 1 Then monkotas(1) = "x"
                Else
                    If c < 0 Then
                        monkotas(1) = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#x"
                    Else
                        monkotas(1) = "#" & Math.Abs(c).ToString & "/" & d.ToString & "#x"
                    End If
                End If
                monkotas(1) = "y=" & monkotas(1)

                ' The slope is saved before c and d are reused for the intercept.
                a0 = c : b0 = d
                ' Intercept = dx - slope·xx over the common denominator xx2 - xx. Example
                ' (4,3),(-2,-3): c = 3·(-6) - (-6)·4 = 6 and d = -6, which become -6/6 and then
                ' -1, giving "y=x-1".
                c = dx * (xx2 - xx) - (dx2 - dx) * xx
                d = xx2 - xx
                If d < 0 Then
                    c = -1 * c
                    d = -1 * d
                End If
                ' A bound of 20 suffices because the denominator is at most 14. If c is 0, every i
                ' divides it, so kyori becomes d and the result is 0/1, which is printed as
                ' nothing.
                kyori = 1 : For i = 1 To 20
                    If c Mod i = 0 And d Mod i = 0 Then kyori = i
                Next : c = c / kyori : d = d / kyori
                ' The constant term carries its own sign so it can be appended directly to the
                ' slope term.
                If d = 1 Then
                    If c < 0 Then
                        asi1 = c.ToString
                    Else
                        asi1 = "+" & c.ToString
                    End If
                    If c = 0 Then
                        asi1 = ""
                    End If
                Else
                    If c < 0 Then
                        asi1 = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#"
                    Else
                        asi1 = "+#" & Math.Abs(c).ToString & "/" & d.ToString & "#"
                    End If
                    If c = 0 Then
                        asi1 = ""
                    End If
                End If
                monkotas(1) = monkotas(1) & asi1
                If xx = xx2 Then monkotas(1) = "x=" & xx.ToString
                If dx = dx2 Then monkotas(1) = "y=" & dx.ToString
                ' The loop accepts only a slope denominator below 10 and an integer intercept (f0
                ' = 1); dx <> 0 keeps the first point off the x-axis.
                e0 = c : f0 = d
            Loop Until b0 < 10 And f0 < 10 And dx <> 0 And xx <> 0 And f0 = 1

            ' The origin is at pixel (325, 348) and one unit is 25 pixels; y grows upward, so
            ' pixel y = 348 - 25·y.
            a = 25 : b = 28
            ' g4 is cleared on every outer pass so lines from rejected attempts do not pile up.
            g4.FillRectangle(Brushes.White, 0, 0, 600, 600)
            ' For y = x - 1: ystk(5) = 250 + 348 + 25 = 623 (y = -11 at x = -10), and ystk(6) =
            ' -250 + 348 + 25 = 123 (y = 9 at x = 10).
            ystk(5) = (10 * a0 * 25) / b0 + 70 + b + 250 - (25 * e0) / f0
            ystk(6) = (-10 * a0 * 25) / b0 + 70 + b + 250 - (25 * e0) / f0
            ' The line spans the full width; wherever it leaves the square vertically, it is
            ' masked further down.
            g4.DrawLine(pen2b, 50 + a, ystk(5), 550 + a, ystk(6))

            b = 28 : a = 25
            Do
                xx3 = rnd.Next(2, 8)
                dx3 = -1 * rnd.Next(2, 8)
                xx4 = -1 * rnd.Next(2, 8)
                dx4 = rnd.Next(0, 7)
                c = dx4 - dx3
                d = xx4 - xx3
                If d < 0 Then
                    c = -1 * c
                    d = -1 * d
                End If
                kyori = 1 : For i = 1 To 100
                    If c Mod i = 0 And d Mod i = 0 Then kyori = i
                Next : c = c / kyori : d = d / kyori
                If d = 1 Then
                    monkotas(2) = c.ToString & "x"
                    If c = -1 Then monkotas(2) = "-x"
                    If c = 1 Then monkotas(2) = "x"
                Else
                    If c < 0 Then
                        monkotas(2) = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#x"
                    Else
                        monkotas(2) = "#" & Math.Abs(c).ToString & "/" & d.ToString & "#x"
                    End If
                End If
                monkotas(2) = "y=" & monkotas(2)
                a1 = c : b1 = d
                c = dx3 * (xx4 - xx3) - (dx4 - dx3) * xx3
                d = xx4 - xx3
                If d < 0 Then
                    c = -1 * c
                    d = -1 * d
                End If
                kyori = 1 : For i = 1 To 100
                    If c Mod i = 0 And d Mod i = 0 Then kyori = i
                Next : c = c / kyori : d = d / kyori
                If d = 1 Then
                    If c < 0 Then
                        asi2 = c.ToString
                    Else
                        asi2 = "+" & c.ToString
                    End If
                    If c = 0 Then
                        asi2 = ""
                    End If
                Else
                    If c < 0 Then
                        asi2 = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#"
                    Else
                        asi2 = "+#" & Math.Abs(c).ToString & "/" & d.ToString & "#"
                    End If
                    If c = 0 Then
                        asi2 = ""
                    End If
                End If
                monkotas(2) = monkotas(2) & asi2
                If xx3 = xx4 Then monkotas(2) = "x=" & xx3.ToString
                If dx3 = dx4 Then monkotas(2) = "y=" & dx3.ToString

                e1 = c : f1 = d

            Loop Until b1 < 10 And f1 < 10 And xx3 <> 0 And dx3 <> 0 And f1 = 1

            ystk(3) = (10 * a1 * 25) / b1 + 70 + b + 250 - (25 * e1) / f1
            ystk(4) = (-10 * a1 * 25) / b1 + 70 + b + 250 - (25 * e1) / f1
            g4.DrawLine(pen2b, 50 + a, ystk(3), 550 + a, ystk(4))


            ' These four fills whiten the margins above, left of, right of and below the 500-pixel
            ' plot square, trimming both lines to it.
            g4.FillRectangle(Brushes.White, 0, 0, 600, 70 + b - 1)
            g4.FillRectangle(Brushes.White, 0, 0, 50 + a - 1, 600)
            g4.FillRectangle(Brushes.White, 550 + a + 1, 0, 600, 600)
            g4.FillRectangle(Brushes.White, 0, 570 + b + 1, 600, 600)
            ' There are 21 dotted lines each way, one per unit from -10 to 10.
            For i = 0 To 20
                g4.DrawLine(pen, 50 + a, 70 + (i * 25) + b, 550 + a, 70 + (i * 25) + b)
                g4.DrawLine(pen, 50 + a + (i * 25), 70 + b, 50 + (i * 25) + a, 570 + b)
            Next
            ' The axes cross at the origin pixel (325, 348).
            g4.DrawLine(pen3b, 50 + a, 320 + b, 550 + a, 320 + b)
            g4.DrawLine(pen3b, 50 + a + 250, 70 + b, 300 + a, 570 + b)
            ' The ±5 labels sit 125 pixels, five units, from the origin.
            g4.DrawString("5", fntg, Brushes.Black, 280 + a, 183 + b)
            g4.DrawString("-5", fntg, Brushes.Black, 270 + a, 433 + b)
            g4.DrawString("5", fntg, Brushes.Black, 415 + a, 324 + b)
            g4.DrawString("-5", fntg, Brushes.Black, 161 + a, 324 + b)
            g4.DrawString("O", fntg, Brushes.Black, 280 + a, 324 + b)
            g4.DrawString("x", fntge, Brushes.Black, 553 + a, 306 + b)
            g4.DrawString("y", fntge, Brushes.Black, 293 + a, 45 + b)
            ' img4 is drawn onto g at (-20, 60) and scaled to 550 by 550.
            g.DrawImage(img4, -20, 60, 550, 550)

            ' x = (k1 - k0)/(m0 - m1) with m = a/b and k = e/f; over a common denominator this is
            ' b0·b1·(e1·f0 - e0·f1) / (f0·f1·(a0·b1 - a1·b0)). Example: y=x-1 and y=-x+1 give c =
            ' 2, d = 2, so x = 1.
            ixy = False
            c = b0 * b1 * (e1 * f0 - e0 * f1)
            d = f0 * f1 * (a0 * b1 - a1 * b0)
            If d < 0 Then
                c = -1 * c
                d = -1 * d
            End If
            ' The products can exceed 100, so one scan may remove only part of a shared factor and
            ' a second scan takes the rest. Example: if 200 divides both, the first pass divides
            ' by 100 and the second by 2.
            kyori = 1 : For i = 1 To 100
                If c Mod i = 0 And d Mod i = 0 Then kyori = i
            Next : c = c / kyori : d = d / kyori
            kyori = 1 : For i = 1 To 100
                If c Mod i = 0 And d Mod i = 0 Then kyori = i
            Next : c = c / kyori : d = d / kyori
            If d = 1 Then
                monkotas(3) = c.ToString
            Else
                If c < 0 Then
                    monkotas(3) = "-#" & Math.Abs(c) & "/" & d.ToString & "#"
                Else
                    monkotas(3) = "#" & Math.Abs(c) & "/" & d.ToString & "#"
                End If
                ixy = True
                If c = 0 Then
                    monkotas(3) = "0" : ixy = False
                End If
            End If
            ' x is kept in e/f because c and d are reused for y and the loop test needs x's
            ' denominator.
            e = c : f = d
            iixy = False
            ' y = (m0·k1 - m1·k0)/(m0 - m1) over the same denominator. Example: c = 1·1·1·1 -
            ' (-1)·(-1)·1·1 = 0 and d = 2, reducing to 0/1, so y = 0.
            c = a0 * e1 * f0 * b1 - e0 * a1 * b0 * f1
            d = f0 * f1 * (a0 * b1 - a1 * b0)
            If d < 0 Then
                c = -1 * c
                d = -1 * d
            End If
            kyori = 1 : For i = 1 To 100
                If c Mod i = 0 And d Mod i = 0 Then kyori = i
            Next : c = c / kyori : d = d / kyori
            kyori = 1 : For i = 1 To 100
                If c Mod i = 0 And d Mod i = 0 Then kyori = i
            Next : c = c / kyori : d = d / kyori
            If d = 1 Then
                monkotas(4) = c.ToString
            Else
                If c < 0 Then
                    monkotas(4) = "-#" & Math.Abs(c) & "/" & d.ToString & "#"
                Else
                    monkotas(4) = "#" & Math.Abs(c) & "/" & d.ToString & "#"
                End If
                iixy = True
                If c = 0 Then
                    monkotas(4) = "0" : iixy = False
                End If
            End If
            ' Plain parentheses are used when both coordinates are integers; "Í" and "Ì" are used
            ' when either is a fraction. The loop then exits only if x's denominator f is below 10
            ' and y's d is below 10 but not 1. The point (1,0) from the example is therefore
            ' retried.
            If ixy = False And iixy = False Then
                monkotas(5) = "交点(" & monkotas(3) & "," & monkotas(4) & ")"
            Else
                monkotas(5) = "交点Í" & monkotas(3) & "," & monkotas(4) & "Ì"
            End If
        Loop Until f < 10 And d < 10 And Not (d = 1)

        ' The question is saved in mondai(1) and drawn at the top through Gyou2.
        asi3 = "2直線の式と交点の座標を求めなさい。"
        mondai(1) = asi3
        Gyou2(0, 0, asi3, 20)
        ' The dotted pen is disposed only after the final grid has been drawn.
        pen.Dispose()
        ' The answer line joins both equations and the intersection and is placed at (30, 40).
        If RadioButton5.Checked = True Then
            Gyou2(30, 40, "式 " & monkotas(1) & "と" & monkotas(2) & " " & monkotas(5), 20)
        End If
        ' img is assigned last so the picture box shows the finished drawing.
        PictureBox1.Image = img
    End Sub

    '2直線の交点の座標を求める
    Public Sub Mon11()
        ' Mon11 follows the same steps as Mon10, but its line loops drop the f0 = 1 and f1 = 1
        ' tests, so intercepts may be fractions. The fractional-y test on the intersection still
        ' applies.
        syoki()
        Dim xx As Integer
        Dim dx As Integer
        Dim xx2 As Integer
        Dim dx2 As Integer
        Dim xx3 As Integer
        Dim dx3 As Integer
        Dim xx4 As Integer
        Dim dx4 As Integer
        Dim ystk(6) As Integer
        Dim asi1 As String
        Dim asi2 As String
        Dim asi3 As String
        Dim a As Integer
        Dim b As Integer
        Dim a0 As Integer
        Dim b0 As Integer
        Dim a1 As Integer
        Dim b1 As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim e0 As Integer
        Dim f0 As Integer
        Dim e1 As Integer
        Dim f1 As Integer
        Dim ixy As Boolean
        Dim iixy As Boolean
        Dim kyori As Integer
        Dim pen As New Drawing.Pen(Color.Black, 1)     '新しいペンを作成する
        pen.DashStyle = Drawing2D.DashStyle.Dot

        moniti(1) = 4
        g3.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g4.FillRectangle(Brushes.White, 0, 0, 600, 600)

        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)

        ' Repeats until the intersection's x denominator is below 10 and its y is a fraction with
        ' a denominator below 10.
        Do
            Do
                xx = rnd.Next(2, 8)
                dx = rnd.Next(0, 8)
                xx2 = -1 * rnd.Next(2, 8)
                dx2 = -1 * rnd.Next(2, 8)
                c = dx2 - dx
                d = xx2 - xx
                If d < 0 Then
                    c = -1 * c
                    d = -1 * d
                End If
                kyori = 1 : For i = 1 To 100
                    If c Mod i = 0 And d Mod i = 0 Then kyori = i
                Next : c = c / kyori : d = d / kyori
                If d = 1 Then
                    monkotas(1) = c.ToString & "x"
                    If c = -1 Then monkotas(1) = "-x"
                    If c = 1 Then monkotas(1) = "x"
                Else
                    If c < 0 Then
                        monkotas(1) = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#x"
                    Else
                        monkotas(1) = "#" & Math.Abs(c).ToString & "/" & d.ToString & "#x"
                    End If
                End If
                monkotas(1) = "y=" & monkotas(1)

                a0 = c : b0 = d
                ' Example with a fractional intercept: (3,1) and (-3,-4) give slope 5/6. Then c =
                ' 1·(-6) - (-5)·3 = 9 and d = -6, which become -9/6 and then -3/2, printed
                ' "-#3/2#". Mon11 accepts this; Mon10 would reject it.
                c = dx * (xx2 - xx) - (dx2 - dx) * xx
                d = xx2 - xx
                If d < 0 Then
                    c = -1 * c
                    d = -1 * d
                End If
                kyori = 1 : For i = 1 To 20
                    If c Mod i = 0 And d Mod i = 0 Then kyori = i
                Next : c = c / kyori : d = d / kyori
                If d = 1 Then
                    If c < 0 Then
                        asi1 = c.ToString
                    Else
                        asi1 = "+" & c.ToString
                    End If
                    If c = 0 Then
                        asi1 = ""
                    End If
                Else
                    If c < 0 Then
                        asi1 = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#"
                    Else
                        asi1 = "+#" & Math.Abs(c).ToString & "/" & d.ToString & "#"
                    End If
                    If c = 0 Then
                        asi1 = ""
                    End If
                End If
                monkotas(1) = monkotas(1) & asi1
                If xx = xx2 Then monkotas(1) = "x=" & xx.ToString
                If dx = dx2 Then monkotas(1) = "y=" & dx.ToString
                ' Only the denominators must stay below 10 here, so an intercept such as 3/2 is
                ' kept.
                e0 = c : f0 = d
            Loop Until b0 < 10 And f0 < 10 And dx <> 0 And xx <> 0

            a = 25 : b = 28
            g4.FillRectangle(Brushes.White, 0, 0, 600, 600)
            ' With a fractional intercept the pixel value can end in .5. Conversion to Integer
            ' rounds halves to the even neighbour: slope 1 with intercept -1/2 gives 610.5, stored
            ' as 610.
            ystk(5) = (10 * a0 * 25) / b0 + 70 + b + 250 - (25 * e0) / f0
            ystk(6) = (-10 * a0 * 25) / b0 + 70 + b + 250 - (25 * e0) / f0
            g4.DrawLine(pen2b, 50 + a, ystk(5), 550 + a, ystk(6))

            b = 28 : a = 25
            Do
                xx3 = rnd.Next(2, 8)
                dx3 = -1 * rnd.Next(2, 8)
                xx4 = -1 * rnd.Next(2, 8)
                dx4 = rnd.Next(0, 7)
                c = dx4 - dx3
                d = xx4 - xx3
                If d < 0 Then
                    c = -1 * c
                    d = -1 * d
                End If
                kyori = 1 : For i = 1 To 100
                    If c Mod i = 0 And d Mod i = 0 Then kyori = i
                Next : c = c / kyori : d = d / kyori
                If d = 1 Then
                    monkotas(2) = c.ToString & "x"
                    If c = -1 Then monkotas(2) = "-x"
                    If c = 1 Then monkotas(2) = "x"
                Else
                    If c < 0 Then
                        monkotas(2) = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#x"
                    Else
                        monkotas(2) = "#" & Math.Abs(c).ToString & "/" & d.ToString & "#x"
                    End If
                End If
                monkotas(2) = "y=" & monkotas(2)
                a1 = c : b1 = d
                c = dx3 * (xx4 - xx3) - (dx4 - dx3) * xx3
                d = xx4 - xx3
                If d < 0 Then
                    c = -1 * c
                    d = -1 * d
                End If
                kyori = 1 : For i = 1 To 100
                    If c Mod i = 0 And d Mod i = 0 Then kyori = i
                Next : c = c / kyori : d = d / kyori
                If d = 1 Then
                    If c < 0 Then
                        asi2 = c.ToString
                    Else
                        asi2 = "+" & c.ToString
                    End If
                    If c = 0 Then
                        asi2 = ""
                    End If
                Else
                    If c < 0 Then
                        asi2 = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#"
                    Else
                        asi2 = "+#" & Math.Abs(c).ToString & "/" & d.ToString & "#"
                    End If
                    If c = 0 Then
                        asi2 = ""
                    End If
                End If
                monkotas(2) = monkotas(2) & asi2
                If xx3 = xx4 Then monkotas(2) = "x=" & xx3.ToString
                If dx3 = dx4 Then monkotas(2) = "y=" & dx3.ToString

                ' e1/f1 may now be a fraction such as 5/2, which feeds the intersection formulas
                ' and the pixel mapping below.
                e1 = c : f1 = d

            Loop Until b1 < 10 And f1 < 10 And xx3 <> 0 And dx3 <> 0

            ystk(3) = (10 * a1 * 25) / b1 + 70 + b + 250 - (25 * e1) / f1
            ystk(4) = (-10 * a1 * 25) / b1 + 70 + b + 250 - (25 * e1) / f1
            g4.DrawLine(pen2b, 50 + a, ystk(3), 550 + a, ystk(4))


            ' Margins are whitened so the lines end at the edges of the square.
            g4.FillRectangle(Brushes.White, 0, 0, 600, 70 + b - 1)
            g4.FillRectangle(Brushes.White, 0, 0, 50 + a - 1, 600)
            g4.FillRectangle(Brushes.White, 550 + a + 1, 0, 600, 600)
            g4.FillRectangle(Brushes.White, 0, 570 + b + 1, 600, 600)
            For i = 0 To 20
                g4.DrawLine(pen, 50 + a, 70 + (i * 25) + b, 550 + a, 70 + (i * 25) + b)
                g4.DrawLine(pen, 50 + a + (i * 25), 70 + b, 50 + (i * 25) + a, 570 + b)
            Next
            g4.DrawLine(pen3b, 50 + a, 320 + b, 550 + a, 320 + b)
            g4.DrawLine(pen3b, 50 + a + 250, 70 + b, 300 + a, 570 + b)
            g4.DrawString("5", fntg, Brushes.Black, 280 + a, 183 + b)
            g4.DrawString("-5", fntg, Brushes.Black, 270 + a, 433 + b)
            g4.DrawString("5", fntg, Brushes.Black, 415 + a, 324 + b)
            g4.DrawString("-5", fntg, Brushes.Black, 161 + a, 324 + b)
            g4.DrawString("O", fntg, Brushes.Black, 280 + a, 324 + b)
            g4.DrawString("x", fntge, Brushes.Black, 553 + a, 306 + b)
            g4.DrawString("y", fntge, Brushes.Black, 293 + a, 45 + b)
            g.DrawImage(img4, -20, 60, 550, 550)

            ixy = False
            ' Fractional intercepts enter through f0 and f1 in both the numerator and the
            ' denominator, so products grow larger than in Mon10.
            c = b0 * b1 * (e1 * f0 - e0 * f1)
            d = f0 * f1 * (a0 * b1 - a1 * b0)
            If d < 0 Then
                c = -1 * c
                d = -1 * d
            End If
            ' Because of those larger products, the double scan matters more here for reaching
            ' small denominators.
            kyori = 1 : For i = 1 To 100
                If c Mod i = 0 And d Mod i = 0 Then kyori = i
            Next : c = c / kyori : d = d / kyori
            kyori = 1 : For i = 1 To 100
                If c Mod i = 0 And d Mod i = 0 Then kyori = i
            Next : c = c / kyori : d = d / kyori
            If d = 1 Then
                monkotas(3) = c.ToString
            Else
                If c < 0 Then
                    monkotas(3) = "-#" & Math.Abs(c) & "/" & d.ToString & "#"
                Else
                    monkotas(3) = "#" & Math.Abs(c) & "/" & d.ToString & "#"
                End If
                ixy = True
                If c = 0 Then
                    monkotas(3) = "0" : ixy = False
                End If
            End If
            e = c : f = d
            iixy = False
            ' y uses the same combined fraction as Mon10, with f0 and f1 no longer 1.
            c = a0 * e1 * f0 * b1 - e0 * a1 * b0 * f1
            d = f0 * f1 * (a0 * b1 - a1 * b0)
            If d < 0 Then
                c = -1 * c
                d = -1 * d
            End If
            kyori = 1 : For i = 1 To 100
                If c Mod i = 0 And d Mod i = 0 Then kyori = i
            Next : c = c / kyori : d = d / kyori
            kyori = 1 : For i = 1 To 100
                If c Mod i = 0 And d Mod i = 0 Then kyori = i
            Next : c = c / kyori : d = d / kyori
            If d = 1 Then
                monkotas(4) = c.ToString
            Else
                If c < 0 Then
                    monkotas(4) = "-#" & Math.Abs(c) & "/" & d.ToString & "#"
                Else
                    monkotas(4) = "#" & Math.Abs(c) & "/" & d.ToString & "#"
                End If
                iixy = True
                If c = 0 Then
                    monkotas(4) = "0" : iixy = False
                End If
            End If
            ' The answer text uses the same bracket choice as Mon10.
            If ixy = False And iixy = False Then
                monkotas(5) = "交点(" & monkotas(3) & "," & monkotas(4) & ")"
            Else
                monkotas(5) = "交点Í" & monkotas(3) & "," & monkotas(4) & "Ì"
            End If
        Loop Until f < 10 And d < 10 And Not (d = 1)

        ' The question text and its storage in mondai(1) are shared with Mon10.
        asi3 = "2直線の式と交点の座標を求めなさい。"
        mondai(1) = asi3
        Gyou2(0, 0, asi3, 20)
        pen.Dispose()
        ' The answer is again drawn only when RadioButton5 is checked.
        If RadioButton5.Checked = True Then
            Gyou2(30, 40, "式 " & monkotas(1) & "と" & monkotas(2) & " " & monkotas(5), 20)
        End If
        ' The picture box is refreshed with the finished img.
        PictureBox1.Image = img
    End Sub


End Class
