Public Class Form45
    ''' <summary>
    ''' Each of the twelve picture boxes runs the same three steps and differs only in which
    ''' numbered Form41 method it calls, so picture N pairs with method N.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Closing before showing shuts down a Form41 window that is already open; a closed default
        ' form instance is disposed, and the next reference creates a new one, so each pick starts
        ' from a new window.
        Form41.Close()
        Form41.Show()
        ' This runs after Show, so it acts on the instance now on screen, not the one closed two
        ' lines earlier.
        Form41.Mon1()
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon2()
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon3()
    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Form41.Close()
        Form41.Show()
        ' Visual Basic names are case-insensitive, so mon4 resolves like the other numbered calls.
        Form41.mon4()
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon5()
    End Sub

    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon6()
    End Sub

    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon7()
    End Sub

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon8()
    End Sub

    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon9()
    End Sub

    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon10()
    End Sub

    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon11()
    End Sub

    Private Sub PictureBox12_Click(sender As Object, e As EventArgs) Handles PictureBox12.Click
        Form41.Close()
        Form41.Show()
        Form41.Mon12()
    End Sub

End Class
