' Handles Form71's buttons that check its number boxes and then open a follow-on form. Button13
' checks TextBox3–TextBox8 and Button14 checks only TextBox3–TextBox6, each stopping at the first
' blank or out-of-range box. When every box passes, both copy monst, mkota and miti into mondai,
' monkotas and moniti, and stkota into monstkota, then open Form76 or Form77 respectively. A
' shared KeyPress handler lets only digits and Backspace be typed into all six boxes. Button15 and
' Button16 go straight to Mon11 and Mon12.
Partial Public Class Form71
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every box among TextBox3–TextBox8 must hold 1 to 10; an empty box gets the same message.
    ''' The first bad box is cleared and focused, and the handler exits before any data is copied.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        ' num is reused by every TryParse below, and no value of it is kept after the handler.
        Dim num As Integer
        ' A blank box gets the same message, since the sheet reads every box as a number.
        If TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or
                TextBox7.Text = "" Or TextBox8.Text = "" Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            Exit Sub
        End If
        ' TryParse with the 1 to 10 range still rejects typed digit strings, for example "0", "11"
        ' or "012" (parsed as 12), while "05" parses to 5 and passes.
        If TextBox3.Text <> "" Then
            If Not Integer.TryParse(TextBox3.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                ' Clearing the box before focusing it leaves the caret in an empty box, so the
                ' user types a new value instead of editing the bad one.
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
        ' Copying starts only after every box passes. The bound is inclusive, so each of these six
        ' arrays needs at least 11 elements (indices 0 to 10), or an IndexOutOfRangeException is
        ' thrown.
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next

        ' The inclusive bound copies 101 elements, indices 0 through 100.
        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' Form76 is closed before Show, so an already open copy is shut first, and with Visual
        ' Basic default form instances, Show then opens a newly created one.
        Form76.Close()
        Form76.Show()
    End Sub
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles _
                    TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, _
                    TextBox6.KeyPress, TextBox7.KeyPress, TextBox8.KeyPress
        ' Only digits and Backspace get through, so text typed into these boxes reaches
        ' the range check as digits only.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso Not e.KeyChar = ControlChars.Back Then
            ' Handled = True drops the character before it reaches the box. The test compares
            ' character codes, so letters, punctuation and full-width digits all fall outside "0"
            ' to "9".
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
        ' This is the same copy as in Button13, so both paths pass on the same array contents and
        ' differ only in which form opens.
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' Same close-then-show order as for Form76.
        Form77.Close()
        Form77.Show()
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        ' Mon11 runs without any box check or array copy.
        Mon11()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Mon12()
    End Sub
End Class
