Public Class StartTests
    <Fact>
    Public Sub MenuOpensEachChapterForm()
        Dim menu As New Form1()
        menu.Show()
        Dim opens = {"Form11", "Form21", "Form31", "Form41", "Form51", "Form61", "Form71", "Form81", "Form91",
                     "Form101", "Form104", "Form105", "Form111", "Form121", "Form131"}
        Dim buttons = menu.Controls.OfType(Of Button)().OrderBy(Function(b) b.TabIndex).ToList()
        Assert.Equal(opens.Length, buttons.Count)
        For i = 0 To opens.Length - 1
            buttons(i).PerformClick()
            Assert.Contains(Application.OpenForms.Cast(Of Form)(), Function(f) f.Name = opens(i) AndAlso f.Visible)
        Next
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
