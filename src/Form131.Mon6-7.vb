' Builds two-question worksheets about linear functions, drawing each figure on a 21×21 dotted
' grid where one unit is 25 pixels and the origin sits at pixel (325, 348). Each method first
' calls syoki, then clears the g, g2, g4 and pg surfaces. It draws the question-1 figure and a
' blank answer grid, then draws the question-2 answer line, and copies these images onto the page
' with g.DrawImage. Question text goes into mondai(1) and mondai(2) and is printed through Gyou2;
' the answer strings go into monkotas. The answers and the answer graph appear only while
' RadioButton5 is checked.
Partial Public Class Form131
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Question 1 draws a line segment over a random x-interval and asks for its equation and the
    ''' y-range. Question 2 gives another equation with an x- or y-range and asks the student to
    ''' graph it.
    ''' </summary>
    Public Sub Mon6()
        syoki()
        Dim ans(10), xa, ya, pp, tou, i As Integer
        Dim xxx, yyy, xxa, yya, yyb, suu As Integer
        Dim gyc, mon As String
        Dim kh(7) As String

        moniti(1) = 3

        xa = 25 : ya = 28
        ' Dotted pen for the grid lines; it is disposed near the end of the method.
        Dim pen As Pen = New Pen(Color.Black, 1)
        pen.DashStyle = Drawing2D.DashStyle.Dot

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 610)
        g4.FillRectangle(Brushes.White, 0, 0, 600, 610)
        pg.FillRectangle(Brushes.White, 0, 0, 600, 610)

        xa = 25 : ya = 28
        For i = 0 To 20
            g4.DrawLine(pen, 50 + xa, 70 + i * 25 + ya, 550 + xa, 70 + i * 25 + ya)
            g4.DrawLine(pen, 50 + xa + i * 25, 70 + ya, 50 + i * 25 + xa, 570 + ya)
        Next
        ' The axes cross at (325, 348), and every coordinate calculation below measures from this
        ' point.
        g4.DrawLine(pen3b, 50 + xa, 320 + ya, 550 + xa, 320 + ya)
        g4.DrawLine(pen3b, 50 + xa + 250, 70 + ya, 300 + xa, 570 + ya)
        ' The ±5 labels sit 125 pixels (5 units) from the origin.
        g4.DrawString(5, fntg, Brushes.Black, 280 + xa, 183 + ya)
        g4.DrawString(-5, fntg, Brushes.Black, 270 + xa, 433 + ya)
        g4.DrawString(5, fntg, Brushes.Black, 415 + xa, 324 + ya)
        g4.DrawString(-5, fntg, Brushes.Black, 161 + xa, 324 + ya)
        g4.DrawString("O", fntg, Brushes.Black, 280 + xa, 324 + ya)
        g4.DrawString("x", fntge, Brushes.Black, 553 + xa, 306 + ya)
        g4.DrawString("y", fntge, Brushes.Black, 293 + xa, 45 + ya)
        ' Retries random slope, intercept and x-interval until both endpoints fit on the grid.
        Do
            ' Random.Next excludes its upper bound, so xxx is 1..10 before its sign is chosen, yyy
            ' is 1..5, and the slope is xxx/yyy.
            xxx = rnd.Next(1, 11)
            yyy = rnd.Next(1, 6)
            If rnd.Next(0, 2) < 1 Then
                xxx = xxx
            Else
                xxx = -1 * xxx
            End If
            ' yyb is the y-intercept, drawn from 1..5.
            yyb = rnd.Next(1, 6)
            If rnd.Next(0, 2) < 2 Then
                yyb = yyb
            Else
                yyb = -1 * yyb
            End If
            xxa = xxx : yya = yyy : tou = 1
            ' Finds the largest common divisor up to 16, which covers every possible |xxx| ≤ 10
            ' and yyy ≤ 5, and reduces the slope fraction.
            For i = 1 To 16
                If xxa Mod i = 0 And yya Mod i = 0 Then tou = i
            Next
            ' tou divides both values exactly, so these Integer assignments lose nothing; for
            ' example, 6/4 gives tou = 2 and becomes 3/2.
            xxa = xxa / tou : yya = yya / tou
            If xxa >= 0 Then
                gyc = ""
            Else
                gyc = "-"
            End If
            ' The "#" pairs wrap the unsigned fraction and the sign goes in front, so a slope of
            ' -3/2 with intercept 1 becomes "y=-#3/2#x+1".
            monkotas(1) = "y=" & gyc & "#" & Math.Abs(xxa).ToString & "/" & yya.ToString & "#x"
            ' When the denominator reduces to 1, the slope prints as an integer, and slopes of 1
            ' and -1 lose the coefficient.
            If yya = 1 Then monkotas(1) = "y=" & xxa.ToString & "x"
            If (yya = 1) And (xxa = 1) Then monkotas(1) = "y=x"
            If (yya = 1) And (xxa = -1) Then monkotas(1) = "y=-x"
            If yyb < 0 Then
                monkotas(1) = monkotas(1) & yyb.ToString
            Else
                monkotas(1) = monkotas(1) & "+" & yyb.ToString
            End If

            ' The left end ans(1) is in -8..8, and the right end ans(2) lies 3 to 8 units further
            ' right.
            ans(1) = rnd.Next(0, 9)
            If rnd.Next(0, 2) < 1 Then
                ans(1) = -1 * ans(1)
            End If
            ans(2) = ans(1) + rnd.Next(3, 9)

            ' y-values at both ends; assigning them to Integer rounds any fraction, so they serve
            ' only for the range check.
            ans(3) = xxx * ans(1) / yyy + yyb
            ans(4) = xxx * ans(2) / yyy + yyb
            ' The Loop Until below accepts the draw only if the right end is under 9, both
            ' y-values are strictly between -9 and 9, and monkotas(1) differs from monkotas(3).
            pp = pp + 1
        Loop Until ans(2) < 9 And ans(3) > -9 And ans(3) < 9 And ans(4) > -9 And ans(4) < 9 And monkotas(3) <> monkotas(1)

        ' Converts x to pixels: pixel = 75 + (x + 10) * 25, so x = -2 gives 275.
        ans(5) = 50 + xa + (ans(1) + 10) * 25
        ans(6) = 50 + xa + (ans(2) + 10) * 25
        ' Converts y to pixels downward from 348; with slope 2/1, intercept 3 and x = -2, y = -1
        ' gives 348 + 100 - 75 = 373.
        ans(7) = 320 + ya - (ans(1) * xxx) / yyy * 25 - yyb * 25
        ans(8) = 320 + ya - (ans(2) * xxx) / yyy * 25 - yyb * 25
        g4.DrawLine(pen2b, ans(5), ans(7), ans(6), ans(8))

        ' A strict endpoint is drawn as an open circle (white fill and black outline) and an
        ' inclusive one as a filled dot. kh(4) copies the relation, but flips it when the slope is
        ' negative, because y then falls as x rises.
        Select Case rnd.Next(0, 2)
            Case 0
                kh(1) = "＜"
                g4.FillEllipse(Brushes.White, ans(5) - 4, ans(7) - 4, 8, 8)
                g4.DrawArc(pen1b, ans(5) - 4, ans(7) - 4, 8, 8, 0, 360)
                If xxx / yyy > 0 Then
                    kh(4) = "＜"
                Else
                    kh(4) = "＞"
                End If
            Case 1
                kh(1) = "≦"
                g4.FillEllipse(Brushes.Black, ans(5) - 4, ans(7) - 4, 8, 8)
                If xxx / yyy > 0 Then
                    kh(4) = "≦"
                Else
                    kh(4) = "≧"
                End If
        End Select
        ' The same choice for the right endpoint, filling kh(2) and kh(5).
        Select Case rnd.Next(0, 2)
            Case 0
                kh(2) = "＜"
                g4.FillEllipse(Brushes.White, ans(6) - 4, ans(8) - 4, 8, 8)
                g4.DrawArc(pen1b, ans(6) - 4, ans(8) - 4, 8, 8, 0, 360)
                If xxx / yyy > 0 Then
                    kh(5) = "＜"
                Else
                    kh(5) = "＞"
                End If
            Case 1
                kh(2) = "≦"
                g4.FillEllipse(Brushes.Black, ans(6) - 4, ans(8) - 4, 8, 8)
                If xxx / yyy > 0 Then
                    kh(5) = "≦"
                Else
                    kh(5) = "≧"
                End If
        End Select
        ' x-range text, for example "(-2＜x≦4)".
        kh(3) = "(" & ans(1).ToString & kh(1) & "x" & kh(2) & ans(2).ToString & ")"

        ' Exact y at the left end as the fraction (xxx*a + yyy*yyb)/yyy, reduced by a common
        ' divisor up to 100. For example, xxx=3, yyy=2, yyb=1 and a=1 give 5/2.
        xxa = xxx * ans(1) : yya = yyy : xxa = xxa + (yya * yyb) : tou = 1
        For i = 1 To 100
            If xxa Mod i = 0 And yya Mod i = 0 Then tou = i
        Next
        xxa = xxa / tou : yya = yya / tou
        ' When xxa is 0, every i divides it, so tou becomes yyy and yya becomes 1. The integer
        ' branch below then prints "0", and this "-" is never used.
        If xxa > 0 Then
            gyc = ""
        Else
            gyc = "-"
        End If
        ' Prints the value as a whole number when the denominator is 1, otherwise as a "#"-wrapped
        ' fraction, followed by the relation and "y".
        If yya = 1 Then
            kh(6) = xxa.ToString & kh(4) & "y"
        Else
            kh(6) = gyc & "#" & Math.Abs(xxa).ToString & "/" & yya.ToString & "#" & kh(4) & "y"
        End If
        ' Appends the right-end relation and value, giving text such as "-1≦y＜5", in the
        ' x-endpoint order.
        xxa = xxx * ans(2) : yya = yyy : xxa = xxa + (yya * yyb) : tou = 1
        For i = 1 To 100
            If xxa Mod i = 0 And yya Mod i = 0 Then tou = i
        Next
        xxa = xxa / tou : yya = yya / tou
        If xxa > 0 Then
            gyc = ""
        Else
            gyc = "-"
        End If
        If yya = 1 Then
            kh(6) = kh(6) & kh(5) & xxa.ToString
        Else
            kh(6) = kh(6) & kh(5) & gyc & "#" & Math.Abs(xxa).ToString & "/" & yya.ToString & "#"
        End If
        ' monkotas(2) holds the y-range answer for question 1.
        monkotas(2) = kh(6)

        ' Places the question-1 figure at the top left, scaled to 280×280.
        g.DrawImage(img4, 0, 10, 280, 280)
        mon = "　直線の式と，yの変域を求めなさい。"
        mondai(1) = mon
        Gyou2(0, 0, "１．", 5)
        Gyou2(20, 0, mon, 20)
        ' The answer strings are printed beside the figure only in the mode selected by
        ' RadioButton5.
        If RadioButton5.Checked = True Then
            Gyou2(320, 60, monkotas(1), 20)
            Gyou2(320, 100, monkotas(2), 20)
        End If


        ' Clears kh so that question 2 rebuilds every relation and range string.
        For i = 1 To 6
            kh(i) = ""
        Next

        xa = 25 : ya = 28
        ' Blank grid used as the space where the student draws the question-2 graph.
        For i = 0 To 20
            g2.DrawLine(pen, 50 + xa, 70 + i * 25 + ya, 550 + xa, 70 + i * 25 + ya)
            g2.DrawLine(pen, 50 + xa + i * 25, 70 + ya, 50 + i * 25 + xa, 570 + ya)
        Next
        g2.DrawLine(pen3b, 50 + xa, 320 + ya, 550 + xa, 320 + ya)
        g2.DrawLine(pen3b, 50 + xa + 250, 70 + ya, 300 + xa, 570 + ya)
        g2.DrawString(5, fntg, Brushes.Black, 280 + xa, 183 + ya)
        g2.DrawString(-5, fntg, Brushes.Black, 270 + xa, 433 + ya)
        g2.DrawString(5, fntg, Brushes.Black, 415 + xa, 324 + ya)
        g2.DrawString(-5, fntg, Brushes.Black, 161 + xa, 324 + ya)
        g2.DrawString("O", fntg, Brushes.Black, 280 + xa, 324 + ya)
        g2.DrawString("x", fntge, Brushes.Black, 553 + xa, 306 + ya)
        g2.DrawString("y", fntge, Brushes.Black, 293 + xa, 45 + ya)
        ' Places the blank grid below the question-1 figure.
        g.DrawImage(img2, 0, 325, 280, 280)


        ' The pg surface receives the answer graph for question 2.
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For i = 0 To 20
            pg.DrawLine(pen, 50 + xa, 70 + i * 25 + ya, 550 + xa, 70 + i * 25 + ya)
            pg.DrawLine(pen, 50 + xa + i * 25, 70 + ya, 50 + i * 25 + xa, 570 + ya)
        Next
        pg.DrawLine(pen3b, 50 + xa, 320 + ya, 550 + xa, 320 + ya)
        pg.DrawLine(pen3b, 50 + xa + 250, 70 + ya, 300 + xa, 570 + ya)
        pg.DrawString(5, fntg, Brushes.Black, 280 + xa, 183 + ya)
        pg.DrawString(-5, fntg, Brushes.Black, 270 + xa, 433 + ya)
        pg.DrawString(5, fntg, Brushes.Black, 415 + xa, 324 + ya)
        pg.DrawString(-5, fntg, Brushes.Black, 161 + xa, 324 + ya)
        pg.DrawString("O", fntg, Brushes.Black, 280 + xa, 324 + ya)
        pg.DrawString("x", fntge, Brushes.Black, 553 + xa, 306 + ya)
        pg.DrawString("y", fntge, Brushes.Black, 293 + xa, 45 + ya)
        ' Same draw-and-check loop as question 1. Its exit test compares monkotas(3) with
        ' monkotas(1), so the two questions never share an equation.
        Do
            xxx = rnd.Next(1, 11)
            yyy = rnd.Next(1, 6)
            If rnd.Next(0, 2) < 1 Then
                xxx = xxx
            Else
                xxx = -1 * xxx
            End If
            yyb = rnd.Next(1, 6)
            If rnd.Next(0, 2) < 2 Then
                yyb = yyb
            Else
                yyb = -1 * yyb
            End If
            xxa = xxx : yya = yyy : tou = 1
            For i = 1 To 16
                If xxa Mod i = 0 And yya Mod i = 0 Then tou = i
            Next
            xxa = xxa / tou : yya = yya / tou
            If xxa >= 0 Then
                gyc = ""
            Else
                gyc = "-"
            End If
            monkotas(3) = "y=" & gyc & "#" & Math.Abs(xxa).ToString & "/" & yya.ToString & "#x"
            If yya = 1 Then monkotas(3) = "y=" & xxa.ToString & "x"
            If (yya = 1) And (xxa = 1) Then monkotas(3) = "y=x"
            If (yya = 1) And (xxa = -1) Then monkotas(3) = "y=-x"
            If yyb < 0 Then
                monkotas(3) = monkotas(3) & yyb.ToString
            Else
                monkotas(3) = monkotas(3) & "+" & yyb.ToString
            End If

            ans(1) = rnd.Next(0, 9)
            If rnd.Next(0, 2) < 1 Then
                ans(1) = -1 * ans(1)
            End If
            ans(2) = ans(1) + rnd.Next(3, 9)

            ans(3) = xxx * ans(1) / yyy + yyb
            ans(4) = xxx * ans(2) / yyy + yyb
        Loop Until ans(2) < 9 And ans(3) > -9 And ans(3) < 9 And ans(4) > -9 And ans(4) < 9 And monkotas(3) <> monkotas(1)

        ' Same pixel mapping as question 1.
        ans(5) = 50 + xa + (ans(1) + 10) * 25
        ans(6) = 50 + xa + (ans(2) + 10) * 25
        ans(7) = 320 + ya - (ans(1) * xxx) / yyy * 25 - yyb * 25
        ans(8) = 320 + ya - (ans(2) * xxx) / yyy * 25 - yyb * 25
        pg.DrawLine(pen2b, ans(5), ans(7), ans(6), ans(8))

        Select Case rnd.Next(0, 2)
            Case 0
                kh(1) = "＜"
                pg.FillEllipse(Brushes.White, ans(5) - 4, ans(7) - 4, 8, 8)
                pg.DrawArc(pen1b, ans(5) - 4, ans(7) - 4, 8, 8, 0, 360)
                If xxx / yyy > 0 Then
                    kh(4) = "＜"
                Else
                    kh(4) = "＞"
                End If
            Case 1
                kh(1) = "≦"
                pg.FillEllipse(Brushes.Black, ans(5) - 4, ans(7) - 4, 8, 8)
                If xxx / yyy > 0 Then
                    kh(4) = "≦"
                Else
                    kh(4) = "≧"
                End If
        End Select
        Select Case rnd.Next(0, 2)
            Case 0
                kh(2) = "＜"
                pg.FillEllipse(Brushes.White, ans(6) - 4, ans(8) - 4, 8, 8)
                pg.DrawArc(pen1b, ans(6) - 4, ans(8) - 4, 8, 8, 0, 360)
                If xxx / yyy > 0 Then
                    kh(5) = "＜"
                Else
                    kh(5) = "＞"
                End If
            Case 1
                kh(2) = "≦"
                pg.FillEllipse(Brushes.Black, ans(6) - 4, ans(8) - 4, 8, 8)
                If xxx / yyy > 0 Then
                    kh(5) = "≦"
                Else
                    kh(5) = "≧"
                End If
        End Select
        ' Both kh(3) and kh(6) are built so that either one can serve as the stated range.
        kh(3) = "(" & ans(1).ToString & kh(1) & "x" & kh(2) & ans(2).ToString & ")"

        xxa = xxx * ans(1) : yya = yyy : xxa = xxa + (yya * yyb) : tou = 1
        For i = 1 To 100
            If xxa Mod i = 0 And yya Mod i = 0 Then tou = i
        Next
        xxa = xxa / tou : yya = yya / tou
        If xxa > 0 Then
            gyc = ""
        Else
            gyc = "-"
        End If
        If yya = 1 Then
            kh(6) = xxa.ToString & kh(4) & "y"
        Else
            kh(6) = gyc & "#" & Math.Abs(xxa).ToString & "/" & yya.ToString & "#" & kh(4) & "y"
        End If
        ' suu keeps the left-end denominator so that the range format can check both ends.
        suu = yya

        xxa = xxx * ans(2) : yya = yyy : xxa = xxa + (yya * yyb) : tou = 1
        For i = 1 To 100
            If xxa Mod i = 0 And yya Mod i = 0 Then tou = i
        Next
        xxa = xxa / tou : yya = yya / tou
        If xxa > 0 Then
            gyc = ""
        Else
            gyc = "-"
        End If
        If yya = 1 Then
            kh(6) = kh(6) & kh(5) & xxa.ToString
        Else
            kh(6) = kh(6) & kh(5) & gyc & "#" & Math.Abs(xxa).ToString & "/" & yya.ToString & "#"
        End If
        ' A coin flip states the range either in x or in y. The y form uses plain parentheses only
        ' when both ends are integers; otherwise Í and Ì wrap it.
        If rnd.Next(0, 2) < 1 Then
            monkotas(4) = kh(3)
        Else
            If yya = 1 And suu = 1 Then
                monkotas(4) = "(" & kh(6) & ")"
            Else
                monkotas(4) = "Í" & kh(6) & "Ì"
            End If
        End If
        ' The answer graph is shown only when RadioButton5 is checked.
        If RadioButton5.Checked = True Then g.DrawImage(pic, 300, 325, 280, 280)
        pen.Dispose()

        PictureBox1.Image = img

        ' Question 2 joins the equation and the range, e.g. "y=2x+3(-2＜x≦4)".
        mon = "　" & monkotas(3) & monkotas(4) & "のグラフを書きなさい。"
        mondai(2) = mon
        Gyou2(0, 290, "２．", 5)
        Gyou2(20, 290, mon, 20)

    End Sub
    ''' <summary>
    ''' Each question draws a full line through the grid from a random slope and intercept, and
    ''' states it in the form ax+by=c with a positive x coefficient.
    ''' </summary>
    Public Sub Mon7()
        syoki()
        Dim xxx, yyy, xxa, xxb, yya, yyb, ans(6), tou, xa, ya, suu As Integer
        Dim gyc As String

        moniti(1) = 1
        ' Clears monkotas(3), since this method fills only monkotas(1) and monkotas(2).
        monkotas(3) = ""

        xa = 25 : ya = 28
        Dim pen As Pen = New Pen(Color.Black, 1)
        pen.DashStyle = Drawing2D.DashStyle.Dot

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 610)
        g4.FillRectangle(Brushes.White, 0, 0, 600, 610)
        pg.FillRectangle(Brushes.White, 0, 0, 600, 610)

        ' Here the intercept's sign is also chosen by coin flip.
        xxx = rnd.Next(1, 11)
        yyy = rnd.Next(1, 6)
        If rnd.Next(0, 2) < 1 Then
            xxx = xxx
        Else
            xxx = -1 * xxx
        End If
        xxa = xxx : yya = yyy
        yyb = rnd.Next(1, 6)
        If rnd.Next(0, 2) < 1 Then
            yyb = yyb
        Else
            yyb = -1 * yyb
        End If
        ' Reduces xxx/yyy by their largest common divisor up to 16.
        tou = 1
        For i = 1 To 16
            If xxa Mod i = 0 And yya Mod i = 0 Then tou = i
        Next
        xxa = xxa / tou : yya = yya / tou
        ' Negates all three values so the x coefficient is positive. Both the equation text and
        ' the drawn line use the negated yyb, so they stay consistent. For example, xxx=-4, yyy=2
        ' and yyb=3 become 2, -1 and -3.
        If xxa < 0 Then
            xxa = -1 * xxa
            yya = -1 * yya
            yyb = -1 * yyb
        End If

        ' An x coefficient of 1 prints as a bare "x".
        If xxa = 1 Then
            monkotas(1) = "x"
        Else
            monkotas(1) = xxa.ToString & "x"
        End If
        ' The equation comes from y = (xxa/yya)x + yyb rewritten as xxa*x - yya*y = -yyb*yya, so
        ' the y coefficient is -yya.
        Select Case -1 * yya
            Case Is < -1
                monkotas(1) = monkotas(1) & (-1 * yya).ToString & "y"
            Case -1
                monkotas(1) = monkotas(1) & "-y"
            Case 0
                monkotas(1) = monkotas(1)
            Case 1
                monkotas(1) = monkotas(1) & "+y"
            Case Is > 1
                monkotas(1) = monkotas(1) & "+" & (-1 * yya).ToString & "y"
        End Select
        ' The constant is -yyb*yya; the example above gives 2x+y=-3.
        Select Case -1 * yyb * yya
            Case Is < 0
                monkotas(1) = monkotas(1) & "=" & (-1 * yyb * yya).ToString
            Case 0
                monkotas(1) = monkotas(1) & "=0"
            Case Is > 0
                monkotas(1) = monkotas(1) & "=" & (-1 * yyb * yya).ToString
        End Select

        ' Pixel y-values at x = -10 and x = +10: 348 - 25*(slope*x + yyb). With slope -2 and
        ' intercept -3, these are 348 - 25*17 and 348 - 25*(-23).
        ans(5) = 10 * xxx * 25 / yyy + 70 + ya + 250 - 25 * yyb
        ans(6) = -10 * xxx * 25 / yyy + 70 + ya + 250 - 25 * yyb
        g4.DrawLine(pen2b, 50 + xa, ans(5), 550 + xa, ans(6))
        ' The line can run far outside the grid, so everything outside the box 75..575 by 98..598
        ' is painted white again.
        g4.FillRectangle(Brushes.White, 0, 0, 600, 70 + ya - 1)
        g4.FillRectangle(Brushes.White, 0, 0, 50 + xa - 1, 600)
        g4.FillRectangle(Brushes.White, 550 + xa + 1, 0, 600, 600)
        g4.FillRectangle(Brushes.White, 0, 570 + ya + 1, 600, 600)

        ' The grid is drawn after the line, so the dotted lines sit on top of it.
        For i = 0 To 20
            g4.DrawLine(pen, 50 + xa, 70 + i * 25 + ya, 550 + xa, 70 + i * 25 + ya)
            g4.DrawLine(pen, 50 + xa + i * 25, 70 + ya, 50 + i * 25 + xa, 570 + ya)
        Next
        g4.DrawLine(pen3b, 50 + xa, 320 + ya, 550 + xa, 320 + ya)
        g4.DrawLine(pen3b, 50 + xa + 250, 70 + ya, 300 + xa, 570 + ya)
        g4.DrawString(5, fntg, Brushes.Black, 280 + xa, 183 + ya)
        g4.DrawString(-5, fntg, Brushes.Black, 270 + xa, 433 + ya)
        g4.DrawString(5, fntg, Brushes.Black, 415 + xa, 324 + ya)
        g4.DrawString(-5, fntg, Brushes.Black, 161 + xa, 324 + ya)
        g4.DrawString("O", fntg, Brushes.Black, 280 + xa, 324 + ya)
        g4.DrawString("x", fntge, Brushes.Black, 553 + xa, 306 + ya)
        g4.DrawString("y", fntge, Brushes.Black, 293 + xa, 45 + ya)
        ' Places the question-1 figure at the top left.
        g.DrawImage(img4, 0, 10, 280, 280)


        Dim mon As String
        mon = "　グラフの2元1次方程式を答えなさい。"
        mondai(1) = mon
        Gyou2(0, 0, "１．", 5)
        Gyou2(20, 0, mon, 20)
        ' Shows the equation answer only while RadioButton5 is checked.
        If RadioButton5.Checked = True Then Gyou2(320, 60, monkotas(1), 20)

        ' Blank answer grid for question 2, placed below question 1.
        For i = 0 To 20
            g2.DrawLine(pen, 50 + xa, 70 + i * 25 + ya, 550 + xa, 70 + i * 25 + ya)
            g2.DrawLine(pen, 50 + xa + i * 25, 70 + ya, 50 + i * 25 + xa, 570 + ya)
        Next
        g2.DrawLine(pen3b, 50 + xa, 320 + ya, 550 + xa, 320 + ya)
        g2.DrawLine(pen3b, 50 + xa + 250, 70 + ya, 300 + xa, 570 + ya)
        g2.DrawString(5, fntg, Brushes.Black, 280 + xa, 183 + ya)
        g2.DrawString(-5, fntg, Brushes.Black, 270 + xa, 433 + ya)
        g2.DrawString(5, fntg, Brushes.Black, 415 + xa, 324 + ya)
        g2.DrawString(-5, fntg, Brushes.Black, 161 + xa, 324 + ya)
        g2.DrawString("O", fntg, Brushes.Black, 280 + xa, 324 + ya)
        g2.DrawString("x", fntge, Brushes.Black, 553 + xa, 306 + ya)
        g2.DrawString("y", fntge, Brushes.Black, 293 + xa, 45 + ya)
        g.DrawImage(img2, 10, 310, 280, 280)


        ' The second equation is built the same way and independently; only its text is asked, and
        ' its line goes on pg as the answer.
        xxx = rnd.Next(1, 11)
        yyy = rnd.Next(1, 6)
        If rnd.Next(0, 2) < 1 Then
            xxx = xxx
        Else
            xxx = -1 * xxx
        End If
        xxa = xxx : yya = yyy
        yyb = rnd.Next(1, 6)
        If rnd.Next(0, 2) < 1 Then
            yyb = yyb
        Else
            yyb = -1 * yyb
        End If
        tou = 1
        For i = 1 To 16
            If xxa Mod i = 0 And yya Mod i = 0 Then tou = i
        Next
        xxa = xxa / tou : yya = yya / tou
        If xxa < 0 Then
            xxa = -1 * xxa
            yya = -1 * yya
            yyb = -1 * yyb
        End If

        If xxa = 1 Then
            monkotas(2) = "x"
        Else
            monkotas(2) = xxa.ToString & "x"
        End If
        Select Case -1 * yya
            Case Is < -1
                monkotas(2) = monkotas(2) & (-1 * yya).ToString & "y"
            Case -1
                monkotas(2) = monkotas(2) & "-y"
            Case 0
                monkotas(2) = monkotas(2)
            Case 1
                monkotas(2) = monkotas(2) & "+y"
            Case Is > 1
                monkotas(2) = monkotas(2) & "+" & (-1 * yya).ToString & "y"
        End Select
        Select Case -1 * yyb * yya
            Case Is < 0
                monkotas(2) = monkotas(2) & "=" & (-1 * yyb * yya).ToString
            Case 0
                monkotas(2) = monkotas(2) & "=0"
            Case Is > 0
                monkotas(2) = monkotas(2) & "=" & (-1 * yyb * yya).ToString
        End Select

        ans(5) = 10 * xxx * 25 / yyy + 70 + ya + 250 - 25 * yyb
        ans(6) = -10 * xxx * 25 / yyy + 70 + ya + 250 - 25 * yyb
        ' The answer line is clipped and over-gridded the same way as question 1.
        pg.DrawLine(pen2b, 50 + xa, ans(5), 550 + xa, ans(6))
        pg.FillRectangle(Brushes.White, 0, 0, 600, 70 + ya - 1)
        pg.FillRectangle(Brushes.White, 0, 0, 50 + xa - 1, 600)
        pg.FillRectangle(Brushes.White, 550 + xa + 1, 0, 600, 600)
        pg.FillRectangle(Brushes.White, 0, 570 + ya + 1, 600, 600)

        For i = 0 To 20
            pg.DrawLine(pen, 50 + xa, 70 + i * 25 + ya, 550 + xa, 70 + i * 25 + ya)
            pg.DrawLine(pen, 50 + xa + i * 25, 70 + ya, 50 + i * 25 + xa, 570 + ya)
        Next
        pg.DrawLine(pen3b, 50 + xa, 320 + ya, 550 + xa, 320 + ya)
        pg.DrawLine(pen3b, 50 + xa + 250, 70 + ya, 300 + xa, 570 + ya)
        pg.DrawString(5, fntg, Brushes.Black, 280 + xa, 183 + ya)
        pg.DrawString(-5, fntg, Brushes.Black, 270 + xa, 433 + ya)
        pg.DrawString(5, fntg, Brushes.Black, 415 + xa, 324 + ya)
        pg.DrawString(-5, fntg, Brushes.Black, 161 + xa, 324 + ya)
        pg.DrawString("O", fntg, Brushes.Black, 280 + xa, 324 + ya)
        pg.DrawString("x", fntge, Brushes.Black, 553 + xa, 306 + ya)
        pg.DrawString("y", fntge, Brushes.Black, 293 + xa, 45 + ya)
        ' The answer graph appears at the right only while RadioButton5 is checked.
        If RadioButton5.Checked = True Then g.DrawImage(pic, 300, 310, 280, 280)
        pen.Dispose()

        PictureBox1.Image = img

        ' Question 2 asks for the graph of monkotas(2).
        mon = "　方程式" & monkotas(2) & "のグラフを書きなさい。"
        mondai(2) = mon
        Gyou2(0, 290, "２．", 5)
        Gyou2(20, 290, mon, 20)
    End Sub

End Class
