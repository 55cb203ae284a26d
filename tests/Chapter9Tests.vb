Public Class Chapter9Tests
    Inherits ChapterTests

    Public Sub New()
        MyBase.New(Function() _2年小テスト.My.MyProject.Forms.Form91, Function() _2年小テスト.My.MyProject.Forms.Form95,
                   Function() _2年小テスト.My.MyProject.Forms.Form92, Function() _2年小テスト.My.MyProject.Forms.Form93,
                   Function() _2年小テスト.My.MyProject.Forms.Form94, Function() _2年小テスト.My.MyProject.Forms.Form96,
                   Function() _2年小テスト.My.MyProject.Forms.Form97)
    End Sub

    Protected Overrides ReadOnly Property ShapeType As Integer = 1
    Protected Overrides ReadOnly Property Shape As New Text.RegularExpressions.Regex("^" & Equation & "\\" & Equation & "$")

    ''' <summary>連立方程式1: the answer x, y (fractions reduced) solves both equations.</summary>
    <Fact>
    Public Sub PairIsSolved()
        For Each p In MakeShapeProblems()
            Assert.Equal(SolvePair(p.Problem), p.Answer)
        Next
    End Sub

    ''' <summary>後半4問 印刷 draws problems 7–10 with their working, in each layout the chapter's types use.</summary>
    <Fact>
    Public Sub SecondHalfSheetShowsProblemsSevenToTen()
        AssertSecondHalfSheetShowsProblemsSevenToTen("Button1", "Button15")
    End Sub
End Class
