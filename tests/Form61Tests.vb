Public Class Form61Tests
    Private Shared Sub Click(f As Form, name As String)
        CType(f.Controls.Find(name, True)(0), Button).PerformClick()
    End Sub

    <Theory>
    <InlineData("Button1", "x1y1")>
    <InlineData("Button2", "y2")>
    <InlineData("Button3", "y2")>
    <InlineData("Button4", "")>
    <InlineData("Button5", "x1")>
    Public Sub MixedProductsAndQuotientsAnswerTheirOwnProblems(button As String, shape As String)
        Dim f = _2年小テスト.My.MyProject.Forms.Form61
        f.Show()
        Click(f, button)
        Form51Tests.CheckTen(f.monst, f.mkota, f.stkota, shape)
        Assert.Equal(22, f.miti(1))
        Assert.True(Form51Tests.Inked(f.PictureBox1.Image, 60, 600))
    End Sub

    <Fact>
    Public Sub SyokiShowsAnswerButtonOnlyForProblemsOnly()
        Dim f = _2年小テスト.My.MyProject.Forms.Form61
        f.Show()
        f.RadioButton6.Checked = True
        Click(f, "Button1")
        Assert.True(f.Button12.Visible)
        f.RadioButton5.Checked = True
        Click(f, "Button2")
        Assert.False(f.Button12.Visible)
    End Sub

    <Fact>
    Public Sub PrintFormsBuildSheetsFromTheNewProblems()
        Dim f = _2年小テスト.My.MyProject.Forms.Form61
        f.Show()
        Dim sheets = New Dictionary(Of String, Func(Of Form)) From {
            {"Button10", Function() _2年小テスト.My.MyProject.Forms.Form62},
            {"Button20", Function() _2年小テスト.My.MyProject.Forms.Form63},
            {"Button21", Function() _2年小テスト.My.MyProject.Forms.Form64},
            {"Button13", Function() _2年小テスト.My.MyProject.Forms.Form66},
            {"Button14", Function() _2年小テスト.My.MyProject.Forms.Form67}}
        For Each kind In {"Button1", "Button2", "Button3", "Button4", "Button5"}
            Click(f, kind)
            For Each s In sheets
                Click(f, s.Key)
                Dim sheet As Object = s.Value()()
                Dim pic = CType(CType(sheet, Form).Controls.Find("PictureBox1", True)(0), PictureBox)
                Assert.Equal(f.monst(1), sheet.mondai(1))
                Assert.True(Form51Tests.Inked(pic.Image, 130, 1000), s.Key)
                sheet.Close()
            Next
        Next
    End Sub
End Class
