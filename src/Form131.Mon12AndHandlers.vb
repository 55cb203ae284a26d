' Builds graphing problems on a form: Mon12 picks two random straight lines, draws them on a
' dotted grid in img4, and keeps their equations and crossing point as text, while the button
' handlers run the other generators, reveal answers, reopen Form132 or copy the picture. The
' generators leave their results in shared fields (moniti, mondai, monkotas) that Button12_Click
' later reads to lay out the answer sheet, so a generator must run before Button12. Text is placed
' through Gyou2, shapes are drawn with g, and the result is shown by assigning img to PictureBox1.
Partial Public Class Form131
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws whole pairs of lines again until the two lines meet at a point with whole-number
    ''' coordinates. Each line passes through one random point with x from 2 to 7 and one with x
    ''' from -7 to -2, so its slope is always defined.
    ''' </summary>
    Public Sub Mon12()
        syoki()

        Dim py As Integer, px As Integer
        Dim y(6) As Integer
        Dim s1, s11, s25 As String
        Dim ibunsi, ibunbo, ibunbo2, i1 As Integer
        Dim a, b, c, d, e, f As Integer
        Dim a1, b1, c1, d1, f1, g1, h1 As Integer
        Dim a2, b2, c2, d2 As Integer
        Dim g11 As Integer
        Dim p21, p22 As Boolean
        ' Dotted pen for the grid; it is disposed at the end of the method.
        Dim penK As New System.Drawing.Pen(Color.Black, 1)
        penK.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot

        ' Tells Button12_Click to use its single-question layout, case 4.
        moniti(1) = 4
        g3.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g4.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Do
            Do
                a = rnd.Next(2, 8)
                b = rnd.Next(0, 8)
                c = -1 * rnd.Next(2, 8)
                d = -1 * rnd.Next(2, 8)
                ' Slope as e/f = (d-b)/(c-a), with f made positive so the sign sits in the
                ' numerator. For points (3,1) and (-3,-5): e=-6, f=-6, flipped to 6/6, reduced to
                ' 1/1, which gives "y=x".
                e = d - b
                f = c - a
                If f < 0 Then
                    e = -1 * e : f = -1 * f
                End If
                ibunbo = 1
                ' Keeps the largest i1 that divides both values, which is their greatest common
                ' divisor, so dividing leaves e/f in lowest terms. A negative e still gives Mod 0
                ' for its divisors.
                For i1 = 1 To f
                    If e Mod i1 = 0 And f Mod i1 = 0 Then ibunbo = i1
                Next
                e = e \ ibunbo
                f = f \ ibunbo
                If f = 1 Then
                    ' A denominator of 1 prints as a whole coefficient, and 1 and -1 print without
                    ' a digit. Other slopes use the "#n/d#" fraction form with the sign outside.
                    monkotas(1) = e.ToString + "x"
                    If e = -1 Then monkotas(1) = "-x"
                    If e = 1 Then monkotas(1) = "x"
                Else
                    If e < 0 Then
                        monkotas(1) = "-#" & (Math.Abs(e)).ToString & "/" & f.ToString + "#x"
                    Else
                        monkotas(1) = "#" & (Math.Abs(e)).ToString & "/" & f.ToString + "#x"
                    End If
                End If
                monkotas(1) = "y=" & monkotas(1)
                a1 = e
                b1 = f
                ' Intercept b - slope*a over the common denominator c-a. For the points above: e =
                ' 1*(-6) - (-6)*3 = 12 and f = -6, flipped to -12/6 and reduced to -2, which gives
                ' "y=x-2".
                e = b * (c - a) - (d - b) * a
                f = c - a
                If f < 0 Then
                    e = -1 * e : f = -1 * f
                End If
                ibunbo = 1
                ' This divisor search runs to 100 whatever f is, unlike the slope search, which
                ' stops at f.
                For i1 = 1 To 100
                    If e Mod i1 = 0 And f Mod i1 = 0 Then ibunbo = i1
                Next
                e = e \ ibunbo
                f = f \ ibunbo
                ' A zero intercept drops the term. A positive intercept gets an explicit "+" so it
                ' can be appended directly after the x term.
                If f = 1 Then
                    If e < 0 Then
                        s11 = e.ToString
                    Else
                        s11 = "+" & e.ToString
                    End If
                    If e = 0 Then s11 = ""
                Else
                    If e < 0 Then
                        s11 = "-#" & (Math.Abs(e)).ToString & "/" & f.ToString + "#"
                    Else
                        s11 = "+#" & (Math.Abs(e)).ToString & "/" & f.ToString + "#"
                    End If
                    If e = 0 Then s11 = ""
                End If
                monkotas(1) = monkotas(1) + s11
                If a = c Then monkotas(1) = "x=" + a.ToString
                If b = d Then monkotas(1) = "y=" + b.ToString
                c1 = e
                d1 = f
            Loop While b1 >= 10 Or d1 >= 10 Or b = 0 Or a = 0 Or d1 <> 1
            py = 25
            px = 28
            g4.FillRectangle(Brushes.White, 0, 0, 600, 600)
            ' Pixel rows where the line leaves the grid at x=-10 and x=+10. The centre row is
            ' 70+px+250 and one unit is 25 pixels. For slope 1 and intercept -2: y(5) = 250+348+50
            ' = 648 and y(6) = -250+348+50 = 148. Rows past the grid are trimmed later.
            y(5) = CInt(10 * a1 * 25 / b1 + 70 + px + 250 - 25 * c1 / d1)
            y(6) = CInt(-10 * a1 * 25 / b1 + 70 + px + 250 - 25 * c1 / d1)
            g4.DrawLine(pen2b, 50 + py, y(5), 550 + py, y(6))

            px = 28
            py = 25
            Do
                f1 = rnd.Next(2, 8)
                g1 = -1 * rnd.Next(2, 8)
                g11 = -1 * rnd.Next(2, 8)
                ' The second line uses the same steps, through the points (f1,g1) and (g11,h1).
                h1 = rnd.Next(0, 7)
                e = h1 - g1
                f = g11 - f1
                If f < 0 Then
                    e = -1 * e : f = -1 * f
                End If
                ibunbo = 1
                For i1 = 1 To f
                    If e Mod i1 = 0 And f Mod i1 = 0 Then ibunbo = i1
                Next
                e = e \ ibunbo : f = f \ ibunbo
                If f = 1 Then
                    monkotas(2) = e.ToString + "x"
                    If e = -1 Then monkotas(2) = "-x"
                    If e = 1 Then monkotas(2) = "x"
                Else
                    If e < 0 Then
                        monkotas(2) = "-#" & (Math.Abs(e)).ToString & "/" & f.ToString + "#x"
                    Else
                        monkotas(2) = "#" & (Math.Abs(e)).ToString & "/" & f.ToString + "#x"
                    End If
                End If
                monkotas(2) = "y=" & monkotas(2)
                a2 = e : b2 = f
                e = g1 * (g11 - f1) - (h1 - g1) * f1
                f = g11 - f1
                If f < 0 Then
                    e = -1 * e : f = -1 * f
                End If
                ibunbo = 1
                For i1 = 1 To 100
                    If e Mod i1 = 0 And f Mod i1 = 0 Then ibunbo = i1
                Next
                e = e \ ibunbo : f = f \ ibunbo
                If f = 1 Then
                    If e < 0 Then
                        s25 = e.ToString
                    Else
                        s25 = "+" & e.ToString
                    End If
                    If e = 0 Then s25 = ""
                Else
                    If e < 0 Then
                        s25 = "-#" & (Math.Abs(e)).ToString & "/" & f.ToString + "#"
                    Else
                        s25 = "+#" & (Math.Abs(e)).ToString & "/" & f.ToString + "#"
                    End If
                    If e = 0 Then s25 = ""
                End If
                monkotas(2) = monkotas(2) + s25
                If f1 = g11 Then monkotas(2) = "x=" + f1.ToString
                If g1 = h1 Then monkotas(2) = "y=" + g1.ToString
                c2 = e
                d2 = f
            Loop While b2 >= 10 Or d2 >= 10 Or f1 = 0 Or g1 = 0 Or d2 <> 1
            y(3) = CInt(10 * a2 * 25 / b2 + 70 + px + 250 - 25 * c2 / d2)
            y(4) = CInt(-10 * a2 * 25 / b2 + 70 + px + 250 - 25 * c2 / d2)
            g4.DrawLine(pen2b, 50 + py, y(3), 550 + py, y(4))

            ' Paints the four margins around the 500-pixel square white, clipping both lines where
            ' they run past the top or bottom of the grid.
            g4.FillRectangle(Brushes.White, 0, 0, 600, 70 + px - 1)
            g4.FillRectangle(Brushes.White, 0, 0, 50 + py - 1, 600)
            g4.FillRectangle(Brushes.White, 550 + py + 1, 0, 600, 600)
            g4.FillRectangle(Brushes.White, 0, 570 + px + 1, 600, 600)
            ' Draws 21 dotted lines each way, 25 pixels (one unit) apart. The axes drawn next sit
            ' on the middle lines, at 320+px and 300+py.
            For j1 = 0 To 20
                g4.DrawLine(penK, 50 + py, 70 + j1 * 25 + px, 550 + py, 70 + j1 * 25 + px)
                g4.DrawLine(penK, 50 + py + j1 * 25, 70 + px, 50 + j1 * 25 + py, 570 + px)
            Next
            ' グラフを描く
            g4.DrawLine(pen3b, 50 + py, 320 + px, 550 + py, 320 + px)
            g4.DrawLine(pen3b, 50 + py + 250, 70 + px, 300 + py, 570 + px)
            ' The labels sit 125 pixels, five units, from the origin.
            g4.DrawString("5", fntg, Brushes.Black, 280 + py, 183 + px)
            g4.DrawString("-5", fntg, Brushes.Black, 270 + py, 433 + px)
            g4.DrawString("5", fntg, Brushes.Black, 415 + py, 324 + px)
            g4.DrawString("-5", fntg, Brushes.Black, 161 + py, 324 + px)
            g4.DrawString("O", fntg, Brushes.Black, 280 + py, 324 + px)
            g4.DrawString("x", fntge, Brushes.Black, 553 + py, 306 + px)
            g4.DrawString("y", fntge, Brushes.Black, 293 + py, 45 + px)
            ' The full-size graph also goes onto the question page; each retry paints it again
            ' over the last.
            g.DrawImage(img4, -20, 60, 550, 550)
            p21 = False
            ' Intersection x = (k2-k1)/(m1-m2), with each slope m = a/b and intercept k = c/d
            ' brought over one denominator. For y=x-2 and y=-x+4: e = 1*1*(4-(-2)) = 6 and f =
            ' 1*1*(1-(-1)) = 2, so x = 3.
            e = b1 * b2 * (c2 * d1 - c1 * d2)
            f = d1 * d2 * (a1 * b2 - a2 * b1)
            ' Parallel lines make f zero. ibunbo2 then becomes 0, so the outer loop condition
            ' fails and a new pair is drawn.
            If f < 0 Then
                e = -1 * e : f = -1 * f
            End If
            ibunbo = 1
            For i1 = 1 To 100
                If e Mod i1 = 0 And f Mod i1 = 0 Then ibunbo = i1
            Next
            e = e \ ibunbo : f = f \ ibunbo
            ' A second reduction pass divides out any common factor that the first pass left
            ' behind.
            ibunbo = 1
            For i1 = 1 To 100
                If e Mod i1 = 0 And f Mod i1 = 0 Then ibunbo = i1
            Next
            e = e \ ibunbo : f = f \ ibunbo
            If f = 1 Then
                monkotas(3) = e.ToString
            Else
                If e < 0 Then
                    monkotas(3) = "-#" & Math.Abs(e) & "/" & f.ToString & "#"
                Else
                    monkotas(3) = "#" & Math.Abs(e) & "/" & f.ToString & "#"
                End If
                ' p21 marks a fractional x. A zero numerator is written as plain "0" instead.
                p21 = True
                If e = 0 Then
                    monkotas(3) = "0"
                    p21 = False
                End If
            End If
            ibunsi = e
            ibunbo2 = f
            p22 = False
            ' Intersection y = m1*x + k1 over the same denominator. For the example: e = 1*4*1*1 -
            ' (-2)*(-1)*1*1 = 2 and f = 2, so y = 1, and indeed 3-2 = 1.
            e = a1 * c2 * d1 * b2 - c1 * a2 * b1 * d2
            f = d1 * d2 * (a1 * b2 - a2 * b1)
            If f < 0 Then
                e = -1 * e : f = -1 * f
            End If
            ibunbo = 1
            For i1 = 1 To 100
                If e Mod i1 = 0 And f Mod i1 = 0 Then ibunbo = i1
            Next
            e = e \ ibunbo : f = f \ ibunbo
            ibunbo = 1
            For i1 = 1 To 100
                If e Mod i1 = 0 And f Mod i1 = 0 Then ibunbo = i1
            Next
            e = e \ ibunbo : f = f \ ibunbo
            If f = 1 Then
                monkotas(4) = e.ToString
            Else
                If e < 0 Then
                    monkotas(4) = "-#" & Math.Abs(e) & "/" & f.ToString & "#"
                Else
                    monkotas(4) = "#" & Math.Abs(e) & "/" & f.ToString & "#"
                End If
                p22 = True
                If e = 0 Then
                    monkotas(4) = "0"
                    p22 = False
                End If
            End If
            ' Ordinary brackets are used when neither coordinate is a fraction, otherwise the Í/Ì
            ' pair. The outer loop only exits with whole coordinates, so the stored answer reads
            ' like "交点(3,1)".
            If p21 = False And p22 = False Then
                monkotas(5) = "交点(" & monkotas(3) + "," + monkotas(4) & ")"
            Else
                monkotas(5) = "交点Í" & monkotas(3) + "," + monkotas(4) & "Ì"
            End If
        Loop While ibunbo2 >= 10 Or f >= 10 Or ibunbo2 <> 1 Or f <> 1
        s1 = "2直線の式と交点の座標を求めなさい。"
        mondai(1) = s1

        ' The question always appears. The equations and the crossing point appear at once only
        ' when RadioButton5 is checked, otherwise they wait for Button12.
        Gyou2(0, 0, s1, 20)
        If RadioButton5.Checked = True Then
            Gyou2(30, 40, "式 " & monkotas(1) & "と" & monkotas(2) & " " & monkotas(5), 20)
        End If
        PictureBox1.Image = img
        penK.Dispose()
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        ' Closing first makes Show bring up the default Form132 instance anew, rather than just
        ' reactivating a form that is already open.
        Form132.Close()
        Form132.Show()
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim msg As String = "クリックボードにコピーしますか？"
        Dim btns As MessageBoxButtons = MessageBoxButtons.YesNo
        Dim icon As MessageBoxIcon = MessageBoxIcon.Information
        Dim ret As DialogResult = MessageBox.Show(msg, "", btns, icon)
        If ret = System.Windows.Forms.DialogResult.Yes Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    ' The True argument keeps the image on the clipboard after the application
                    ' exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Mon1()

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Mon2()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Mon3()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Mon4()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Mon6()

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Mon5()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Mon7()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Mon8()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Mon9()
    End Sub

    ''' <summary>
    ''' Button numbers and generator numbers differ from here on: Button11 runs Mon10, Button15 runs
    ''' Mon11, and Button16 runs Mon12.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Mon10()

    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        Dim i As Integer

        ' Copies 101 entries, indexes 0 to 100, from stkota into monstkota.
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next

        ' Blanks the page, 10 pixels taller than the generators clear, before the answer layout is
        ' drawn.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' moniti(1), set by the last generator, decides how many answer strings of question 1 go
        ' on the right: one for case 1, five for case 2, two for case 3. Question 2 is drawn in
        ' the lower half from img2 and pic. Case 4 has one question: the two lines and their
        ' crossing go under it, over the graph.
        Select Case moniti(1)
            Case 1
                g.DrawImage(img4, 0, 10, 280, 280)
                Gyou2(0, 0, "１．", 5)
                Gyou2(20, 0, mondai(1), 20)
                Gyou2(320, 60, monkotas(1), 20)
                g.DrawImage(img2, 0, 310, 280, 280)
                g.DrawImage(pic, 300, 310, 280, 280)
                Gyou2(0, 290, "２．", 5)
                Gyou2(20, 290, mondai(2), 20)
            Case 2
                g.DrawImage(img4, 0, 10, 280, 280)
                Gyou2(0, 0, "１．", 5)
                Gyou2(20, 0, mondai(1), 20)
                Gyou2(320, 60, monkotas(1), 20)
                Gyou2(320, 100, monkotas(2), 20)
                Gyou2(320, 140, monkotas(3), 20)
                Gyou2(320, 180, monkotas(4), 20)
                Gyou2(320, 220, monkotas(5), 20)
                g.DrawImage(img2, 0, 310, 280, 280)
                g.DrawImage(pic, 300, 310, 280, 280)
                Gyou2(0, 290, "２．", 5)
                Gyou2(20, 290, mondai(2), 20)

            Case 3
                g.DrawImage(img4, 0, 10, 280, 280)
                Gyou2(0, 0, "１．", 5)
                Gyou2(20, 0, mondai(1), 20)
                Gyou2(320, 60, monkotas(1), 20)
                Gyou2(320, 100, monkotas(2), 20)
                g.DrawImage(img2, 0, 325, 280, 280)
                g.DrawImage(pic, 300, 325, 280, 280)
                Gyou2(0, 290, "２．", 5)
                Gyou2(20, 290, mondai(2), 20)
            Case 4
                ' Uses the same position and size as Mon12 used, so the graph lands where it
                ' already was on the question page.
                g.DrawImage(img4, -20, 60, 550, 550)
                Gyou2(0, 0, mondai(1), 20)
                Gyou2(30, 40, "式 " + monkotas(1) + "と" + monkotas(2) + " " + monkotas(5), 20)
        End Select

        PictureBox1.Image = img
        ' Once the answers are shown the button hides itself. The radio buttons are set so that
        ' the next problem generated shows its answers straight away, as Mon12 checks
        ' RadioButton5.
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Mon11()

    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Mon12()

    End Sub

End Class
