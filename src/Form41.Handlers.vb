' Event handlers for a form whose buttons either run one of the Mon routines or copy the working
' arrays into other forms and then open those forms. Several handlers copy monst, mkota and miti
' into mondai, monkotas and moniti, and copy stkota into monstkota, before reopening Form44,
' Form45, Form46 or Form47, so the copies are in place before the new form is built. Button12
' redraws the question list onto the shared g and img and shows the result in PictureBox1.
' TextBox3 to TextBox8 accept only digits, and Button13 and Button14 check them for 1 to 10 before
' copying. Clicking the picture offers to copy its image to the clipboard.
Partial Public Class Form41
    Inherits System.Windows.Forms.Form

    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click

        ' Indexes 0 to 10 inclusive make 11 elements, so every array here needs an upper bound of
        ' at least 10.
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next


        ' This copies 101 elements, so stkota and monstkota need an upper bound of at least 100.
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' Closing the default instance first means Show builds a fresh Form44 rather than raising
        ' an already open one.
        Form44.Close()
        Form44.Show()

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult
        result = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)

        ' Only Yes copies. The image check means an empty picture box copies nothing, but the
        ' confirmation still appears.
        If result = Windows.Forms.DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    ' Passing True asks the clipboard to keep the image after this program exits.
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
        ' Button11, not Button10, is wired to Mon10.
        Mon10()
    End Sub

    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        Form45.Close()
        Form45.Show()
    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click

        ' This refreshes monstkota from stkota without touching the other copied arrays.
        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next

        ' Blanking a 600 by 610 area clears the previous drawing on g before the rows are drawn.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        ' The heading from monst(0) is drawn at the top with a last argument of 15, smaller than
        ' the 25 used for the rows.
        Gyou2(0, 0, monst(0), 15)
        ' Row i is drawn at y = 55*(i-1)+55, which is 55*i. Row 1 lands at 55 and row 10 at 550,
        ' inside the cleared 610 height.
        For i = 1 To 10
            Gyou2(0, (55 * (i - 1)) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 25)
        Next
        ' Assigning img makes the picture box show what was just drawn on g.
        PictureBox1.Image = img
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True
    End Sub

    ''' <summary>
    ''' Every box must hold a number from 1 to 10, and a blank box gets the same message. The first
    ''' box that fails is cleared and focused, and nothing is copied or opened.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        Dim num As Integer
        ' A blank box gets the same message, since the sheet reads every box as a number.
        If TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or
                TextBox7.Text = "" Or TextBox8.Text = "" Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            Exit Sub
        End If
        ' After the blank check above, this test always passes. The range test still matters
        ' because text pasted into a box is not filtered by TextBox_KeyPress.
        If TextBox3.Text <> "" Then
            ' TryParse also fails on digit strings too long for an Integer, such as 99999999999,
            ' so these get the same message instead of throwing.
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

        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next

        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form46.Close()
        Form46.Show()
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress, TextBox7.KeyPress, TextBox8.KeyPress
        ' Any key outside '0' to '9' is swallowed except Backspace, so typing "a" or "-" leaves
        ' the box unchanged.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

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

        ' This is the same array copy that Button13 and Button21 do, and it must finish before
        ' Form47 is reopened.
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next

        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next

        Form47.Close()
        Form47.Show()
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Mon11()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Mon12()
    End Sub
End Class
