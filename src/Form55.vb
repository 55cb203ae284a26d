''' <summary>
''' Each of the twelve picture boxes reopens the default Form51 instance and then calls one of
''' Form51's numbered Mon methods, with picture box N calling MonN. Form55 keeps no state of its
''' own, and all further work happens in Form51.
''' </summary>
Public Class Form55
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        ' Closing first disposes an open Form51, so the default-instance reference yields a new
        ' form on the next access. Show then displays that fresh form instead of the old one, and
        ' MonN runs after Show so it acts on the visible new instance.
        Form51.Close()
        Form51.Show()
        Form51.Mon1()
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Form51.Close()
        Form51.Show()
        Form51.Mon2()
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form51.Close()
        Form51.Show()
        Form51.Mon3()
    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Form51.Close()
        Form51.Show()
        ' Visual Basic names are case-insensitive, so mon4 resolves to Form51's member whatever
        ' casing it was declared with.
        Form51.mon4()
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Form51.Close()
        Form51.Show()
        Form51.Mon5()
    End Sub

    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        Form51.Close()
        Form51.Show()
        Form51.Mon6()
    End Sub

    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        Form51.Close()
        Form51.Show()
        Form51.Mon7()
    End Sub

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        Form51.Close()
        Form51.Show()
        Form51.Mon8()
    End Sub

    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Form51.Close()
        Form51.Show()
        Form51.Mon9()
    End Sub

    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        Form51.Close()
        Form51.Show()
        Form51.Mon10()
    End Sub

    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click
        Form51.Close()
        Form51.Show()
        Form51.Mon11()
    End Sub

    ''' <summary>
    ''' A new picture box needs its own Handles clause and the same close, show, call order.
    ''' </summary>
    Private Sub PictureBox12_Click(sender As Object, e As EventArgs) Handles PictureBox12.Click
        Form51.Close()
        Form51.Show()
        Form51.Mon12()
    End Sub
End Class
