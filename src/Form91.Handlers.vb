' Handles three buttons on the form. Button14 accepts input only when four boxes each hold a whole
' number from 1 to 10. It then copies values from four arrays into four others and reopens Form97.
' The other two buttons only call Mon11 and Mon12.
Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Dim num As Integer
        ' A box that is not a whole number from 1 to 10, pasted text included, gets the range
        ' message.
        ' A blank box gets the same message, since the sheet reads every box as a number.
        If TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            Exit Sub
        End If
        If TextBox3.Text <> "" Then
            ' TryParse fails on letters, on decimals such as 7.5 and on numbers too big for
            ' Integer, while 11 parses but fails the range test. Boxes are checked in order from 3
            ' to 6, so only the first bad box is cleared and focused.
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
        ' Bounds are inclusive, so 11 entries (0 to 10) are copied, and each of these arrays needs
        ' at least 11 slots.
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        ' Likewise 101 entries, from 0 to 100, are copied.
        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' Closing disposes the default instance, so the next My.Forms access builds a new Form97,
        ' opened after the copies above.
        My.Forms.Form97.Close()

        My.Forms.Form97.Show()

    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Mon11()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Mon12()
    End Sub
End Class
