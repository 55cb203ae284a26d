''' <summary>
''' Each of the twelve picture boxes reopens Form11 and then calls one numbered method on it, from
''' PictureBox1 calling Mon1 through PictureBox12 calling Mon12, with PictureBox4 calling mon4.
''' Every handler runs the same three steps in order. Close comes first, so the open Form11 default
''' instance is closed and disposed, and the next reference to Form11 yields a fresh instance
''' without the earlier one's state. Show then displays that new form, and the numbered method runs
''' last on the instance now visible, whereas calling it before Close would act on the instance
''' about to be disposed.
''' </summary>
Public Class Form15

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Form11.Close()
        Form11.Show()
        Form11.Mon1()
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Form11.Close()
        Form11.Show()
        Form11.Mon2()
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form11.Close()
        Form11.Show()
        Form11.Mon3()
    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Form11.Close()
        Form11.Show()
        Form11.mon4()
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Form11.Close()
        Form11.Show()
        Form11.Mon5()
    End Sub

    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        Form11.Close()
        Form11.Show()
        Form11.Mon6()
    End Sub

    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        Form11.Close()
        Form11.Show()
        Form11.Mon7()
    End Sub

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        Form11.Close()
        Form11.Show()
        Form11.Mon8()
    End Sub

    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Form11.Close()
        Form11.Show()
        Form11.Mon9()
    End Sub

    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        Form11.Close()
        Form11.Show()
        Form11.Mon10()
    End Sub

    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click
        Form11.Close()
        Form11.Show()
        Form11.Mon11()
    End Sub

    Private Sub PictureBox12_Click(sender As Object, e As EventArgs) Handles PictureBox12.Click
        Form11.Close()
        Form11.Show()
        Form11.Mon12()
    End Sub
End Class
