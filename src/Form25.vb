''' <summary>
''' Each of the twelve picture boxes reopens Form21 and then calls one of its numbered Mon methods,
''' where picture box N calls MonN. Every handler does the same three steps: close Form21, show it
''' again, then call the matching method.
''' </summary>
Public Class Form25

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Form21 is reached through its Visual Basic default instance. Once a modelessly shown
        ' form closes, it is disposed, and the next reference creates a new instance, so Show gets
        ' a fresh form rather than a reused one.
        Form21.Close()
        Form21.Show()
        ' Mon1 runs after Show, so it acts on the instance that is now visible.
        Form21.Mon1()
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon2()
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon3()
    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Form21.Close()
        Form21.Show()
        ' Visual Basic names are case-insensitive, so mon4 binds to the matching Form21 member.
        Form21.mon4()
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon5()
    End Sub

    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon6()
    End Sub

    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon7()
    End Sub

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon8()
    End Sub

    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon9()
    End Sub

    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon10()
    End Sub

    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon11()
    End Sub

    Private Sub PictureBox12_Click(sender As Object, e As EventArgs) Handles PictureBox12.Click
        Form21.Close()
        Form21.Show()
        Form21.Mon12()
    End Sub
End Class
