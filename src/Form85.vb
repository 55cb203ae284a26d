''' <summary>
''' Maps each of twelve picture boxes to one of twelve numbered Mon routines on Form81's default
''' instance. Every handler runs the same sequence: close Form81, show it, then call the routine
''' whose number matches the box, so clicking box N ends with MonN running on a visible Form81.
''' </summary>
Public Class Form85

    ''' <summary>
    ''' Closing first shuts an already open Form81; VB's default form instance replaces a disposed
    ''' form with a new one on the next reference, so Show opens a fresh window.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Form81.Close()
        Form81.Show()
        ' Mon1 is called after Show, so it acts on the instance now on screen.
        Form81.Mon1()
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Form81.Close()
        Form81.Show()
        Form81.Mon2()
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form81.Close()
        Form81.Show()
        Form81.Mon3()
    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Form81.Close()
        Form81.Show()
        Form81.mon4()
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Form81.Close()
        Form81.Show()
        Form81.Mon5()
    End Sub

    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        Form81.Close()
        Form81.Show()
        Form81.Mon6()
    End Sub

    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        Form81.Close()
        Form81.Show()
        Form81.Mon7()
    End Sub

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        Form81.Close()
        Form81.Show()
        Form81.Mon8()
    End Sub

    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Form81.Close()
        Form81.Show()
        Form81.Mon9()
    End Sub

    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        Form81.Close()
        Form81.Show()
        Form81.Mon10()
    End Sub

    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click
        Form81.Close()
        Form81.Show()
        Form81.Mon11()
    End Sub

    Private Sub PictureBox12_Click(sender As Object, e As EventArgs) Handles PictureBox12.Click
        Form81.Close()
        Form81.Show()
        ' Box 12 uses the same close, show, call order and runs Mon12.
        Form81.Mon12()
    End Sub
End Class
