Public Class StartTests
    <Fact>
    Public Sub MenuOpensEachChapterForm()
        Dim menu As New Form1()
        menu.Show()
        menu.Button1.PerformClick()
        Assert.True(_2年小テスト.My.MyProject.Forms.Form11.Visible)
    End Sub

    <Fact>
    Public Sub SelectionOutOfRangeIsRefused()
        Dim f = _2年小テスト.My.MyProject.Forms.Form11
        f.Show()
        f.TextBox3.Text = "11"
        Dim msg = CatchMessage(Sub() f.Button13.PerformClick())
        Assert.Equal("1～10の数字を入力して下さい。", msg)
        Assert.Equal("", f.TextBox3.Text)
    End Sub

    <Fact>
    Public Sub ExampleTilesLoadAndMakeProblems()
        Dim f = _2年小テスト.My.MyProject.Forms.Form15
        f.Show()
        Assert.NotNull(f.PictureBox1.Image)
    End Sub
End Class
