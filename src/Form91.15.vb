Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        ' Blank boxes are skipped; non-numeric text makes Integer.Parse throw, so only filled
        ' boxes must hold whole numbers.
        If TextBox3.Text <> "" Then
            If Integer.Parse(TextBox3.Text) < 1 Or Integer.Parse(TextBox3.Text) > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox3.Text = ""
                TextBox3.Focus()
                Exit Sub
            End If
        End If

        If TextBox4.Text <> "" Then
            If Integer.Parse(TextBox4.Text) < 1 Or Integer.Parse(TextBox4.Text) > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox4.Text = ""
                TextBox4.Focus()
                Exit Sub
            End If
        End If
        If TextBox5.Text <> "" Then
            If Integer.Parse(TextBox5.Text) < 1 Or Integer.Parse(TextBox5.Text) > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox5.Text = ""
                TextBox5.Focus()
                Exit Sub
            End If
        End If
        If TextBox6.Text <> "" Then
            If Integer.Parse(TextBox6.Text) < 1 Or Integer.Parse(TextBox6.Text) > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox6.Text = ""
                TextBox6.Focus()
                Exit Sub
            End If
        End If
        ' Copies indices 0 to 10, so each of these six arrays must already hold at least 11
        ' elements.
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        ' Both arrays need at least 101 elements (indices 0 to 100).
        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' Closing disposes the My.Forms default instance, so the next access builds a fresh Form97
        ' that loads the copied data.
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
