' Builds two-question worksheets on linear functions and draws them onto the form's graphics
' surfaces. Mon2 makes each line from two random integer points, and Mon3 makes lines through the
' origin with a random fractional slope. In both, question 1 draws a line on g4 and asks for its
' equation, and question 2 states an equation over a blank grid on g2 while the solved graph is
' drawn on pg. Equation strings go into monkotas and question texts into mondai, with the
' question-1 answer and the question-2 graph shown only when RadioButton5 is checked. Each graph
' is drawn in a fixed order: line first, then white masks that trim it, then grid, axes and
' labels.
Option Explicit On

Partial Public Class Form131
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Question 1 uses the line through points (k,i) and (l,j) with coordinates from -7 to 7, and
    ''' question 2 uses a new pair from -6 to 6.
    ''' </summary>
    Sub Mon2()
        syoki()

        Dim c(6) As Integer
        Dim yy As Integer
        Dim hensu As String
        Dim a As Integer, b As Integer, va As Integer, vb As Integer
        Dim i As Integer, i1 As Integer, i2 As Integer, j As Integer, j1 As Integer, j2 As Integer, k As Integer, l As Integer, kiyaku As Integer
        Dim w2 As String
        Dim flg1 As Boolean, flg1a As Boolean, flg1b As Boolean, flg2 As Boolean, flg2a As Boolean, flg2b As Boolean

        ' Dotted pen for the grid lines; it is disposed at the end of the method.
        Dim penb As New Pen(Color.Black, 1)
        penb.DashStyle = Drawing.Drawing2D.DashStyle.Dot

        moniti(1) = 1

        g3.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g4.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)

        ' Rerolls until the reduced slope and intercept denominators are both under 10, the points
        ' differ, and the first point (k,i) lies on neither axis.
        Do
            flg1 = False
            flg1a = False
            ' Each coordinate is 0 to 7 with a random sign, so 0 comes up twice as often as any
            ' other value.
            k = rnd.Next(0, 8)
            If rnd.Next(0, 2) < 1 Then k = -1 * k
            l = rnd.Next(0, 8)
            If rnd.Next(0, 2) < 1 Then l = -1 * l
            ' flg1a marks equal x coordinates (a vertical line), flg1b equal y coordinates (a
            ' horizontal line), and flg1 both at once, meaning one point, which the loop rejects.
            If k = l Then flg1a = True
            flg1b = False
            i = rnd.Next(0, 8)
            If rnd.Next(0, 2) < 1 Then i = -1 * i
            j = rnd.Next(0, 8)
            If rnd.Next(0, 2) < 1 Then j = -1 * j
            If i = j Then flg1b = True

            If flg1a And flg1b Then flg1 = True

            ' The slope is rise over run, (j-i)/(l-k), and the sign is moved to the numerator so
            ' the denominator is never negative.
            a = j - i
            b = l - k
            If b < 0 Then
                a = -1 * a
                b = -1 * b
            End If

            kiyaku = 1
            ' kiyaku ends as the largest c from 1 to 14 that divides both a and b. A zero
            ' numerator is divisible by every c, and kiyaku is never 0, so the division below
            ' never divides by zero, even for a vertical line where b = 0.
            For c(0) = 1 To 14
                If a Mod c(0) = 0 And b Mod c(0) = 0 Then kiyaku = c(0)
            Next

            ' kiyaku divides both values exactly, so converting the quotient back to Integer loses
            ' nothing.
            a = a / kiyaku
            b = b / kiyaku

            ' A denominator of 1 gives an integer coefficient, with 1 and -1 written as x and -x;
            ' otherwise the fraction sits between # marks with its sign in front, e.g. 2/1 gives
            ' "2x" and -3/4 gives "-#3/4#x".
            If b = 1 Then
                monkotas(1) = a.ToString & "x"
                If a = -1 Then monkotas(1) = "-x"
                If a = 1 Then monkotas(1) = "x"
            Else
                If a < 0 Then
                    monkotas(1) = "-" & "#" & Math.Abs(a).ToString & "/" & b.ToString & "#x"
                Else
                    monkotas(1) = "#" & Math.Abs(a).ToString & "/" & b.ToString & "#x"
                End If
            End If
            monkotas(1) = "y=" & monkotas(1)
            ' i1/i2 keep the reduced slope for plotting and for the loop's denominator test.
            i1 = a
            i2 = b

            ' The y-intercept is i - slope*k = (i(l-k) - (j-i)k)/(l-k). For (2,1) and (4,5) the
            ' slope 4/2 reduces to 2, and the numerator 1*2 - 4*2 = -6 over 2 reduces to -3,
            ' giving y=2x-3.
            a = i * (l - k) - (j - i) * k
            b = l - k
            If b < 0 Then
                a = -1 * a
                b = -1 * b
            End If

            kiyaku = 1
            ' The common factor can't exceed the denominator, which is at most 14 here, so
            ' searching to 20 always reaches it.
            For c(0) = 1 To 20
                If a Mod c(0) = 0 And b Mod c(0) = 0 Then kiyaku = c(0)
            Next

            a = a / kiyaku
            b = b / kiyaku

            ' The intercept term always carries its sign, because it is appended after the x term,
            ' and it is dropped when zero.
            If b = 1 Then
                If a < 0 Then
                    w2 = a.ToString
                Else
                    w2 = "+" & a.ToString
                End If
                If a = 0 Then w2 = ""
            Else
                If a < 0 Then
                    w2 = "-" & "#" & Math.Abs(a).ToString & "/" & b.ToString & "#"
                Else
                    w2 = "+" & "#" & Math.Abs(a).ToString & "/" & b.ToString & "#"
                End If
                If a = 0 Then w2 = ""
            End If

            monkotas(1) = monkotas(1) & w2

            ' When k=l the denominator is 0, and when i=j the slope is 0, so the general string is
            ' replaced by x=k or y=i.
            If k = l Then monkotas(1) = "x=" & k.ToString
            If i = j Then monkotas(1) = "y=" & i.ToString

            ' j2/j1 keep the reduced intercept; for a vertical line both end up 0, which still
            ' passes the loop test.
            j2 = a
            j1 = b
        Loop Until i2 < 10 And j1 < 10 And Not flg1 And i <> 0 And k <> 0

        '①

        va = 25
        ' va and vb shift the whole graph: the grid spans pixels x 75 to 575 and y 98 to 598, the
        ' origin sits at (325,348), and 25 pixels make one unit, so each axis runs from -10 to 10.
        vb = 28

        g4.FillRectangle(Brushes.White, 0, 0, 600, 600)

        ' The vertical line at pixel x = 325+25k is drawn longer than the grid, and the white
        ' masks below trim it.
        If flg1a Then g4.DrawLine(pen2b, 50 + va + 250 + k * 25, 50 + vb, 50 + va + 250 + k * 25, 550 + vb + 25)

        ' Horizontal line at y=i, one grid row of 25 pixels per unit, moving upward for positive
        ' i.
        If flg1b Then g4.DrawLine(pen2b, 50 + va, 320 - i * 25 + 25 + 2, 550 + va, 320 - i * 25 + 25 + 2)

        If Not flg1a And Not flg1b Then
            ' c(5) and c(6) are the pixel heights of the line at x=-10 and x=10, that is 348 +
            ' 25*(±10*slope) - 25*intercept. For y=2x-3 they are 923 and -77, well outside the
            ' grid, which the masks handle; storing them in Integer rounds fractional values.
            c(5) = 10 * i1 * 25 / i2 + 70 + vb + 250 - 25 * j2 / j1
            c(6) = -10 * i1 * 25 / i2 + 70 + vb + 250 - 25 * j2 / j1
            g4.DrawLine(pen2b, 50 + va, c(5), 550 + va, c(6))
        End If

        ' Four white bands cover everything outside the grid rectangle, clipping the line. They
        ' must come before the grid is drawn, or they would erase its edges.
        g4.FillRectangle(Brushes.White, 0, 0, 600, 70 + vb - 1)
        g4.FillRectangle(Brushes.White, 0, 0, 50 + va - 1, 600)
        g4.FillRectangle(Brushes.White, 550 + va + 1, 0, 600, 600)
        g4.FillRectangle(Brushes.White, 0, 570 + vb + 1, 600, 600)

        ' 21 dotted lines in each direction, 25 pixels apart.
        For yy = 0 To 20
            g4.DrawLine(penb, 50 + va, 70 + yy * 25 + vb, 550 + va, 70 + yy * 25 + vb)
            g4.DrawLine(penb, 50 + va + yy * 25, 70 + vb, 50 + yy * 25 + va, 570 + vb)
        Next

        ' The axes through the origin are drawn with pen3b, and tick labels mark ±5 on each axis.
        g4.DrawLine(pen3b, 50 + va, 320 + vb, 550 + va, 320 + vb)
        g4.DrawLine(pen3b, 50 + va + 250, 70 + vb, 300 + va, 570 + vb)

        g4.DrawString("5", fntg, Brushes.Black, 280 + va, 183 + vb)
        g4.DrawString("-5", fntg, Brushes.Black, 270 + va, 433 + vb)
        g4.DrawString("5", fntg, Brushes.Black, 415 + va, 324 + vb)
        g4.DrawString("-5", fntg, Brushes.Black, 161 + va, 324 + vb)
        g4.DrawString("O", fntg, Brushes.Black, 280 + va, 324 + vb)
        g4.DrawString("x", fntge, Brushes.Black, 553 + va, 306 + vb)
        g4.DrawString("y", fntge, Brushes.Black, 293 + va, 45 + vb)


        ' Places img4, scaled to 280×280, in the top-left of the page.
        g.DrawImage(img4, 0, 10, 280, 280)


        ' The question text is kept in mondai(1), and Gyou2 writes the number and the text at the
        ' top of the page.
        hensu = "　直線の式を答えなさい。"
        mondai(1) = hensu
        Gyou2(0, 0, "１．", 5)
        Gyou2(20, 0, hensu, 20)
        ' The equation answer is printed only when RadioButton5 is checked.
        If RadioButton5.Checked Then Gyou2(320, 60, monkotas(1), 20)

        '②

        vb = 28
        va = 25

        ' Question 2's grid on g2 is left without a line, to be drawn by hand, and is placed in
        ' the lower half at y=310.
        For yy = 0 To 20
            g2.DrawLine(penb, 50 + va, 70 + yy * 25 + vb, 550 + va, 70 + yy * 25 + vb)
            g2.DrawLine(penb, 50 + va + yy * 25, 70 + vb, 50 + yy * 25 + va, 570 + vb)
        Next

        g2.DrawLine(pen3b, 50 + va, 320 + vb, 550 + va, 320 + vb)
        g2.DrawLine(pen3b, 50 + va + 250, 70 + vb, 300 + va, 570 + vb)

        g2.DrawString("5", fntg, Brushes.Black, 280 + va, 183 + vb)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + va, 433 + vb)
        g2.DrawString("5", fntg, Brushes.Black, 415 + va, 324 + vb)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + va, 324 + vb)
        g2.DrawString("O", fntg, Brushes.Black, 280 + va, 324 + vb)
        g2.DrawString("x", fntge, Brushes.Black, 553 + va, 306 + vb)
        g2.DrawString("y", fntge, Brushes.Black, 293 + va, 45 + vb)


        g.DrawImage(img2, 0, 310, 280, 280)


        ' The inner loop rerolls only identical points, and the outer loop applies the same
        ' denominator and axis tests as question 1.
        Do
            Do
                flg2 = False
                flg2a = False
                k = rnd.Next(0, 7)
                If rnd.Next(0, 2) < 1 Then k = -1 * k
                l = rnd.Next(0, 7)
                If rnd.Next(0, 2) < 1 Then l = -1 * l
                If k = l Then flg2a = True
                flg2b = False
                i = rnd.Next(0, 7)
                If rnd.Next(0, 2) < 1 Then i = -1 * i
                j = rnd.Next(0, 7)
                If rnd.Next(0, 2) < 1 Then j = -1 * j
                If i = j Then flg2b = True

                If flg2a And flg2b Then flg2 = True

            Loop While flg2

            a = j - i
            b = l - k
            If b < 0 Then
                a = -1 * a
                b = -1 * b
            End If

            kiyaku = 1
            ' Searching to 12 reaches any common factor, because the run l-k is at most 12.
            For c(0) = 1 To 12
                If a Mod c(0) = 0 And b Mod c(0) = 0 Then kiyaku = c(0)
            Next

            a = a / kiyaku
            b = b / kiyaku

            If b = 1 Then
                monkotas(2) = a.ToString & "x"
                If a = -1 Then monkotas(2) = "-x"
                If a = 1 Then monkotas(2) = "x"
            Else
                If a < 0 Then
                    monkotas(2) = "-" & "#" & Math.Abs(a).ToString & "/" & b.ToString & "#x"
                Else
                    monkotas(2) = "#" & Math.Abs(a).ToString & "/" & b.ToString & "#x"
                End If
            End If
            monkotas(2) = "y=" & monkotas(2)
            i1 = a
            i2 = b

            '切片

            a = i * (l - k) - (j - i) * k
            b = l - k
            If b < 0 Then
                a = -1 * a
                b = -1 * b
            End If

            kiyaku = 1
            For c(0) = 1 To 20
                If a Mod c(0) = 0 And b Mod c(0) = 0 Then kiyaku = c(0)
            Next

            a = a / kiyaku
            b = b / kiyaku

            If b = 1 Then
                If a < 0 Then
                    w2 = a.ToString
                Else
                    w2 = "+" & a.ToString
                End If
                If a = 0 Then w2 = ""
            Else
                If a < 0 Then
                    w2 = "-" & "#" & Math.Abs(a).ToString & "/" & b.ToString & "#"
                Else
                    w2 = "+" & "#" & Math.Abs(a).ToString & "/" & b.ToString & "#"
                End If
                If a = 0 Then w2 = ""
            End If

            monkotas(2) = monkotas(2) & w2

            If k = l Then monkotas(2) = "x=" & k.ToString
            If i = j Then monkotas(2) = "y=" & i.ToString

            j2 = a
            j1 = b
        Loop Until i2 < 10 And j1 < 10 And k <> 0 And i <> 0

        '②

        va = 25
        vb = 28

        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)

        ' Vertical when the x coordinates match, horizontal when the y coordinates match, and
        ' otherwise the same two-end formula as question 1.
        If k = l And Not i = j Then

            pg.DrawLine(pen2b, 50 + va + 250 + k * 25, 50 + vb, 50 + va + 250 + k * 25, 550 + vb + 25)

        ElseIf i = j Then

            pg.DrawLine(pen2b, 50 + va, 320 - i * 25 + 25 + 2, 550 + va, 320 - i * 25 + 25 + 2)

        Else
            c(5) = 10 * i1 * 25 / i2 + 70 + vb + 250 - 25 * j2 / j1
            c(6) = -10 * i1 * 25 / i2 + 70 + vb + 250 - 25 * j2 / j1
            pg.DrawLine(pen2b, 50 + va, c(5), 550 + va, c(6))

        End If

        pg.FillRectangle(Brushes.White, 0, 0, 600, 70 + vb - 1)
        pg.FillRectangle(Brushes.White, 0, 0, 50 + va - 1, 600)
        pg.FillRectangle(Brushes.White, 550 + va + 1, 0, 600, 600)
        pg.FillRectangle(Brushes.White, 0, 570 + vb + 1, 600, 600)

        For yy = 0 To 20

            pg.DrawLine(penb, 50 + va, 70 + yy * 25 + vb, 550 + va, 70 + yy * 25 + vb)
            pg.DrawLine(penb, 50 + va + yy * 25, 70 + vb, 50 + yy * 25 + va, 570 + vb)

        Next

        pg.DrawLine(pen3b, 50 + va, 320 + vb, 550 + va, 320 + vb)
        pg.DrawLine(pen3b, 50 + va + 250, 70 + vb, 300 + va, 570 + vb)

        pg.DrawString("5", fntg, Brushes.Black, 280 + va, 183 + vb)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + va, 433 + vb)
        pg.DrawString("5", fntg, Brushes.Black, 415 + va, 324 + vb)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + va, 324 + vb)
        pg.DrawString("O", fntg, Brushes.Black, 280 + va, 324 + vb)
        pg.DrawString("x", fntge, Brushes.Black, 553 + va, 306 + vb)
        pg.DrawString("y", fntge, Brushes.Black, 293 + va, 45 + vb)

        ' The solved graph pic appears beside the blank grid only when RadioButton5 is checked.
        If RadioButton5.Checked Then g.DrawImage(pic, 300, 310, 280, 280)

        ' Question 2 quotes the equation string itself, so monkotas(2) must be complete before
        ' this line.
        hensu = "　関数" & monkotas(2) & "のグラフを書きなさい。"
        mondai(2) = hensu
        Gyou2(0, 290, "２．", 5)
        Gyou2(20, 290, hensu, 20)

        ' monkotas(3) records the two points question 2 was built from, as (k,i) and (l,j).
        monkotas(3) = "点(" & k.ToString & "," & i.ToString & ")と点(" & l.ToString & "," & j.ToString & ")を通る直線"

        ' Assigns the composed page img to PictureBox1.
        PictureBox1.Image = img
        penb.Dispose()

    End Sub

    ''' <summary>
    ''' Both questions use a proportional line y=(p/q)x, with p from 1 to 10 with a random sign and
    ''' q from 1 to 5.
    ''' </summary>
    Sub Mon3()
        syoki()

        Dim c(6) As Integer
        Dim hensu As String
        Dim va As Integer, vb As Integer
        Dim i As Integer, i2 As Integer, j As Integer, j2 As Integer, k As Integer, l As Integer, kiyaku As Integer
        Dim w2 As String

        Dim penb As New Pen(Color.Black, 1)
        penb.DashStyle = Drawing.Drawing2D.DashStyle.Dot

        moniti(1) = 1
        ' monkotas(3) is emptied because these lines are not built from a pair of points.
        monkotas(3) = ""

        g3.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)

        Do
            i = rnd.Next(1, 11)
            j = rnd.Next(1, 6)
        Loop Until i * 4 * k / j < 100

        If rnd.Next(0, 2) < 1 Then
            i = i
        Else
            i = -1 * i
        End If

        '切片
        i2 = i
        ' i2/j2 keep the unreduced ratio for plotting, which gives the same line, and l=0 is the
        ' intercept, so the line passes through the origin.
        j2 = j
        l = 0

        '式

        kiyaku = 1

        ' Searching to 16 reaches any common factor, since the denominator is at most 5.
        For c(0) = 1 To 16
            If i Mod c(0) = 0 And j Mod c(0) = 0 Then kiyaku = c(0)
        Next

        i = i / kiyaku
        j = j / kiyaku

        ' For example i=-6, j=4 reduce by 2 to -3/2, giving "y=-#3/2#x", while i=4, j=2 reduce to
        ' 2/1, which the lines below turn into "y=2x".
        If i >= 0 Then
            w2 = ""
        Else
            w2 = "-"
        End If

        monkotas(1) = "y=" & w2 & "#" & Math.Abs(i).ToString & "/" & j.ToString & "#x"

        ' Integer slopes are written without a denominator, and 1/1 and -1/1 as y=x and y=-x.
        If j = 1 Then monkotas(1) = "y=" & i.ToString & "x"
        If j = 1 And i = 1 Then monkotas(1) = "y=x"
        If j = 1 And i = -1 Then monkotas(1) = "y=-x"

        va = 25
        vb = 28

        g4.FillRectangle(Brushes.White, 0, 0, 600, 600)

        ' With i2=-6, j2=4, 10*(-6)*25/4 = -375, so c(5) = -27 and c(6) = 723, and the masks trim
        ' the ends.
        c(5) = 10 * i2 * 25 / j2 + 70 + vb + 250 - 25 * l
        c(6) = -10 * i2 * 25 / j2 + 70 + vb + 250 - 25 * l

        g4.DrawLine(pen2b, 50 + va, c(5), 550 + va, c(6))

        g4.FillRectangle(Brushes.White, 0, 0, 600, 70 + vb - 1)
        g4.FillRectangle(Brushes.White, 0, 0, 50 + va - 1, 600)
        g4.FillRectangle(Brushes.White, 550 + va + 1, 0, 600, 600)
        g4.FillRectangle(Brushes.White, 0, 570 + vb + 1, 600, 600)

        For yy As Integer = 0 To 20
            g4.DrawLine(penb, 50 + va, 70 + yy * 25 + vb, 550 + va, 70 + yy * 25 + vb)
            g4.DrawLine(penb, 50 + va + yy * 25, 70 + vb, 50 + yy * 25 + va, 570 + vb)
        Next

        g4.DrawLine(pen3b, 50 + va, 320 + vb, 550 + va, 320 + vb)
        g4.DrawLine(pen3b, 50 + va + 250, 70 + vb, 300 + va, 570 + vb)

        g4.DrawString("5", fntg, Brushes.Black, 280 + va, 183 + vb)
        g4.DrawString("-5", fntg, Brushes.Black, 270 + va, 433 + vb)
        g4.DrawString("5", fntg, Brushes.Black, 415 + va, 324 + vb)
        g4.DrawString("-5", fntg, Brushes.Black, 161 + va, 324 + vb)
        g4.DrawString("O", fntg, Brushes.Black, 280 + va, 324 + vb)
        g4.DrawString("x", fntge, Brushes.Black, 553 + va, 306 + vb)
        g4.DrawString("y", fntge, Brushes.Black, 293 + va, 45 + vb)

        ' Question 1's graph goes to the top-left and its answer prints only when RadioButton5 is
        ' checked.
        g.DrawImage(img4, 0, 10, 280, 280)

        hensu = "　直線の式を答えなさい。"
        mondai(1) = hensu
        Gyou2(0, 0, "１．", 5)
        Gyou2(20, 0, hensu, 20)

        If RadioButton5.Checked Then Gyou2(320, 60, monkotas(1), 20)

        '②

        va = 25
        vb = 28

        For yy As Integer = 0 To 20
            g2.DrawLine(penb, 50 + va, 70 + yy * 25 + vb, 550 + va, 70 + yy * 25 + vb)
            g2.DrawLine(penb, 50 + va + yy * 25, 70 + vb, 50 + yy * 25 + va, 570 + vb)
        Next
        g2.DrawLine(pen3b, 50 + va, 320 + vb, 550 + va, 320 + vb)
        g2.DrawLine(pen3b, 50 + va + 250, 70 + vb, 300 + va, 570 + vb)
        g2.DrawString("5", fntg, Brushes.Black, 280 + va, 183 + vb)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + va, 433 + vb)
        g2.DrawString("5", fntg, Brushes.Black, 415 + va, 324 + vb)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + va, 324 + vb)
        g2.DrawString("O", fntg, Brushes.Black, 280 + va, 324 + vb)
        g2.DrawString("x", fntge, Brushes.Black, 553 + va, 306 + vb)
        g2.DrawString("y", fntge, Brushes.Black, 293 + va, 45 + vb)

        g.DrawImage(img2, 0, 310, 280, 280)

        ' Question 2 draws a fresh, independent slope, handled the same way as question 1's, and
        ' stores it in monkotas(2).
        Do
            i = rnd.Next(1, 11)
            j = rnd.Next(1, 6)
        Loop Until i * 4 * k / j < 100

        If rnd.Next(0, 2) < 1 Then
            i = i
        Else
            i = -1 * i
        End If

        '切片
        i2 = i
        j2 = j
        l = 0

        '式
        kiyaku = 1

        For c(0) = 1 To 16
            If i Mod c(0) = 0 And j Mod c(0) = 0 Then kiyaku = c(0)
        Next

        i = i / kiyaku
        j = j / kiyaku

        If i >= 0 Then
            w2 = ""
        Else
            w2 = "-"
        End If

        monkotas(2) = "y=" & w2 & "#" & Math.Abs(i).ToString & "/" & j.ToString & "#x"

        If j = 1 Then monkotas(2) = "y=" & i.ToString & "x"
        If j = 1 And i = 1 Then monkotas(2) = "y=x"
        If j = 1 And i = -1 Then monkotas(2) = "y=-x"

        va = 25
        vb = 28

        ' pg is cleared here because Mon3 does not clear it at the start.
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)

        c(5) = 10 * i2 * 25 / j2 + 70 + vb + 250 - 25 * l
        c(6) = -10 * i2 * 25 / j2 + 70 + vb + 250 - 25 * l
        pg.DrawLine(pen2b, 50 + va, c(5), 550 + va, c(6))

        pg.FillRectangle(Brushes.White, 0, 0, 600, 70 + vb - 1)
        pg.FillRectangle(Brushes.White, 0, 0, 50 + va - 1, 600)
        pg.FillRectangle(Brushes.White, 550 + va + 1, 0, 600, 600)
        pg.FillRectangle(Brushes.White, 0, 570 + vb + 1, 600, 600)

        For yy As Integer = 0 To 20
            pg.DrawLine(penb, 50 + va, 70 + yy * 25 + vb, 550 + va, 70 + yy * 25 + vb)
            pg.DrawLine(penb, 50 + va + yy * 25, 70 + vb, 50 + yy * 25 + va, 570 + vb)
        Next

        pg.DrawLine(pen3b, 50 + va, 320 + vb, 550 + va, 320 + vb)
        pg.DrawLine(pen3b, 50 + va + 250, 70 + vb, 300 + va, 570 + vb)

        pg.DrawString("5", fntg, Brushes.Black, 280 + va, 183 + vb)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + va, 433 + vb)
        pg.DrawString("5", fntg, Brushes.Black, 415 + va, 324 + vb)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + va, 324 + vb)
        pg.DrawString("O", fntg, Brushes.Black, 280 + va, 324 + vb)
        pg.DrawString("x", fntge, Brushes.Black, 553 + va, 306 + vb)
        pg.DrawString("y", fntge, Brushes.Black, 293 + va, 45 + vb)

        ' The drawn answer appears only when RadioButton5 is checked, as in Mon2.
        If RadioButton5.Checked Then g.DrawImage(pic, 300, 310, 280, 280)

        hensu = "　関数" & monkotas(2) & "のグラフを書きなさい。"
        mondai(2) = hensu
        Gyou2(0, 290, "２．", 5)
        Gyou2(20, 290, hensu, 20)

        PictureBox1.Image = img
        penb.Dispose()

    End Sub

End Class
