' Handles Form81's buttons and its six number boxes. Button13 and Button14 check that their boxes
' each hold a whole number from 1 to 10. They then copy the monst, mkota, miti and stkota arrays
' into mondai, monkotas, moniti and monstkota, and reopen Form86 or Form87 on the copied data.
' TextBox_KeyPress filters keystrokes in the same six boxes so that the later checks mostly see
' digits. Button15 and Button16 pass straight to Mon11 and Mon12 without reading the boxes.
Partial Public Class Form81
    Inherits System.Windows.Forms.Form

    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        ' num only holds the parsed value for the range test; this handler does not keep or pass
        ' on any entered number.
        Dim num As Integer
        ' The first box outside 1 to 10 is cleared and focused, and the handler stops before
        ' anything is copied.
        ' A blank box gets the same message, since the sheet reads every box as a number.
        If TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or
                TextBox7.Text = "" Or TextBox8.Text = "" Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            Exit Sub
        End If
        If TextBox3.Text <> "" Then
            ' TryParse fails on text such as "1a" or a value too large for Integer, so these are
            ' rejected like out-of-range numbers; for example "0" and "11" fail and "10" passes.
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
        ' Copies indices 0 to 10 of three arrays and 0 to 100 of stkota, so each source and target
        ' needs at least 11 or 101 elements, or an IndexOutOfRangeException stops the handler
        ' before Form86 opens.
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' Closing first disposes an open default instance, so Show builds a new Form86 that starts
        ' from the freshly copied arrays rather than bringing back the old window.
        Form86.Close()
        Form86.Show()
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress, TextBox7.KeyPress, TextBox8.KeyPress
        ' Lets through only digits and Backspace, and swallows other keys by setting Handled;
        ' pasted text does not pass through this event, which is why the click handlers still
        ' parse each box.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Dim num As Integer
        ' This handler checks only TextBox3 to TextBox6. Values in TextBox7 and TextBox8 are not
        ' range-checked before Form87 opens.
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
        ' Same copy as in Button13_Click, with the same array size needs.
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' As with Form86, closing before showing makes Form87 start again on the copied data.
        Form87.Close()
        Form87.Show()

    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        ' Runs Mon11 at once; no number box is checked first.
        Mon11()

    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        ' Runs Mon12 at once, likewise without checking the boxes.
        Mon12()
    End Sub
End Class
