''' <summary>
''' Twelve picture-box click handlers each reopen Form61 and then call one of its numbered methods,
''' PictureBox1 through PictureBox12 mapping in order to Mon1 through Mon12. Every handler runs the
''' same close, show, call sequence.
''' </summary>
Public Class Form65

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Closing first discards any open Form61; a Visual Basic default instance that was
        ' disposed is replaced on next reference, so Show displays a fresh form.
        Form61.Close()
        Form61.Show()
        ' Mon1 runs only after Show, so it acts on the displayed instance.
        Form61.Mon1()
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon2()
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon3()
    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Form61.Close()
        Form61.Show()
        ' mon4 matches Mon4 in any casing, since Visual Basic identifiers are case-insensitive.
        Form61.mon4()
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon5()
    End Sub

    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon6()
    End Sub

    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon7()
    End Sub

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon8()
    End Sub

    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon9()
    End Sub

    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon10()
    End Sub

    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon11()
    End Sub

    Private Sub PictureBox12_Click(sender As Object, e As EventArgs) Handles PictureBox12.Click
        Form61.Close()
        Form61.Show()
        Form61.Mon12()
    End Sub
End Class
