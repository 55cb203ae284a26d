' Draws the graphics for worksheet questions on graphs. Graphwrite and Graphwrite4 plot both
' branches of y = a1/x at 25 pixels per unit around (300+xx, 320+yy), onto pg and g4 respectively.
' Mon1 builds a two-question page on linear functions. It picks two random lines, each with slope
' ±(1..10)/(1..5) in lowest terms and a nonzero intercept from -5 to 5. It writes their equations
' into monkotas(1) and monkotas(2) and keeps the question texts in mondai. Question 1's line goes
' on g4, question 2 gets a blank grid on g2, and question 2's line is drawn on pg and shown only
' when RadioButton5 is checked.
Partial Public Class Form131
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each point sits at pixel (okx + 25·t, oky − 25·a1/t), with t from -11 to -0.1 on the left
    ''' branch and 0.1 to 11 on the right. For a1 = 6 and t = -2 the point is 50 px left of and 75
    ''' px below the origin, which is (-2, -3). Samples get denser near t = 0, where the curve bends
    ''' sharply.
    ''' </summary>
    Public Sub Graphwrite(ByVal xx As Integer, ByVal yy As Integer, ByVal a1 As Single)
        Dim okx As Integer = 300 + xx
        Dim oky As Integer = 320 + yy
        ' Point takes Integer coordinates, so fractional offsets such as -32.5 and the quotients
        ' involving a1 are converted to whole pixels.
        Dim p1 As Point = New Point(-275 + okx, oky - (a1 * 25 / -11))
        Dim p2 As Point = New Point(-250 + okx, oky - (a1 * 25 / -10))
        Dim p3 As Point = New Point(-225 + okx, oky - (a1 * 25 / -9))
        Dim p4 As Point = New Point(-200 + okx, oky - (a1 * 25 / -8))
        Dim p5 As Point = New Point(-175 + okx, oky - (a1 * 25 / -7))
        Dim p6 As Point = New Point(-150 + okx, oky - (a1 * 25 / -6))
        Dim p7 As Point = New Point(-125 + okx, oky - (a1 * 25 / -5))
        Dim p8 As Point = New Point(-100 + okx, oky - (a1 * 25 / -4))
        Dim p9 As Point = New Point(-75 + okx, oky - (a1 * 25 / -3))
        Dim p10 As Point = New Point(-50 + okx, oky - (a1 * 25 / -2))
        Dim p11 As Point = New Point(-40 + okx, oky - (a1 * 25 / -1.6))
        Dim p12 As Point = New Point(-32.5 + okx, oky - (a1 * 25 / -1.3))
        Dim p13 As Point = New Point(-25 + okx, oky - (a1 * 25 / -1))
        Dim p14 As Point = New Point(-20 + okx, oky - (a1 * 25 / -0.8))
        Dim p15 As Point = New Point(-15 + okx, oky - (a1 * 25 / -0.6))
        Dim p16 As Point = New Point(-10 + okx, oky - (a1 * 25 / -0.4))
        Dim p17 As Point = New Point(-5 + okx, oky - (a1 * 25 / -0.2))
        Dim p18 As Point = New Point(-2.5 + okx, oky - (a1 * 25 / -0.1))
        Dim pp1() As Point = {p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13, p14, p15, p16, p17, p18}
        Dim linegw As Pen = New Pen(Brushes.Black, 2)
        ' The left branch is smoothed with tension 0.5 and the right with 0.9, so the two halves
        ' are not drawn identically.
        pg.DrawCurve(linegw, pp1, 0.5)
        ' The right branch has 22 points, with extra samples at t = 3.6, 3.3, 2.6 and 2.3 that the
        ' left branch lacks.
        Dim p1g As Point = New Point(275 + okx, oky - (a1 * 25 / 11))
        Dim p2g As Point = New Point(250 + okx, oky - (a1 * 25 / 10))
        Dim p3g As Point = New Point(225 + okx, oky - (a1 * 25 / 9))
        Dim p4g As Point = New Point(200 + okx, oky - (a1 * 25 / 8))
        Dim p5g As Point = New Point(175 + okx, oky - (a1 * 25 / 7))
        Dim p6g As Point = New Point(150 + okx, oky - (a1 * 25 / 6))
        Dim p7g As Point = New Point(125 + okx, oky - (a1 * 25 / 5))
        Dim p8g As Point = New Point(100 + okx, oky - (a1 * 25 / 4))
        Dim p9g As Point = New Point(90 + okx, oky - (a1 * 25 / 3.6))
        Dim p10g As Point = New Point(82.5 + okx, oky - (a1 * 25 / 3.3))
        Dim p11g As Point = New Point(75 + okx, oky - (a1 * 25 / 3))
        Dim p12g As Point = New Point(65 + okx, oky - (a1 * 25 / 2.6))
        Dim p13g As Point = New Point(57.49999999999999 + okx, oky - (a1 * 25 / 2.3))
        Dim p14g As Point = New Point(50 + okx, oky - (a1 * 25 / 2))
        Dim p15g As Point = New Point(40 + okx, oky - (a1 * 25 / 1.6))
        Dim p16g As Point = New Point(32.5 + okx, oky - (a1 * 25 / 1.3))
        Dim p17g As Point = New Point(25 + okx, oky - (a1 * 25 / 1))
        Dim p18g As Point = New Point(20 + okx, oky - (a1 * 25 / 0.8))
        Dim p19g As Point = New Point(15 + okx, oky - (a1 * 25 / 0.6))
        Dim p20g As Point = New Point(10 + okx, oky - (a1 * 25 / 0.4))
        Dim p21g As Point = New Point(5 + okx, oky - (a1 * 25 / 0.2))
        Dim p22g As Point = New Point(2.5 + okx, oky - (a1 * 25 / 0.1))
        Dim pp1g() As Point = {p1g, p2g, p3g, p4g, p5g, p6g, p7g, p8g, p9g, p10g, p11g, p12g, p13g, p14g, p15g, p16g, p17g, p18g, p19g, p20g, p21g, p22g}
        pg.DrawCurve(linegw, pp1g, 0.9)
        ' Near t = ±0.1 the points lie up to 250·a1 pixels from the origin. These white rectangles
        ' blank everything right of 553+xx, above 70+yy, below 573+yy and left of xx+49, leaving
        ' only the plotting square.
        pg.FillRectangle(Brushes.White, 550 + xx + 3, 0, 600, 600)
        pg.FillRectangle(Brushes.White, 0, 0, 600, 70 + yy)
        pg.FillRectangle(Brushes.White, 0, 570 + yy + 3, 600, 600)
        pg.FillRectangle(Brushes.White, 0, 0, xx + 49, 600)
    End Sub
    ''' <summary>
    ''' Produces the same plot as Graphwrite point for point, but onto g4 instead of pg.
    ''' </summary>
    Public Sub Graphwrite4(ByVal xx As Integer, ByVal yy As Integer, ByVal a1 As Single)
        Dim okx As Integer = 300 + xx
        Dim oky As Integer = 320 + yy
        Dim p1 As Point = New Point(-275 + okx, oky - (a1 * 25 / -11))
        Dim p2 As Point = New Point(-250 + okx, oky - (a1 * 25 / -10))
        Dim p3 As Point = New Point(-225 + okx, oky - (a1 * 25 / -9))
        Dim p4 As Point = New Point(-200 + okx, oky - (a1 * 25 / -8))
        Dim p5 As Point = New Point(-175 + okx, oky - (a1 * 25 / -7))
        Dim p6 As Point = New Point(-150 + okx, oky - (a1 * 25 / -6))
        Dim p7 As Point = New Point(-125 + okx, oky - (a1 * 25 / -5))
        Dim p8 As Point = New Point(-100 + okx, oky - (a1 * 25 / -4))
        Dim p9 As Point = New Point(-75 + okx, oky - (a1 * 25 / -3))
        Dim p10 As Point = New Point(-50 + okx, oky - (a1 * 25 / -2))
        Dim p11 As Point = New Point(-40 + okx, oky - (a1 * 25 / -1.6))
        Dim p12 As Point = New Point(-32.5 + okx, oky - (a1 * 25 / -1.3))
        Dim p13 As Point = New Point(-25 + okx, oky - (a1 * 25 / -1))
        Dim p14 As Point = New Point(-20 + okx, oky - (a1 * 25 / -0.8))
        Dim p15 As Point = New Point(-15 + okx, oky - (a1 * 25 / -0.6))
        Dim p16 As Point = New Point(-10 + okx, oky - (a1 * 25 / -0.4))
        Dim p17 As Point = New Point(-5 + okx, oky - (a1 * 25 / -0.2))
        Dim p18 As Point = New Point(-2.5 + okx, oky - (a1 * 25 / -0.1))
        Dim pp1() As Point = {p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13, p14, p15, p16, p17, p18}
        Dim linegw As Pen = New Pen(Brushes.Black, 2)
        g4.DrawCurve(linegw, pp1, 0.5)
        Dim p1g As Point = New Point(275 + okx, oky - (a1 * 25 / 11))
        Dim p2g As Point = New Point(250 + okx, oky - (a1 * 25 / 10))
        Dim p3g As Point = New Point(225 + okx, oky - (a1 * 25 / 9))
        Dim p4g As Point = New Point(200 + okx, oky - (a1 * 25 / 8))
        Dim p5g As Point = New Point(175 + okx, oky - (a1 * 25 / 7))
        Dim p6g As Point = New Point(150 + okx, oky - (a1 * 25 / 6))
        Dim p7g As Point = New Point(125 + okx, oky - (a1 * 25 / 5))
        Dim p8g As Point = New Point(100 + okx, oky - (a1 * 25 / 4))
        Dim p9g As Point = New Point(90 + okx, oky - (a1 * 25 / 3.6))
        Dim p10g As Point = New Point(82.5 + okx, oky - (a1 * 25 / 3.3))
        Dim p11g As Point = New Point(75 + okx, oky - (a1 * 25 / 3))
        Dim p12g As Point = New Point(65 + okx, oky - (a1 * 25 / 2.6))
        Dim p13g As Point = New Point(57.49999999999999 + okx, oky - (a1 * 25 / 2.3))
        Dim p14g As Point = New Point(50 + okx, oky - (a1 * 25 / 2))
        Dim p15g As Point = New Point(40 + okx, oky - (a1 * 25 / 1.6))
        Dim p16g As Point = New Point(32.5 + okx, oky - (a1 * 25 / 1.3))
        Dim p17g As Point = New Point(25 + okx, oky - (a1 * 25 / 1))
        Dim p18g As Point = New Point(20 + okx, oky - (a1 * 25 / 0.8))
        Dim p19g As Point = New Point(15 + okx, oky - (a1 * 25 / 0.6))
        Dim p20g As Point = New Point(10 + okx, oky - (a1 * 25 / 0.4))
        Dim p21g As Point = New Point(5 + okx, oky - (a1 * 25 / 0.2))
        Dim p22g As Point = New Point(2.5 + okx, oky - (a1 * 25 / 0.1))
        Dim pp1g() As Point = {p1g, p2g, p3g, p4g, p5g, p6g, p7g, p8g, p9g, p10g, p11g, p12g, p13g, p14g, p15g, p16g, p17g, p18g, p19g, p20g, p21g, p22g}
        g4.DrawCurve(linegw, pp1g, 0.9)
        g4.FillRectangle(Brushes.White, 550 + xx + 3, 0, 600, 600)
        g4.FillRectangle(Brushes.White, 0, 0, 600, 70 + yy)
        g4.FillRectangle(Brushes.White, 0, 570 + yy + 3, 600, 600)
        g4.FillRectangle(Brushes.White, 0, 0, xx + 49, 600)
    End Sub
    ''' <summary>
    ''' Button12 is visible only while RadioButton6 is checked, and Mon1 calls this first so each
    ''' new page resets it.
    ''' </summary>
    Public Sub syoki()
        Button12.Hide()
        If RadioButton6.Checked = True Then
            Button12.Show()
        End If
    End Sub

    Public Sub Mon1()
        syoki()

        Dim d, d1, i2, j2, k, kousuu, hi As Integer
        Dim mo(6) As Integer
        Dim ab3 As String
        Dim pen4b As New Pen(Color.Black, 1)
        pen4b.DashStyle = Drawing2D.DashStyle.Dot
        moniti(1) = 1
        ' Form132 prints a non-empty monkotas(3) under question 2's answer, and only Mon2 fills it.
        monkotas(3) = ""
        ' The three surfaces are cleared before any drawing, so nothing from an earlier page shows
        ' through.
        g3.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Do
            ' i2 is the slope numerator (1 to 10) and j2 the denominator (1 to 5), since
            ' Random.Next excludes its upper bound.
            i2 = rnd.Next(1, 11)
            j2 = rnd.Next(1, 6)
        Loop Until i2 * 4 * k / j2 < 100
        ' Half the time the numerator is negated, giving a falling line.
        If rnd.Next(0, 2) < 1 Then
            i2 = i2
        Else
            i2 = -1 * i2
        End If
        hi = i2
        kousuu = j2
        ' The intercept is 1 to 5 with a random sign, so it is never 0 and every equation ends in
        ' a signed constant.
        d1 = rnd.Next(1, 6)
        If rnd.Next(0, 2) < 1 Then
            d1 = d1
        Else
            d1 = -1 * d1
        End If
        ' The largest x from 1 to 16 that divides both is their greatest common divisor, because
        ' the denominator is at most 5. VB's Mod gives 0 for negative multiples such as -6 Mod 3,
        ' so the sign does not matter. For i2 = -6 and j2 = 4 the divisor is 2.
        d = 1
        Dim x As Integer
        For x = 1 To 16
            If (hi) Mod x = 0 And (kousuu) Mod x = 0 Then
                d = x
            End If
        Next
        ' The division is exact after the gcd, so -6/4 becomes hi = -3 and kousuu = 2. i2 and j2
        ' keep their unreduced values, and the pixel positions below use them, which gives the
        ' same slope.
        hi = hi / d
        kousuu = kousuu / d
        ' The fraction uses Math.Abs(hi), so the sign is kept separately and placed before the
        ' "#".
        If Not hi < 0 Then
            ab3 = ""
        Else
            ab3 = "-"
        End If
        ' The slope is written as "#num/den#x", for example "y=-#3/2#x". A whole slope is written
        ' without a denominator, "y=3x", and ±1 over 1 as plain "y=x" or "y=-x".
        monkotas(1) = "y=" & ab3 & "#" & Math.Abs(hi).ToString & "/" & kousuu.ToString & "#x"
        If kousuu = 1 Then monkotas(1) = "y=" & hi.ToString & "x"
        If kousuu = 1 And hi = 1 Then
            monkotas(1) = "y=x"
        End If
        If kousuu = 1 And hi = -1 Then
            monkotas(1) = "y=-x"
        End If
        ' A negative d1 brings its own minus sign from ToString, while a positive one needs "+"
        ' added. For example, the result is "y=-#3/2#x-4" or "y=2x+3".
        If d1 < 0 Then
            monkotas(1) = monkotas(1) & d1.ToString
        Else
            monkotas(1) = monkotas(1) & "+" & d1.ToString
        End If
        Dim ax, ay As Integer
        ' These offsets shift the 500×500 grid 25 px right and 28 px down. The origin lands at
        ' (325, 348), and x = ±10 falls on the grid's left and right edges at 75 and 575.
        ax = 25
        ay = 14 * 2
        g4.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' mo(5) and mo(6) are the pixel heights at x = -10 and x = 10, computed as 348 −
        ' 25·(slope·x + d1). With i2 = -3, j2 = 2 and d1 = -4, mo(5) = 348 − 375 + 100 = 73 and
        ' mo(6) = 823, far below the grid.
        mo(5) = 10 * i2 * 25 / j2 + 70 + ay + 250 - 25 * d1
        mo(6) = -10 * i2 * 25 / j2 + 70 + ay + 250 - 25 * d1
        ' The line spans the whole x range before masking, so a steep line that leaves the square
        ' is cut at the top and bottom edges by the following rectangles.
        g4.DrawLine(pen2b, 50 + ax, mo(5), 550 + ax, mo(6))
        ' Each mask stops one pixel short of the grid border (97, 74, 576, 599 against 98, 75,
        ' 575, 598), so the border lines drawn next stay intact.
        g4.FillRectangle(Brushes.White, 0, 0, 600, 70 + ay - 1)
        g4.FillRectangle(Brushes.White, 0, 0, 50 + ax - 1, 600)
        g4.FillRectangle(Brushes.White, 550 + ax + 1, 0, 600, 600)
        g4.FillRectangle(Brushes.White, 0, 570 + ay + 1, 600, 600)
        ' The loop draws 21 dotted lines each way at 25 px steps to form the grid. d can be reused
        ' as the counter because the reduction by the gcd is already done.
        For d = 0 To 20
            g4.DrawLine(pen4b, 50 + ax, 70 + d * 25 + ay, 550 + ax, 70 + d * 25 + ay)
            g4.DrawLine(pen4b, 50 + ax + d * 25, 70 + ay, 50 + d * 25 + ax, 570 + ay)
        Next
        ' The solid axes pass through the origin, horizontally at y = 348 and vertically at x =
        ' 325.
        g4.DrawLine(pen3b, 50 + ax, 320 + ay, 550 + ax, 320 + ay)
        g4.DrawLine(pen3b, 50 + ax + 250, 70 + ay, 300 + ax, 570 + ay)
        ' The labels mark ±5 on each axis, 125 px from the origin, along with the origin itself,
        ' offset so the text sits beside the tick.
        g4.DrawString("5", fntg, Brushes.Black, 280 + ax, 183 + ay)
        g4.DrawString("-5", fntg, Brushes.Black, 270 + ax, 433 + ay)
        g4.DrawString("5", fntg, Brushes.Black, 415 + ax, 324 + ay)
        g4.DrawString("-5", fntg, Brushes.Black, 161 + ax, 324 + ay)
        g4.DrawString("O", fntg, Brushes.Black, 280 + ax, 324 + ay)
        g4.DrawString("x", fntge, Brushes.Black, 553 + ax, 306 + ay)
        g4.DrawString("y", fntge, Brushes.Black, 293 + ax, 45 + ay)
        ' img4 is drawn shrunk to 280×280 in the top-left of g, the slot for question 1's graph.
        g.DrawImage(img4, 0, 10, 280, 280)

        ' The text means "Give the equation of the line."
        Dim mon1a As String = "　直線の式を答えなさい。"
        mondai(1) = mon1a
        Gyou2(0, 0, "１．", 5)
        Gyou2(20, 0, mon1a, 20)
        ' RadioButton5 selects the answer view. It prints question 1's equation here and later
        ' shows question 2's drawn line.
        If RadioButton5.Checked Then
            Gyou2(320, 60, monkotas(1), 20)
        End If

        ' g2 gets the same grid and axes with no line, giving an empty graph for question 2 that
        ' is placed at (0, 310).
        ax = 25
        ay = 14 * 2
        For d = 0 To 20
            g2.DrawLine(pen4b, 50 + ax, 70 + d * 25 + ay, 550 + ax, 70 + d * 25 + ay)
            g2.DrawLine(pen4b, 50 + ax + d * 25, 70 + ay, 50 + d * 25 + ax, 570 + ay)
        Next
        g2.DrawLine(pen3b, 50 + ax, 320 + ay, 550 + ax, 320 + ay)
        g2.DrawLine(pen3b, 50 + ax + 250, 70 + ay, 300 + ax, 570 + ay)
        g2.DrawString("5", fntg, Brushes.Black, 280 + ax, 183 + ay)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + ax, 433 + ay)
        g2.DrawString("5", fntg, Brushes.Black, 415 + ax, 324 + ay)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + ax, 324 + ay)
        g2.DrawString("O", fntg, Brushes.Black, 280 + ax, 324 + ay)
        g2.DrawString("x", fntge, Brushes.Black, 553 + ax, 306 + ay)
        g2.DrawString("y", fntge, Brushes.Black, 293 + ax, 45 + ay)

        g.DrawImage(img2, 0, 310, 280, 280)
        ' Question 2 repeats the random slope, intercept and equation steps independently and
        ' writes its equation to monkotas(2).
        Do
            i2 = rnd.Next(1, 11)
            j2 = rnd.Next(1, 6)
        Loop Until i2 * 4 * k / j2 < 100
        If rnd.Next(0, 2) < 1 Then
            i2 = i2
        Else
            i2 = -1 * i2
        End If
        hi = i2
        kousuu = j2
        d1 = rnd.Next(1, 6)
        If rnd.Next(0, 2) < 1 Then
            d1 = d1
        Else
            d1 = -1 * d1
        End If
        d = 1
        For x = 1 To 16
            If (hi) Mod x = 0 And (kousuu) Mod x = 0 Then
                d = x
            End If
        Next
        hi = hi / d
        kousuu = kousuu / d
        If Not hi < 0 Then
            ab3 = ""
        Else
            ab3 = "-"
        End If
        monkotas(2) = "y=" & ab3 & "#" & Math.Abs(hi).ToString & "/" & kousuu.ToString & "#x"
        If kousuu = 1 Then monkotas(2) = "y=" & hi.ToString & "x"
        If kousuu = 1 And hi = 1 Then
            monkotas(2) = "y=x"
        End If
        If kousuu = 1 And hi = -1 Then
            monkotas(2) = "y=-x"
        End If
        If d1 < 0 Then
            monkotas(2) = monkotas(2) & d1.ToString
        Else
            monkotas(2) = monkotas(2) & "+" & d1.ToString
        End If
        ax = 25
        ay = 14 * 2
        ' The line for question 2 is drawn on pg in the same order as question 1: clear, line,
        ' mask, then grid.
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        mo(5) = 10 * i2 * 25 / j2 + 70 + ay + 250 - 25 * d1
        mo(6) = -10 * i2 * 25 / j2 + 70 + ay + 250 - 25 * d1
        pg.DrawLine(pen2b, 50 + ax, mo(5), 550 + ax, mo(6))
        pg.FillRectangle(Brushes.White, 0, 0, 600, 70 + ay - 1)
        pg.FillRectangle(Brushes.White, 0, 0, 50 + ax - 1, 600)
        pg.FillRectangle(Brushes.White, 550 + ax + 1, 0, 600, 600)
        pg.FillRectangle(Brushes.White, 0, 570 + ay + 1, 600, 600)
        For d = 0 To 20
            pg.DrawLine(pen4b, 50 + ax, 70 + d * 25 + ay, 550 + ax, 70 + d * 25 + ay)
            pg.DrawLine(pen4b, 50 + ax + d * 25, 70 + ay, 50 + d * 25 + ax, 570 + ay)
        Next
        pg.DrawLine(pen3b, 50 + ax, 320 + ay, 550 + ax, 320 + ay)
        pg.DrawLine(pen3b, 50 + ax + 250, 70 + ay, 300 + ax, 570 + ay)
        pg.DrawString("5", fntg, Brushes.Black, 280 + ax, 183 + ay)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + ax, 433 + ay)
        pg.DrawString("5", fntg, Brushes.Black, 415 + ax, 324 + ay)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + ax, 324 + ay)
        pg.DrawString("O", fntg, Brushes.Black, 280 + ax, 324 + ay)
        pg.DrawString("x", fntge, Brushes.Black, 553 + ax, 306 + ay)
        pg.DrawString("y", fntge, Brushes.Black, 293 + ax, 45 + ay)

        ' pic is drawn only in the answer view, beside the blank grid at (300, 310).
        If RadioButton5.Checked Then
            g.DrawImage(pic, 300, 310, 280, 280)
        End If

        ' monkotas(2) must be built before this line because the question text embeds it: "Draw
        ' the graph of the function …".
        Dim mon2a As String = "　関数" & monkotas(2) & "のグラフを書きなさい。"
        mondai(2) = mon2a
        Gyou2(0, 290, "２．", 5)
        Gyou2(20, 290, mon2a, 20)

        ' The page composed on img is given to the picture box, and pen4b, which this method
        ' created, is disposed.
        PictureBox1.Image = img
        pen4b.Dispose()
    End Sub

End Class
