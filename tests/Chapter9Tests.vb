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

    ''' <summary>A number box holding 11 digits or pasted text gets the 1～10 message and is emptied (Integer.Parse crashed).</summary>
    <Fact>
    Public Sub NumberBoxesRefuseNonNumbersWithTheRangeMessage()
        Dim f = Shown()
        For Each t In {({"Button13", "TextBox3", "99999999999"}), ({"Button13", "TextBox8", "x"}), ({"Button14", "TextBox6", "1.5"})}
            Dim box = Ctl(f, t(1)), kept = box.Text
            box.Text = t(2)
            Assert.Equal("1～10の数字を入力して下さい。", CatchMessage(Sub() Click(f, t(0))))
            Assert.Equal("", box.Text)
            box.Text = kept
        Next
    End Sub

    <Fact>
    Public Sub SheetsPrintInProportion()
        Chapter7Tests.AssertSheetsPrintInProportion(Shown(), Function() _2年小テスト.My.MyProject.Forms.Form92, Function() _2年小テスト.My.MyProject.Forms.Form93,
                                                    Function() _2年小テスト.My.MyProject.Forms.Form94, Function() _2年小テスト.My.MyProject.Forms.Form96,
                                                    Function() _2年小テスト.My.MyProject.Forms.Form97)
    End Sub

    ''' <summary>A root at the start of a shorter numerator gets its overline on every sheet.</summary>
    <Fact>
    Public Sub SheetsDrawTheOverlineOfARootStartingANumerator()
        Chapter7Tests.AssertSheetsDrawTheOverlineOfARootStartingANumerator(Shown(), Function() _2年小テスト.My.MyProject.Forms.Form92, Function() _2年小テスト.My.MyProject.Forms.Form93,
                                                                           Function() _2年小テスト.My.MyProject.Forms.Form94, Function() _2年小テスト.My.MyProject.Forms.Form96,
                                                                           Function() _2年小テスト.My.MyProject.Forms.Form97)
    End Sub
End Class
