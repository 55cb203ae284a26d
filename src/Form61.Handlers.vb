' Event handlers for a form that builds and checks a numbered sheet of up to ten entries. Most
' buttons hand off to Mon5 through Mon12 or reopen another form. Button12 copies the stkota table
' into monstkota and redraws the sheet into img, one heading line and ten numbered rows. Button13
' and Button14 first check that their boxes hold numbers from 1 to 10. They then snapshot monst,
' mkota, miti and stkota into mondai, monkotas, moniti and monstkota before reopening Form66 or
' Form67. A shared KeyPress handler keeps non-digit keys out of the six boxes.
Partial Public Class Form61
    Inherits System.Windows.Forms.Form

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
    ''' Button11 runs Mon10, so button numbers and routine numbers differ from here on.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Mon10()
    End Sub

    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        ' Close followed by Show on the default instance opens the form anew, instead of only
        ' bringing an open copy forward.
        Form65.Close()
        Form65.Show()
    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        ' Copies all 101 entries, indexes 0 to 100, so monstkota matches stkota before the sheet
        ' is redrawn.
        For i As Integer = 0 To 100

            monstkota(i) = stkota(i)
        Next

        ' Whitens a 600 by 610 area first, so rows left from an earlier draw do not show through.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        Gyou2(0, 0, monst(0), 15)
        For r As Integer = 1 To 10
            ' Row r is drawn at y = 55 * r, so row 1 sits at 55 and row 10 at 550, below the
            ' heading at 0. Each row reads "(r) " followed by monst(r), "=" and mkota(r).
            Gyou2(0, 55 * (r - 1) + 55, "(" & r.ToString & ") " & monst(r) & "=" & mkota(r), 25)

        Next
        ' Assigning img again makes the PictureBox show the new drawing.
        PictureBox1.Image = img
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True

    End Sub

    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        Dim num As Integer


        ' A blank box gets the same message, since the sheet reads every box as a number.
        If TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or
                TextBox7.Text = "" Or TextBox8.Text = "" Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            Exit Sub
        End If
        If TextBox3.Text <> "" Then
            ' Every box must hold 1 to 10. The first box out of range is cleared and focused, and
            ' the handler stops before any data is copied or Form66 opens.
            If Not Integer.TryParse(TextBox3.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox3.Text = ""
                TextBox3.Focus()
                Return
            End If
        End If
        If TextBox4.Text <> "" Then
            If Not Integer.TryParse(TextBox4.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox4.Text = ""
                TextBox4.Focus()
                Return
            End If
        End If
        If TextBox5.Text <> "" Then
            If Not Integer.TryParse(TextBox5.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox5.Text = ""
                TextBox5.Focus()
                Return
            End If
        End If
        If TextBox6.Text <> "" Then
            If Not Integer.TryParse(TextBox6.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox6.Text = ""
                TextBox6.Focus()
                Return
            End If
        End If
        If TextBox7.Text <> "" Then
            If Not Integer.TryParse(TextBox7.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox7.Text = ""
                TextBox7.Focus()
                Return
            End If
        End If
        If TextBox8.Text <> "" Then
            If Not Integer.TryParse(TextBox8.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox8.Text = ""
                TextBox8.Focus()
                Return
            End If
        End If

        ' Index 0 is copied along with rows 1 to 10. These copies are made only after every box
        ' has passed, so a rejected click leaves mondai, monkotas and moniti unchanged.
        For i As Integer = 0 To 10

            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next

        For i As Integer = 0 To 100

            monstkota(i) = stkota(i)
        Next
        ' Form66 opens only after both snapshots are complete.
        Form66.Close()
        Form66.Show()

    End Sub

    ''' <summary>
    ''' All six boxes share this handler. Only digits and backspace get through, so typed text
    ''' always reaches the range check as digits.
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox8.KeyPress, TextBox7.KeyPress, TextBox6.KeyPress, TextBox5.KeyPress, TextBox4.KeyPress, TextBox3.KeyPress
        '0～9と、バックスペースキー以外の時は、イベントをキャンセルする
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            ' Setting Handled drops the keystroke, so a key such as "-" or "." never reaches the
            ' box. Backspace is allowed through, so digits can still be deleted.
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
                Return
            End If
        End If
        If TextBox4.Text <> "" Then
            If Not Integer.TryParse(TextBox4.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox4.Text = ""
                TextBox4.Focus()
                Return
            End If
        End If
        If TextBox5.Text <> "" Then
            If Not Integer.TryParse(TextBox5.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox5.Text = ""
                TextBox5.Focus()
                Return
            End If
        End If
        If TextBox6.Text <> "" Then
            If Not Integer.TryParse(TextBox6.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox6.Text = ""
                TextBox6.Focus()
                Return
            End If
        End If

        ' Takes the same snapshot as Button13 before Form67 opens, so both target forms start from
        ' identical copies.
        For i As Integer = 0 To 10

            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next

        For i As Integer = 0 To 100

            monstkota(i) = stkota(i)
        Next
        Form67.Close()
        Form67.Show()
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        ' Button15 runs Mon11, and Button16 below runs Mon12.
        Mon11()


    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Mon12()


    End Sub
End Class
