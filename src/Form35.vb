''' <summary>
''' Twelve picture boxes act as a set of choices, and each one opens Form31 and makes a different
''' call on it. Every handler keeps the same order: close Form31, show it, then call the numbered
''' method that matches its box, from PictureBox1 to Mon1 through PictureBox12 to Mon12.
''' </summary>
Public Class Form35
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' A form shown modelessly is disposed when it is closed, and the default instance then
        ' gives back a new Form31, so the Show below does not reuse the one from an earlier click.
        Form31.Close()
        Form31.Show()
        ' The Mon call comes after Show, so it acts on the form that is already on screen.
        Form31.Mon1()
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Form31.Close()
        Form31.Show()
        Form31.Mon2()
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form31.Close()
        Form31.Show()
        Form31.Mon3()
    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Form31.Close()
        Form31.Show()
        ' Visual Basic ignores case, so mon4 binds to the same member however its declaration is
        ' capitalised.
        Form31.mon4()
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Form31.Close()
        Form31.Show()
        Form31.Mon5()
    End Sub

    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        Form31.Close()
        Form31.Show()
        Form31.Mon6()
    End Sub

    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        Form31.Close()
        Form31.Show()
        Form31.Mon7()
    End Sub

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        Form31.Close()
        Form31.Show()
        Form31.Mon8()
    End Sub

    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Form31.Close()
        Form31.Show()
        Form31.Mon9()
    End Sub

    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        Form31.Close()
        Form31.Show()
        Form31.Mon10()
    End Sub

    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click
        Form31.Close()
        Form31.Show()
        Form31.Mon11()
    End Sub

    Private Sub PictureBox12_Click(sender As Object, e As EventArgs) Handles PictureBox12.Click
        Form31.Close()
        Form31.Show()
        ' The last box keeps the same close, show and call order, and ends the range at Mon12.
        Form31.Mon12()
    End Sub
End Class
