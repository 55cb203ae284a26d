Public Class Chapter8Tests
    Inherits ChapterTests

    Public Sub New()
        MyBase.New(Function() _2年小テスト.My.MyProject.Forms.Form81, Function() _2年小テスト.My.MyProject.Forms.Form85,
                   Function() _2年小テスト.My.MyProject.Forms.Form82, Function() _2年小テスト.My.MyProject.Forms.Form83,
                   Function() _2年小テスト.My.MyProject.Forms.Form84, Function() _2年小テスト.My.MyProject.Forms.Form86,
                   Function() _2年小テスト.My.MyProject.Forms.Form87)
    End Sub

    Protected Overrides ReadOnly Property ShapeType As Integer = 6
    Protected Overrides ReadOnly Property Shape As New Text.RegularExpressions.Regex("^" & Equation & "\\" & Equation & "$")

    ''' <summary>連立方程加減1: the answer x, y solves both equations.</summary>
    <Fact>
    Public Sub PairIsSolved()
        For Each p In MakeShapeProblems()
            Assert.Equal(SolvePair(p.Problem), p.Answer)
        Next
    End Sub

    ''' <summary>
    ''' A 式変形 set (which sets miti(2) = 3) made before a 連立 set must not move the 連立 sheets'
    ''' working: each sheet draws as it does with the miti(2) of a fresh form.
    ''' </summary>
    <Fact>
    Public Sub SimultaneousSheetsAfterARearrangingSetDrawAsOnAFreshForm()
        Dim f = Shown()
        Click(f, "Button1")
        Click(f, "Button9")
        Dim sheets As New Dictionary(Of String, Func(Of Form)) From {
            {"Button10", Function() _2年小テスト.My.MyProject.Forms.Form82}, {"Button20", Function() _2年小テスト.My.MyProject.Forms.Form83},
            {"Button21", Function() _2年小テスト.My.MyProject.Forms.Form84}, {"Button13", Function() _2年小テスト.My.MyProject.Forms.Form86},
            {"Button14", Function() _2年小テスト.My.MyProject.Forms.Form87}}
        For Each p In sheets
            Click(f, p.Key)
            Dim afterRearranging = Pixels(Picture(p.Value.Invoke()))
            f.miti(2) = 0
            Click(f, p.Key)
            Assert.True(Pixels(Picture(p.Value.Invoke())).SequenceEqual(afterRearranging), p.Key)
        Next
    End Sub

    ''' <summary>後半4問 印刷 draws problems 7–10 with their working, in each layout the chapter's types use.</summary>
    <Fact>
    Public Sub SecondHalfSheetShowsProblemsSevenToTen()
        AssertSecondHalfSheetShowsProblemsSevenToTen("Button1", "Button6", "Button11", "Button16")
    End Sub

    ''' <summary>
    ''' 6問 (Form86) and 4問 (Form87) sheets of 連立 sets in layout 5 show the chosen problem's own third
    ''' working line, so blanking the unchosen problems' third lines changes nothing.
    ''' </summary>
    <Fact>
    Public Sub ChosenProblemSheetsShowTheChosenWorking()
        Dim f = Shown()
        Dim boxes = {"TextBox3", "TextBox4", "TextBox5", "TextBox6", "TextBox7", "TextBox8"}, chosen = {1, 2, 5, 6, 9, 10}
        Dim kept = boxes.Select(Function(b) Ctl(f, b).Text).ToArray()
        Dim sheets As New Dictionary(Of String, Func(Of Form)) From {
            {"Button13", Function() _2年小テスト.My.MyProject.Forms.Form86}, {"Button14", Function() _2年小テスト.My.MyProject.Forms.Form87}}
        Try
            For k = 0 To 5
                Ctl(f, boxes(k)).Text = chosen(k).ToString
            Next
            For Each p In sheets
                Click(f, "Button6")
                Click(f, p.Key)
                Dim drawn = Pixels(Picture(p.Value.Invoke()))
                For Each n In {3, 4, 7, 8}
                    f.stkota(n + 20) = ""
                Next
                Click(f, p.Key)
                Assert.True(drawn.SequenceEqual(Pixels(Picture(p.Value.Invoke()))), p.Key & ": third working lines")
            Next
        Finally
            For k = 0 To 5
                Ctl(f, boxes(k)).Text = kept(k)
            Next
        End Try
    End Sub
End Class
