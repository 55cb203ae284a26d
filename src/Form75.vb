''' <summary>
''' Twelve picture boxes act as a selector: clicking PictureBoxN closes Form71, shows it again and
''' then calls its method of the same number, from Mon1 through Mon12. The handlers keep no state of
''' their own here. Each relies only on Form71, and every handler uses the same order: close, show,
''' then call.
''' </summary>
Public Class Form75
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Closing before showing means the numbered call always runs on a form that was just
        ' opened, whichever box was picked earlier.
        Form71.Close()
        Form71.Show()
        ' This runs after Show, so whatever Mon1 changes is applied to the shown form.
        Form71.Mon1()
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Form71.Close()
        Form71.Show()
        Form71.Mon2()
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form71.Close()
        Form71.Show()
        Form71.Mon3()
    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Form71.Close()
        Form71.Show()
        Form71.mon4()
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Form71.Close()
        Form71.Show()
        Form71.Mon5()
    End Sub

    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        Form71.Close()
        Form71.Show()
        Form71.Mon6()
    End Sub

    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        Form71.Close()
        Form71.Show()
        Form71.Mon7()
    End Sub

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        Form71.Close()
        Form71.Show()
        Form71.Mon8()
    End Sub

    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Form71.Close()
        Form71.Show()
        Form71.Mon9()
    End Sub

    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        Form71.Close()
        Form71.Show()
        Form71.Mon10()
    End Sub

    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click
        Form71.Close()
        Form71.Show()
        Form71.Mon11()
    End Sub

    Private Sub PictureBox12_Click(sender As Object, e As EventArgs) Handles PictureBox12.Click
        Form71.Close()
        Form71.Show()
        ' This is the last of the twelve, and the box number again matches the method number.
        Form71.Mon12()
    End Sub
End Class
