''' <summary>
''' Twelve picture-box click handlers each reopen the Form91 default instance and then call its
''' matching numbered method, PictureBox1 through PictureBox12 mapping to Mon1 through Mon12; the
''' handlers keep no state of their own.
''' </summary>
Public Class Form95
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Closing first disposes any Form91 already open, so the following Show reaches a fresh
        ' default instance rather than the one on screen.
        Form91.Close()
        Form91.Show()
        ' Mon1 runs only after Show, so it acts on the newly displayed form; every other handler
        ' repeats this order.
        Form91.Mon1()
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Form91.Close()
        Form91.Show()
        Form91.Mon2()
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form91.Close()
        Form91.Show()
        Form91.Mon3()
    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Form91.Close()
        Form91.Show()
        ' Visual Basic ignores case, so mon4 resolves against Form91's members whatever their
        ' spelling.
        Form91.mon4()
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Form91.Close()
        Form91.Show()
        Form91.Mon5()
    End Sub

    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        Form91.Close()
        Form91.Show()
        Form91.Mon6()
    End Sub

    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        Form91.Close()
        Form91.Show()
        Form91.Mon7()
    End Sub

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        Form91.Close()
        Form91.Show()
        Form91.Mon8()
    End Sub

    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Form91.Close()
        Form91.Show()
        Form91.Mon9()
    End Sub

    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        Form91.Close()
        Form91.Show()
        Form91.Mon10()
    End Sub

    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click
        Form91.Close()
        Form91.Show()
        Form91.Mon11()
    End Sub

    Private Sub PictureBox12_Click(sender As Object, e As EventArgs) Handles PictureBox12.Click
        Form91.Close()
        Form91.Show()
        Form91.Mon12()
    End Sub
End Class
