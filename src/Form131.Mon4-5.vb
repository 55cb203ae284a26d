' Builds two-question coordinate-plane worksheets: Mon4 for reading and plotting integer points,
' and Mon5 for inverse proportion y = a/x. Each method draws the same dotted 21-by-21 grid, with
' bold axes, tick labels and axis letters, onto several Graphics surfaces. It then scales images
' through g: img4 at the top left for question 1, img2 (an empty grid) at the bottom left for
' question 2, and pic at the bottom right only when RadioButton5 is checked. Random data is
' generated once per question, strings built from it go into monkotas and question texts into
' mondai(1) and mondai(2). syoki runs first and PictureBox1.Image is assigned last.
Imports System.Drawing.Drawing2D
Partial Public Class Form131
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Question 1 shows five plotted points A–E for the reader to name. Question 2 lists five other
    ''' points to plot on an empty grid, with a plotted key. Both point sets follow the same rules:
    ''' coordinates from -9 to 9, pairwise spacing enforced by rejection loops, and E on an axis.
    ''' </summary>
    Public Sub Mon4()

        syoki()

        Dim i As Integer

        ' Only indices 1 to 5 are used; index 1 is A and index 5 is E.
        Dim x(6) As Integer, y(6) As Integer
        ' b is Integer, so each Math.Sqrt result is rounded on assignment, and the spacing tests
        ' below compare rounded distances.
        Dim b(5) As Integer

        Dim s As String
        Dim penge As New Pen(Color.Black, 1)
        penge.DashStyle = DashStyle.Dot

        moniti(1) = 2

        g3.FillRectangle(Brushes.White, 0, 0, 600, 600)  'グラフ描画(背景の白)
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)  'グラフ描画(背景の白)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)  'グラフ描画(背景の白)

        ' rnd.Next(0, 19) returns 0 to 18, so 9 minus it gives -9 to 9, which stays inside the
        ' drawn -10 to 10 grid.
        x(1) = 9 - rnd.Next(0, 19)
        y(1) = 9 - rnd.Next(0, 19)

        ' Redraws B until its rounded distance from A exceeds 3. Distance √12 ≈ 3.46 rounds to 3
        ' and is rejected, while √13 ≈ 3.61 rounds to 4 and is kept. So the kept squared distance
        ' is at least 13, for example A(0,0) with B(3,2).
        Do
            x(2) = 9 - rnd.Next(0, 19)
            y(2) = 9 - rnd.Next(0, 19)
            b(1) = Math.Sqrt((x(2) - x(1)) * (x(2) - x(1)) + (y(2) - y(1)) * (y(2) - y(1)))
        Loop While b(1) <= 3

        ' C must clear both A and B. Both distances are recomputed on every try, so b(1) from the
        ' previous loop is overwritten.
        Do
            x(3) = 9 - rnd.Next(0, 19)
            y(3) = 9 - rnd.Next(0, 19)
            b(1) = Math.Sqrt((x(3) - x(1)) * (x(3) - x(1)) + (y(3) - y(1)) * (y(3) - y(1)))
            b(2) = Math.Sqrt((x(2) - x(3)) * (x(2) - x(3)) + (y(2) - y(3)) * (y(2) - y(3)))
        Loop While b(2) <= 3 Or b(1) <= 3

        ' D is tested against A, B and C with the same rounded-distance rule.
        Do
            x(4) = 9 - rnd.Next(0, 19)
            y(4) = 9 - rnd.Next(0, 19)
            b(1) = Math.Sqrt((x(4) - x(1)) * (x(4) - x(1)) + (y(4) - y(1)) * (y(4) - y(1)))
            b(2) = Math.Sqrt((x(2) - x(4)) * (x(2) - x(4)) + (y(2) - y(4)) * (y(2) - y(4)))
            b(3) = Math.Sqrt((x(4) - x(3)) * (x(4) - x(3)) + (y(4) - y(3)) * (y(4) - y(3)))
        Loop While b(2) <= 3 Or b(1) <= 3 Or b(3) <= 3

        ' With even odds E lies on the x-axis (y = 0) or the y-axis (x = 0). The origin is
        ' possible if it is far enough from A–D.
        Do
            If rnd.Next(0, 2) < 1 Then
                x(5) = 9 - rnd.Next(0, 19)
                y(5) = 0
            Else
                x(5) = 0
                y(5) = 9 - rnd.Next(0, 19)
            End If

            b(1) = Math.Sqrt((x(5) - x(1)) * (x(5) - x(1)) + (y(5) - y(1)) * (y(5) - y(1)))
            b(2) = Math.Sqrt((x(2) - x(5)) * (x(2) - x(5)) + (y(2) - y(5)) * (y(2) - y(5)))
            b(3) = Math.Sqrt((x(5) - x(3)) * (x(5) - x(3)) + (y(5) - y(3)) * (y(5) - y(3)))
            b(4) = Math.Sqrt((x(4) - x(5)) * (x(4) - x(5)) + (y(4) - y(5)) * (y(4) - y(5)))
        Loop While b(2) <= 3 Or b(1) <= 3 Or b(3) <= 3 Or b(4) <= 3

        ' Answer strings such as "A(-3,7)", one per point, written next to the picture when
        ' RadioButton5 is checked.
        monkotas(1) = "A(" + x(1).ToString + "," + y(1).ToString + ")"
        monkotas(2) = "B(" + x(2).ToString + "," + y(2).ToString + ")"
        monkotas(3) = "C(" + x(3).ToString + "," + y(3).ToString + ")"
        monkotas(4) = "D(" + x(4).ToString + "," + y(4).ToString + ")"
        monkotas(5) = "E(" + x(5).ToString + "," + y(5).ToString + ")"

        ' A grid value (x, y) maps to pixel (325 + 25x, 348 - 25y) with these offsets. For
        ' example, (4, -3) lands at (425, 423).
        Dim offsetx As Integer, offsety As Integer
        offsetx = 25
        offsety = 28

        ' Clears the whole surface, then the four bands outside the grid rectangle from (75, 98)
        ' to (575, 598).
        g4.FillRectangle(Brushes.White, 0, 0, 600, 600)  'グラフ描画(背景の白)
        g4.FillRectangle(Brushes.White, 0, 0, 600, 70 + offsety - 1)  '上
        g4.FillRectangle(Brushes.White, 0, 0, 50 + offsetx - 1, 600)  '左
        g4.FillRectangle(Brushes.White, 550 + offsetx + 1, 0, 600, 600)  '右
        g4.FillRectangle(Brushes.White, 0, 570 + offsety + 1, 600, 600) '下

        ' 21 lines each way, spaced 25 px, give 20 cells covering -10 to 10 on both axes.
        For i = 0 To 20

            g4.DrawLine(penge, 50 + offsetx, 70 + i * 25 + offsety, 50 + 500 + offsetx, 70 + i * 25 + offsety)  '横線
            g4.DrawLine(penge, 50 + offsetx + i * 25, 70 + offsety, 50 + i * 25 + offsetx, 570 + offsety)  '縦線

        Next
        ' Bold axes through pixel column 325 and row 348, the grid centre, which is value 0.
        g4.DrawLine(pen3b, 50 + offsetx, 320 + offsety, 50 + 500 + offsetx, 320 + offsety)  '横中心線
        g4.DrawLine(pen3b, 50 + offsetx + 250, 70 + offsety, 50 + 250 + offsetx, 570 + offsety)  '縦中心線

        ' Tick labels sit beside grid value 5 or -5, 125 px from the axes, and "O" marks the
        ' origin.
        g4.DrawString("5", fntg, Brushes.Black, 280 + offsetx, 183 + offsety) '目盛り
        g4.DrawString("-5", fntg, Brushes.Black, 270 + offsetx, 433 + offsety) '目盛り
        g4.DrawString("5", fntg, Brushes.Black, 415 + offsetx, 324 + offsety) '目盛り
        g4.DrawString("-5", fntg, Brushes.Black, 161 + offsetx, 324 + offsety) '目盛り
        g4.DrawString("O", fntg, Brushes.Black, 280 + offsetx, 324 + offsety) '目盛り

        g4.DrawString("x", fntge, Brushes.Black, 553 + offsetx, 306 + offsety) 'x軸
        g4.DrawString("y", fntge, Brushes.Black, 293 + offsetx, 45 + offsety) 'y軸

        ' Each 8×8 dot is shifted by -4 so it is centred on the mapped pixel. The letter is drawn
        ' 10 px left and 30 px above it.
        g4.FillEllipse(Brushes.Black, 50 + offsetx + 250 + 25 * x(1) - 4, 70 + offsety + 250 - y(1) * 25 - 4, 8, 8) '点
        g4.DrawString("A", fnt, Brushes.Black, 50 + offsetx + 250 + 25 * x(1) - 10, 70 + offsety + 250 - y(1) * 25 - 30) '点

        g4.FillEllipse(Brushes.Black, 50 + offsetx + 250 + 25 * x(2) - 4, 70 + offsety + 250 - y(2) * 25 - 4, 8, 8) '点
        g4.DrawString("B", fnt, Brushes.Black, 50 + offsetx + 250 + 25 * x(2) - 10, 70 + offsety + 250 - y(2) * 25 - 30) '点


        g4.FillEllipse(Brushes.Black, 50 + offsetx + 250 + 25 * x(3) - 4, 70 + offsety + 250 - y(3) * 25 - 4, 8, 8) '点
        g4.DrawString("C", fnt, Brushes.Black, 50 + offsetx + 250 + 25 * x(3) - 10, 70 + offsety + 250 - y(3) * 25 - 30) '点

        g4.FillEllipse(Brushes.Black, 50 + offsetx + 250 + 25 * x(4) - 4, 70 + offsety + 250 - y(4) * 25 - 4, 8, 8) '点
        g4.DrawString("D", fnt, Brushes.Black, 50 + offsetx + 250 + 25 * x(4) - 10, 70 + offsety + 250 - y(4) * 25 - 30) '点

        g4.FillEllipse(Brushes.Black, 50 + offsetx + 250 + 25 * x(5) - 4, 70 + offsety + 250 - y(5) * 25 - 4, 8, 8) '点
        g4.DrawString("E", fnt, Brushes.Black, 50 + offsetx + 250 + 25 * x(5) - 10, 70 + offsety + 250 - y(5) * 25 - 30) '点


        ' Scales the 600-pixel surface down to 280×280 in the upper half of the page.
        g.DrawImage(img4, 0, 10, 280, 280)

        ' Question 1 text: "Give the coordinates of points A–E."
        s = "　点A～Eの座標を答えなさい。"
        mondai(1) = s
        Gyou2(0, 0, "１．", 5)

        Gyou2(20, 0, s, 20)
        ' The coordinate strings appear beside the picture only when RadioButton5 is checked.
        If RadioButton5.Checked = True Then

            Gyou2(320, 60, monkotas(1), 20)
            Gyou2(320, 100, monkotas(2), 20)
            Gyou2(320, 140, monkotas(3), 20)
            Gyou2(320, 180, monkotas(4), 20)
            Gyou2(320, 220, monkotas(5), 20)

        End If


        '答え
        offsetx = 25
        ' Same offsets as before, so the empty grid lines up with the one above.
        offsety = 28

        ' g2 gets grid, axes and labels but no points; this is the empty grid on which question 2
        ' is answered.
        For i = 0 To 20

            g2.DrawLine(penge, 50 + offsetx, 70 + i * 25 + offsety, 50 + 500 + offsetx, 70 + i * 25 + offsety)  '横線
            g2.DrawLine(penge, 50 + offsetx + i * 25, 70 + offsety, 50 + i * 25 + offsetx, 570 + offsety)  '縦線

        Next
        g2.DrawLine(pen3b, 50 + offsetx, 320 + offsety, 50 + 500 + offsetx, 320 + offsety)  '横中心線
        g2.DrawLine(pen3b, 50 + offsetx + 250, 70 + offsety, 50 + 250 + offsetx, 570 + offsety)  '縦中心線

        g2.DrawString("5", fntg, Brushes.Black, 280 + offsetx, 183 + offsety) '目盛り
        g2.DrawString("-5", fntg, Brushes.Black, 270 + offsetx, 433 + offsety) '目盛り
        g2.DrawString("5", fntg, Brushes.Black, 415 + offsetx, 324 + offsety) '目盛り
        g2.DrawString("-5", fntg, Brushes.Black, 161 + offsetx, 324 + offsety) '目盛り
        g2.DrawString("O", fntg, Brushes.Black, 280 + offsetx, 324 + offsety) '目盛り

        g2.DrawString("x", fntge, Brushes.Black, 553 + offsetx, 306 + offsety) 'x軸
        g2.DrawString("y", fntge, Brushes.Black, 293 + offsetx, 45 + offsety) 'y軸

        ' Placed 310 px down, under the question 1 picture.
        g.DrawImage(img2, 0, 310, 280, 280)

        offsetx = 25
        offsety = 28

        '答え
        x(1) = 9 - rnd.Next(0, 19)
        y(1) = 9 - rnd.Next(0, 19)

        ' A second independent point set, generated under the same spacing and axis rules,
        ' replaces the first in x and y. The first set survives only in monkotas(1) to
        ' monkotas(5).
        Do
            x(2) = 9 - rnd.Next(0, 19)
            y(2) = 9 - rnd.Next(0, 19)
            b(1) = Math.Sqrt((x(2) - x(1)) * (x(2) - x(1)) + (y(2) - y(1)) * (y(2) - y(1)))
        Loop While b(1) <= 3

        Do
            x(3) = 9 - rnd.Next(0, 19)
            y(3) = 9 - rnd.Next(0, 19)
            b(1) = Math.Sqrt((x(3) - x(1)) * (x(3) - x(1)) + (y(3) - y(1)) * (y(3) - y(1)))
            b(2) = Math.Sqrt((x(2) - x(3)) * (x(2) - x(3)) + (y(2) - y(3)) * (y(2) - y(3)))
        Loop While b(2) <= 3 Or b(1) <= 3

        Do
            x(4) = 9 - rnd.Next(0, 19)
            y(4) = 9 - rnd.Next(0, 19)
            b(1) = Math.Sqrt((x(4) - x(1)) * (x(4) - x(1)) + (y(4) - y(1)) * (y(4) - y(1)))
            b(2) = Math.Sqrt((x(2) - x(4)) * (x(2) - x(4)) + (y(2) - y(4)) * (y(2) - y(4)))
            b(3) = Math.Sqrt((x(4) - x(3)) * (x(4) - x(3)) + (y(4) - y(3)) * (y(4) - y(3)))
        Loop While b(2) <= 3 Or b(1) <= 3 Or b(3) <= 3

        Do
            If rnd.Next(0, 2) < 1 Then
                x(5) = 9 - rnd.Next(0, 19)
                y(5) = 0
            Else
                x(5) = 0
                y(5) = 9 - rnd.Next(0, 19)
            End If

            b(1) = Math.Sqrt((x(5) - x(1)) * (x(5) - x(1)) + (y(5) - y(1)) * (y(5) - y(1)))
            b(2) = Math.Sqrt((x(2) - x(5)) * (x(2) - x(5)) + (y(2) - y(5)) * (y(2) - y(5)))
            b(3) = Math.Sqrt((x(5) - x(3)) * (x(5) - x(3)) + (y(5) - y(3)) * (y(5) - y(3)))
            b(4) = Math.Sqrt((x(4) - x(5)) * (x(4) - x(5)) + (y(4) - y(5)) * (y(4) - y(5)))
        Loop While b(2) <= 3 Or b(1) <= 3 Or b(3) <= 3 Or b(4) <= 3

        ' Question 2 coordinates go into slots 6 to 10, so they do not overwrite question 1's
        ' strings.
        monkotas(6) = "A(" + x(1).ToString + "," + y(1).ToString + ")"
        monkotas(7) = "B(" + x(2).ToString + "," + y(2).ToString + ")"
        monkotas(8) = "C(" + x(3).ToString + "," + y(3).ToString + ")"
        monkotas(9) = "D(" + x(4).ToString + "," + y(4).ToString + ")"
        monkotas(10) = "E(" + x(5).ToString + "," + y(5).ToString + ")"

        ' pg repeats the full drawing with the new points, giving the plotted key for question 2.
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)  'グラフ描画(背景の白)
        pg.FillRectangle(Brushes.White, 0, 0, 600, 70 + offsety - 1)  '上
        pg.FillRectangle(Brushes.White, 0, 0, 50 + offsetx - 1, 600)  '左
        pg.FillRectangle(Brushes.White, 550 + offsetx + 1, 0, 600, 600)  '右
        pg.FillRectangle(Brushes.White, 0, 570 + offsety + 1, 600, 600) '下

        For i = 0 To 20

            pg.DrawLine(penge, 50 + offsetx, 70 + i * 25 + offsety, 50 + 500 + offsetx, 70 + i * 25 + offsety)  '横線
            pg.DrawLine(penge, 50 + offsetx + i * 25, 70 + offsety, 50 + i * 25 + offsetx, 570 + offsety)  '縦線

        Next
        pg.DrawLine(pen3b, 50 + offsetx, 320 + offsety, 50 + 500 + offsetx, 320 + offsety)  '横中心線
        pg.DrawLine(pen3b, 50 + offsetx + 250, 70 + offsety, 50 + 250 + offsetx, 570 + offsety)  '縦中心線

        pg.DrawString("5", fntg, Brushes.Black, 280 + offsetx, 183 + offsety) '目盛り
        pg.DrawString("-5", fntg, Brushes.Black, 270 + offsetx, 433 + offsety) '目盛り
        pg.DrawString("5", fntg, Brushes.Black, 415 + offsetx, 324 + offsety) '目盛り
        pg.DrawString("-5", fntg, Brushes.Black, 161 + offsetx, 324 + offsety) '目盛り
        pg.DrawString("O", fntg, Brushes.Black, 280 + offsetx, 324 + offsety) '目盛り

        pg.DrawString("x", fntge, Brushes.Black, 553 + offsetx, 306 + offsety) 'x軸
        pg.DrawString("y", fntge, Brushes.Black, 293 + offsetx, 45 + offsety) 'y軸

        pg.FillEllipse(Brushes.Black, 50 + offsetx + 250 + 25 * x(1) - 4, 70 + offsety + 250 - y(1) * 25 - 4, 8, 8) '点
        pg.DrawString("A", fnt, Brushes.Black, 50 + offsetx + 250 + 25 * x(1) - 10, 70 + offsety + 250 - y(1) * 25 - 30) '点


        pg.FillEllipse(Brushes.Black, 50 + offsetx + 250 + 25 * x(2) - 4, 70 + offsety + 250 - y(2) * 25 - 4, 8, 8) '点
        pg.DrawString("B", fnt, Brushes.Black, 50 + offsetx + 250 + 25 * x(2) - 10, 70 + offsety + 250 - y(2) * 25 - 30) '点

        pg.FillEllipse(Brushes.Black, 50 + offsetx + 250 + 25 * x(3) - 4, 70 + offsety + 250 - y(3) * 25 - 4, 8, 8) '点
        pg.DrawString("C", fnt, Brushes.Black, 50 + offsetx + 250 + 25 * x(3) - 10, 70 + offsety + 250 - y(3) * 25 - 30) '点

        pg.FillEllipse(Brushes.Black, 50 + offsetx + 250 + 25 * x(4) - 4, 70 + offsety + 250 - y(4) * 25 - 4, 8, 8) '点
        pg.DrawString("D", fnt, Brushes.Black, 50 + offsetx + 250 + 25 * x(4) - 10, 70 + offsety + 250 - y(4) * 25 - 30) '点

        pg.FillEllipse(Brushes.Black, 50 + offsetx + 250 + 25 * x(5) - 4, 70 + offsety + 250 - y(5) * 25 - 4, 8, 8) '点
        pg.DrawString("E", fnt, Brushes.Black, 50 + offsetx + 250 + 25 * x(5) - 10, 70 + offsety + 250 - y(5) * 25 - 30) '点

        ' The key picture goes beside the empty grid only when RadioButton5 is checked.
        If RadioButton5.Checked = True Then
            g.DrawImage(pic, 300, 310, 280, 280)
        End If

        s = "　" + monkotas(6) + "," + monkotas(7) + "," + monkotas(8) + "," + monkotas(9) + "," + monkotas(10) + "の点をとりなさい。"
        mondai(2) = s
        Gyou2(0, 270, "２．", 5)

        Gyou2(20, 270, s, 20)

        ' Assigned after all drawing through g is done, so the box shows the finished page.
        PictureBox1.Image = img
        ' penge is created per call, so it is released here.
        penge.Dispose()
    End Sub

    ''' <summary>
    ''' Question 1 shows a hyperbola y = a/x to identify, and question 2 asks for the graph of
    ''' another such function. Each constant a is built from a numerator from a fixed table, a
    ''' weighted denominator and a random sign, then reduced.
    ''' </summary>
    Sub Mon5()

        syoki()

        Dim i As Integer

        Dim y(6) As Integer

        moniti(1) = 1
        ' Cleared because this worksheet uses only slots 1, 2 and 25 of monkotas.
        monkotas(3) = ""


        Dim offsetx As Integer
        Dim offsety As Integer
        offsetx = 25
        offsety = 28
        Dim dn As Integer, nn As Integer
        Dim s As String
        Dim penge As New Pen(Color.Black, 1)
        penge.DashStyle = DashStyle.Dot

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)  'グラフ描画(背景の白)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 610)  'グラフ描画(背景の白)
        g4.FillRectangle(Brushes.White, 0, 0, 600, 610)  'グラフ描画(背景の白)


        ' Numerator from a fixed table of 20 values (1 to 32). Each value has a 1-in-20 chance.
        Select Case rnd.Next(0, 20)
            Case 0
                nn = 1
            Case 1
                nn = 2
            Case 2
                nn = 3
            Case 3
                nn = 4
            Case 4
                nn = 5
            Case 5
                nn = 6
            Case 6
                nn = 8
            Case 7
                nn = 9
            Case 8
                nn = 10
            Case 9
                nn = 12
            Case 10
                nn = 15
            Case 11
                nn = 16
            Case 12
                nn = 18
            Case 13
                nn = 20
            Case 14
                nn = 21
            Case 15
                nn = 24
            Case 16
                nn = 25
            Case 17
                nn = 27
            Case 18
                nn = 30
            Case 19
                nn = 32

        End Select

        ' dn here is 1 to 3 and is recorded in monkotas(25) before being replaced by the weighted
        ' draw below.
        dn = rnd.Next(1, 4)

        monkotas(25) = nn.ToString + "," + dn.ToString

        ' Denominator 1 with chance 9/11, and 2 or 3 with chance 1/11 each.
        Select Case rnd.Next(0, 11)
            Case 0 To 8
                dn = 1
            Case 9
                dn = 2
            Case 10
                dn = 3
        End Select

        ' Even odds of a negative constant; the first branch leaves nn unchanged.
        If rnd.Next(0, 2) < 1 Then
            nn = nn
        Else
            nn = -1 * nn
        End If

        ' dl ends as the largest i up to 32 dividing both values, which is their greatest common
        ' divisor because dn is at most 3. VB Mod takes the dividend's sign, so a negative nn
        ' still tests 0. Example: nn = -12, dn = 3 gives dl = 3.
        Dim dl As Integer = 1
        For i = 1 To 32
            If nn Mod i = 0 And dn Mod i = 0 Then dl = i
        Next

        ' The divisions are exact, so the Double results convert back to Integer unchanged. The
        ' example becomes nn = -4, dn = 1.
        nn = nn / dl
        dn = dn / dl

        ' kn and ks copy the already reduced pair, so this pass leaves dl at 1 and kn, ks equal
        ' nn, dn.
        Dim kn As Integer = nn
        Dim ks As Integer = dn
        dl = 1
        For i = 1 To 100
            If kn Mod i = 0 And ks Mod i = 0 Then dl = i
        Next

        kn = kn / dl
        ks = ks / dl
        Dim z As String
        ' The sign goes in front of the fraction as z and is removed from the numerator with
        ' Math.Abs.
        If kn >= 0 Then
            z = ""
        Else
            z = "-"
        End If

        ' For kn = 5, ks = 2 this builds "y=#5/2x#". The # markers enclose the fraction part that
        ' Gyou2 receives.
        monkotas(1) = "y=" + z + "#" + Math.Abs(kn).ToString + "/" + ks.ToString + "x#"
        ' With denominator 1 the 1 is dropped. For kn = -4 this gives "y=-#4/x#".
        If ks = 1 Then
            monkotas(1) = "y=" + z + "#" + Math.Abs(kn).ToString + "/x#"
        End If


        For i = 0 To 20

            g4.DrawLine(penge, 50 + offsetx, 70 + i * 25 + offsety, 50 + 500 + offsetx, 70 + i * 25 + offsety)  '横線
            g4.DrawLine(penge, 50 + offsetx + i * 25, 70 + offsety, 50 + i * 25 + offsetx, 570 + offsety)  '縦線

        Next
        g4.DrawLine(pen3b, 50 + offsetx, 320 + offsety, 50 + 500 + offsetx, 320 + offsety)  '横中心線
        g4.DrawLine(pen3b, 50 + offsetx + 250, 70 + offsety, 50 + 250 + offsetx, 570 + offsety)  '縦中心線

        g4.DrawString("5", fntg, Brushes.Black, 280 + offsetx, 183 + offsety) '目盛り
        g4.DrawString("-5", fntg, Brushes.Black, 270 + offsetx, 433 + offsety) '目盛り
        g4.DrawString("5", fntg, Brushes.Black, 415 + offsetx, 324 + offsety) '目盛り
        g4.DrawString("-5", fntg, Brushes.Black, 161 + offsetx, 324 + offsety) '目盛り
        g4.DrawString("O", fntg, Brushes.Black, 280 + offsetx, 324 + offsety) '目盛り

        g4.DrawString("x", fntge, Brushes.Black, 553 + offsetx, 306 + offsety) 'x軸
        g4.DrawString("y", fntge, Brushes.Black, 293 + offsetx, 45 + offsety) 'y軸

        ' Receives the constant as the Double result of nn / dn, for example 5 / 2 = 2.5, not the
        ' integer pair.
        Graphwrite4(offsetx, offsety, nn / dn)

        ' Later drawing paints over earlier drawing, so repeating the axis letters after
        ' Graphwrite4 keeps them visible over anything that call drew at the same spots.
        g4.DrawString("x", fntge, Brushes.Black, 553 + offsetx, 306 + offsety) 'x軸
        g4.DrawString("y", fntge, Brushes.Black, 293 + offsetx, 45 + offsety) 'y軸


        g.DrawImage(img4, 0, 10, 280, 280)

        ' Question 1 text: "Give the equation of the inverse proportion."
        s = "　反比例の式を答えなさい。"
        mondai(1) = s
        Gyou2(0, 0, "１．", 5)

        Gyou2(20, 0, s, 20)
        ' The equation string is shown only when RadioButton5 is checked.
        If RadioButton5.Checked = True Then
            Gyou2(320, 60, monkotas(1), 20)
        End If


        '答え
        For i = 0 To 20

            ' Empty grid on g2 for the student to draw question 2's graph.
            g2.DrawLine(penge, 50 + offsetx, 70 + i * 25 + offsety, 50 + 500 + offsetx, 70 + i * 25 + offsety)  '横線
            g2.DrawLine(penge, 50 + offsetx + i * 25, 70 + offsety, 50 + i * 25 + offsetx, 570 + offsety)  '縦線

        Next
        g2.DrawLine(pen3b, 50 + offsetx, 320 + offsety, 50 + 500 + offsetx, 320 + offsety)  '横中心線
        g2.DrawLine(pen3b, 50 + offsetx + 250, 70 + offsety, 50 + 250 + offsetx, 570 + offsety)  '縦中心線

        g2.DrawString("5", fntg, Brushes.Black, 280 + offsetx, 183 + offsety) '目盛り
        g2.DrawString("-5", fntg, Brushes.Black, 270 + offsetx, 433 + offsety) '目盛り
        g2.DrawString("5", fntg, Brushes.Black, 415 + offsetx, 324 + offsety) '目盛り
        g2.DrawString("-5", fntg, Brushes.Black, 161 + offsetx, 324 + offsety) '目盛り
        g2.DrawString("O", fntg, Brushes.Black, 280 + offsetx, 324 + offsety) '目盛り

        g2.DrawString("x", fntge, Brushes.Black, 553 + offsetx, 306 + offsety) 'x軸
        g2.DrawString("y", fntge, Brushes.Black, 293 + offsetx, 45 + offsety) 'y軸

        ' Placed under question 1's picture, mirroring Mon4's layout.
        g.DrawImage(img2, 0, 310, 280, 280)

        '答え

        Select Case rnd.Next(0, 20)
            Case 0
                nn = 1
            Case 1
                nn = 2
            Case 2
                nn = 3
            Case 3
                nn = 4
            Case 4
                nn = 5
            Case 5
                nn = 6
            Case 6
                nn = 8
            Case 7
                nn = 9
            Case 8
                nn = 10
            Case 9
                nn = 12
            Case 10
                nn = 15
            Case 11
                nn = 16
            Case 12
                nn = 18
            Case 13
                nn = 20
            Case 14
                nn = 21
            Case 15
                nn = 24
            Case 16
                nn = 25
            Case 17
                nn = 27
            Case 18
                nn = 30
            Case 19
                nn = 32

        End Select

        ' The second constant is drawn with the same table, the weighted denominator, the random
        ' sign and the reductions as the first. This line overwrites monkotas(25) with question
        ' 2's first-drawn pair.
        dn = rnd.Next(1, 4)

        monkotas(25) = nn.ToString + "," + dn.ToString

        Select Case rnd.Next(0, 11)
            Case 0 To 8
                dn = 1
            Case 9
                dn = 2
            Case 10
                dn = 3
        End Select

        If rnd.Next(0, 2) < 1 Then
            nn = nn
        Else
            nn = -1 * nn
        End If

        ' dl is reused and must be reset to 1 before searching the common divisor again.
        dl = 1
        For i = 1 To 32
            If nn Mod i = 0 And dn Mod i = 0 Then dl = i
        Next

        nn = nn / dl
        dn = dn / dl

        kn = nn
        ks = dn
        dl = 1
        For i = 1 To 100
            If kn Mod i = 0 And ks Mod i = 0 Then dl = i
        Next

        kn = kn / dl
        ks = ks / dl
        If kn >= 0 Then
            z = ""
        Else
            z = "-"
        End If

        ' Question 2's equation goes into monkotas(2), formatted exactly like monkotas(1).
        monkotas(2) = "y=" + z + "#" + Math.Abs(kn).ToString + "/" + ks.ToString + "x#"
        If ks = 1 Then
            monkotas(2) = "y=" + z + "#" + Math.Abs(kn).ToString + "/x#"
        End If


        ' pg is cleared here since only g, g2 and g4 were cleared at the start of this method.
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)  'グラフ描画(背景の白)

        For i = 0 To 20

            pg.DrawLine(penge, 50 + offsetx, 70 + i * 25 + offsety, 50 + 500 + offsetx, 70 + i * 25 + offsety)  '横線
            pg.DrawLine(penge, 50 + offsetx + i * 25, 70 + offsety, 50 + i * 25 + offsetx, 570 + offsety)  '縦線

        Next
        pg.DrawLine(pen3b, 50 + offsetx, 320 + offsety, 50 + 500 + offsetx, 320 + offsety)  '横中心線
        pg.DrawLine(pen3b, 50 + offsetx + 250, 70 + offsety, 50 + 250 + offsetx, 570 + offsety)  '縦中心線

        pg.DrawString("5", fntg, Brushes.Black, 280 + offsetx, 183 + offsety) '目盛り
        pg.DrawString("-5", fntg, Brushes.Black, 270 + offsetx, 433 + offsety) '目盛り
        pg.DrawString("5", fntg, Brushes.Black, 415 + offsetx, 324 + offsety) '目盛り
        pg.DrawString("-5", fntg, Brushes.Black, 161 + offsetx, 324 + offsety) '目盛り
        pg.DrawString("O", fntg, Brushes.Black, 280 + offsetx, 324 + offsety) '目盛り

        ' Graphwrite, not Graphwrite4, draws the curve for the key, again receiving nn / dn as a
        ' Double.
        Graphwrite(offsetx, offsety, nn / dn)

        pg.DrawString("x", fntge, Brushes.Black, 553 + offsetx, 306 + offsety) 'x軸
        pg.DrawString("y", fntge, Brushes.Black, 293 + offsetx, 45 + offsety) 'y軸


        ' The key graph is shown beside the empty grid only when RadioButton5 is checked.
        If RadioButton5.Checked = True Then
            g.DrawImage(pic, 300, 310, 280, 280)
        End If
        s = "　関数" + monkotas(2) + "のグラフを書きなさい。"
        mondai(2) = s
        Gyou2(0, 290, "２．", 5)

        Gyou2(20, 290, s, 20)

        ' Set last so the page includes both questions and any shown answers.
        PictureBox1.Image = img
        penge.Dispose()

    End Sub

End Class
