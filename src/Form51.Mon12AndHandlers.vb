' Generates and shows a sheet of ten random problems that multiply and divide single-term
' expressions, and passes that sheet on to other forms. Mon12 fills the shared arrays monst
' (problems), mkota (answers) and stkota (rewritten products and answer copies), then draws them
' through Gyou2 onto the image that PictureBox1 shows. The forwarding handlers copy those arrays
' into mondai, monkotas, moniti and monstkota before reopening a target form, so a sheet must be
' generated first. The other buttons run the generators Mon1 to Mon11, show answers, copy the
' picture, or check the digit-only text boxes for values 1 to 10 before opening Form56 or Form57.
Partial Public Class Form51
    Inherits System.Windows.Forms.Form

    '問題回答格納
    Public Sub Mon12()

        ' syoki runs before anything is written. miti(1) is then set to 22, and the forwarding
        ' handlers copy it into moniti.
        syoki()
        miti(1) = 22

        ' Paints the whole 600 by 610 drawing area white, so no text from the previous sheet stays
        ' visible under the new one.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' Index 0 holds the heading. The ten problems use indices 1 to 10 of monst, mkota and
        ' stkota.
        monst(0) = "次の計算をしなさい。"

        'ここから12一次式の乗法・除法

        Dim d1, d2, d3, d4, d5, d6, d7, d8, d9, d10, d11, d12, d13, d14, d15, d16, d17, d18, d19 As String
        Dim a, b, c, n, d As Integer

        Dim mo As Integer
        ' Each pass builds one problem at index mo. It sets monst(mo), mkota(mo), stkota(mo), and
        ' the answer copy and blank slot at mo+10 and mo+20.
        For mo = 1 To 10


            ' The pieces are cleared on each pass. d1, d2, d7 and d10 are reassigned below in
            ' every pass, because a, b and c are never zero, so one of their Case branches always
            ' matches.
            d1 = ""
            d2 = ""
            d3 = ""
            d6 = ""
            d4 = ""
            d5 = ""
            d7 = ""

            d8 = ""
            d9 = ""
            d10 = ""
            d11 = ""
            d12 = ""
            d13 = ""

            ' n runs from 0 to 9, so the letters x, y, z and a, b, c are each chosen half the
            ' time.
            n = rnd.Next(0, 10)


            If 0 <= n AndAlso n <= 4 Then

                d3 = "x"
                d4 = "y"
                d5 = "z"


            ElseIf 5 <= n AndAlso n <= 9 Then

                d3 = "a"
                d4 = "b"
                d5 = "c"


            End If

            ' a, b and c each get a size from 1 to 9 and a sign picked with even odds. The loop
            ' retries until b divides a*c exactly. For example, a=3, b=2, c=5 gives 15 Mod 2 = 1
            ' and is retried, while a=-6, b=4, c=2 gives -12 Mod 4 = 0 and is kept.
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
            Loop Until a * c Mod b = 0 And Math.Abs(a * c / b) < 100

            'a
            Select Case a
                ' Builds the first term from a, the two letters and the "~" marker. A negative
                ' coefficient is put in parentheses, -1 shows as a bare minus, and 1 is left out.
                ' For example, a=-6 with x and y gives "(-6xy~)".
                Case Is < -1
                    d1 = "(" & a.ToString & d3 & d4 & "~" & ")"
                Case -1
                    d1 = "(" & "-" & d3 & d4 & "~" & ")"
                Case 1
                    d1 = d3 & d4 & "~"
                Case Is > 1
                    d1 = a.ToString & d3 & d4 & "~"
            End Select
            'b
            Select Case b
                ' Builds the divisor the same way as the first term, but without the marker. For
                ' example, b=4 gives "4xy".
                Case Is < -1
                    d2 = "(" & b.ToString & d3 & d4 & ")"
                Case -1
                    d2 = "(" & "-" & d3 & d4 & ")"
                Case 1
                    d2 = d3 & d4
                Case Is > 1
                    d2 = b.ToString & d3 & d4
            End Select

            'b
            Select Case b
                ' Writes the reciprocal of the divisor in the "#1/…#" form used in stkota. For a
                ' negative b, the minus moves in front and the whole is enclosed between the Í and
                ' Ì markers. For example, b=4 gives "#1/4xy#", and b=-4 gives "Í-#1/4xy#Ì".
                Case Is < -1
                    d10 = "Í-#1/" & (-1 * b).ToString & d3 & d4 & "#Ì"
                Case -1
                    d10 = "Í-#1/" & d3 & d4 & "#Ì"
                Case 1
                    d10 = "#1/" & d3 & d4 & "#"
                Case Is > 1
                    d10 = "#1/" & b.ToString & d3 & d4 & "#"
            End Select

            'c
            Select Case c
                ' Builds the third factor from c and only the first letter. For example, c=2 gives
                ' "2x", and c=-1 gives "(-x)".
                Case Is < -1
                    d7 = "(" & c.ToString & d3 & ")"
                Case -1
                    d7 = "(" & "-" & d3 & ")"
                Case 1
                    d7 = d3
                Case Is > 1
                    d7 = c.ToString & d3
            End Select


            ' Picks one of four orders for the factors. stkota keeps the same order as monst but
            ' replaces "÷ divisor" with "× reciprocal". For example, case 1 turns "6xy~×2x÷4xy"
            ' into "6xy~×2x×#1/4xy#".
            Select Case rnd.Next(0, 4)
                Case 0
                    monst(mo) = d1 & "÷" & d2 & "×" & d7
                    stkota(mo) = d1 & "×" & d10 & "×" & d7
                Case 1
                    monst(mo) = d1 & "×" & d7 & "÷" & d2
                    stkota(mo) = d1 & "×" & d7 & "×" & d10
                Case 2
                    monst(mo) = d7 & "÷" & d2 & "×" & d1
                    stkota(mo) = d7 & "×" & d10 & "×" & d1
                Case 3
                    monst(mo) = d7 & "×" & d1 & "÷" & d2
                    stkota(mo) = d7 & "×" & d1 & "×" & d10
            End Select


            ' a*c/b is a floating division that is converted back to Integer here. The loop above
            ' made the division exact, so no rounding happens. d is never 0, because a and c are
            ' nonzero. For example, -6*2/4 gives -3.
            d = a * c / b
            Select Case d
                Case Is < -1
                    d6 = d.ToString
                Case -1
                    d6 = "-"
                Case 1
                    d6 = ""
                Case Is > 1
                    d6 = d.ToString
            End Select
            ' The answer is the coefficient, the first two letters and the "^" marker, with the
            ' coefficient written like a's. For example, d=-3 gives "-3xy^", and d=1 gives "xy^".
            mkota(mo) = d6 & d3 & d4 & "^"
            ' stkota(11 to 20) repeats the answers and stkota(21 to 30) is blanked. The handlers
            ' copy stkota up to index 100, but Mon12 writes only indices 1 to 30.
            stkota(mo + 10) = mkota(mo)
            stkota(mo + 20) = ""
        Next


        ' The heading is drawn at the top in size 15. The items go at y = 55, 110, … 550 in size
        ' 30, with answers added only while RadioButton5 is checked.
        Gyou2(0, 0, monst(0), 15)

        Dim i As Integer
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next

        '画面に表示
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Copies indices 0–10 of the per-item arrays and 0–100 of stkota into the shared arrays,
    ''' before Form52 is closed and shown again.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Dim j, k As Integer
        For j = 0 To 10
            mondai(j) = monst(j)
            monkotas(j) = mkota(j)
            moniti(j) = miti(j)
        Next
        For k = 0 To 100
            monstkota(k) = stkota(k)

        Next
        Form52.Close()
        Form52.Show()
    End Sub

    ''' <summary>
    ''' Copies the same arrays as Button10 and then reopens Form53.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        Dim j, k As Integer
        For j = 0 To 10
            mondai(j) = monst(j)
            monkotas(j) = mkota(j)
            moniti(j) = miti(j)
        Next
        For k = 0 To 100
            monstkota(k) = stkota(k)

        Next
        Form53.Close()
        Form53.Show()
    End Sub


    ''' <summary>
    ''' Copies the same arrays as Button10 and then reopens Form54.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        Dim j, k As Integer
        For j = 0 To 10
            mondai(j) = monst(j)
            monkotas(j) = mkota(j)
            moniti(j) = miti(j)
        Next
        For k = 0 To 100
            monstkota(k) = stkota(k)

        Next
        Form54.Close()
        Form54.Show()
    End Sub


    ''' <summary>
    ''' Asks the user to confirm, then puts the picture on the clipboard with the copy flag True, so
    ''' the image stays there after the program exits. The "copied" message appears even when there
    ''' is no image.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim r As DialogResult
        r = MessageBox.Show("クリックボードにコピーしますか？", "",
          MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        '何が選択されたか調べる 
        If r = DialogResult.Yes Then

            '「はい」が選択された時 
            With PictureBox1

                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If

            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub


    ''' <summary>
    ''' Each of these buttons only runs one generator. Button11 runs Mon10, Button15 runs Mon11 and
    ''' Button16 runs Mon12.
    ''' </summary>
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
        mon4()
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


    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Mon10()
    End Sub

    ''' <summary>
    ''' Reopens Form55 without copying any arrays first.
    ''' </summary>
    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        Form55.Close()
        Form55.Show()
    End Sub

    '答え表示
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click


        ' Refreshes monstkota and then redraws all ten items with their answers, whatever the
        ' radio buttons show.
        Dim o As Integer
        For o = 0 To 100
            monstkota(o) = stkota(o)

        Next

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        Gyou2(0, 0, monst(0), 15)

        Dim i As Integer
        For i = 1 To 10

            Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)

        Next


        '画面に表示
        PictureBox1.Image = img
        ' After the answers are drawn, the button hides itself and the radio buttons switch to the
        ' answers-shown state, so a later Mon12 call also draws answers until the user changes
        ' them.
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True

    End Sub

    ''' <summary>
    ''' All six boxes, TextBox3 to TextBox8, must be filled and hold 1 to 10. The first box that
    ''' fails is cleared and focused, and only then are the arrays copied for Form56.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        Dim num As Integer

        ' A blank box gets the same message, since the sheet reads every box as a number.
        If TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or
                TextBox7.Text = "" Or TextBox8.Text = "" Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            Exit Sub
        End If
        ' TryParse with the range check also rejects entries that are all digits but out of range.
        ' "00" parses to 0 and is rejected, "010" parses to 10 and is accepted, and a digit string
        ' too long for Integer fails to parse.
        If TextBox3.Text <> "" Then


            ' A value outside 1-10 is cleared and focused, and that stops the click before the data
            ' is copied.
            If Not Integer.TryParse(TextBox3.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox3.Text = ""
                TextBox3.Focus()
                Exit Sub
            End If
        End If

        If TextBox4.Text <> "" Then


            If Not Integer.TryParse(TextBox4.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox4.Text = ""
                TextBox4.Focus()
                Exit Sub
            End If
        End If

        If TextBox5.Text <> "" Then


            If Not Integer.TryParse(TextBox5.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox5.Text = ""
                TextBox5.Focus()
                Exit Sub
            End If
        End If

        If TextBox6.Text <> "" Then


            If Not Integer.TryParse(TextBox6.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox6.Text = ""
                TextBox6.Focus()
                Exit Sub
            End If
        End If

        If TextBox7.Text <> "" Then


            If Not Integer.TryParse(TextBox7.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox7.Text = ""
                TextBox7.Focus()
                Exit Sub
            End If
        End If

        If TextBox8.Text <> "" Then


            If Not Integer.TryParse(TextBox8.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox8.Text = ""
                TextBox8.Focus()
                Exit Sub
            End If
        End If

        Dim j, k As Integer
        For j = 0 To 10
            mondai(j) = monst(j)
            monkotas(j) = mkota(j)
            moniti(j) = miti(j)
        Next
        For k = 0 To 100
            monstkota(k) = stkota(k)

        Next

        Form56.Close()
        Form56.Show()


    End Sub

    ''' <summary>
    ''' Lets only the digits 0–9 and Backspace through. Any other key is marked handled, so a minus
    ''' sign or a decimal point cannot be typed.
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox8.KeyPress, TextBox7.KeyPress, TextBox6.KeyPress, TextBox5.KeyPress, TextBox4.KeyPress, TextBox3.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
            e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Checks only TextBox3 to TextBox6, with the same blank and 1–10 rules as Button13, before
    ''' copying the arrays and reopening Form57.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Dim num As Integer
        ' A blank box gets the same message, since the sheet reads every box as a number.
        If TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            Exit Sub
        End If
        If TextBox3.Text <> "" Then


            If Not Integer.TryParse(TextBox3.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox3.Text = ""
                TextBox3.Focus()
                Exit Sub
            End If
        End If

        If TextBox4.Text <> "" Then


            If Not Integer.TryParse(TextBox4.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox4.Text = ""
                TextBox4.Focus()
                Exit Sub
            End If
        End If

        If TextBox5.Text <> "" Then


            If Not Integer.TryParse(TextBox5.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox5.Text = ""
                TextBox5.Focus()
                Exit Sub
            End If
        End If

        If TextBox6.Text <> "" Then


            If Not Integer.TryParse(TextBox6.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox6.Text = ""
                TextBox6.Focus()
                Exit Sub
            End If
        End If

        Dim j, k As Integer
        For j = 0 To 10
            mondai(j) = monst(j)
            monkotas(j) = mkota(j)
            moniti(j) = miti(j)
        Next
        For k = 0 To 100
            monstkota(k) = stkota(k)

        Next

        Form57.Close()
        Form57.Show()
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Mon11()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Mon12()
    End Sub
End Class
