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

    ''' <summary>
    ''' 連立 by substitution (type 9) on the ten-problem sheet Form92: each answer shows its third
    ''' working line (e.g. "12x=-24" or "x=-2") under the second, left of the y step's column, at
    ''' y = 75i + 100 on the answer half (odd items 75 lower). It was measured but never drawn.
    ''' </summary>
    <Fact>
    Public Sub TenProblemSheetDrawsTheThirdWorkingLineOfSubstitution()
        Dim f = Shown()
        Click(f, "Button15")
        Click(f, "Button10")
        Dim img = Picture(_2年小テスト.My.MyProject.Forms.Form92)
        For i = 1 To 10
            Dim x = If(i Mod 2 = 0, 650, 0), y = 75 * i + If(i Mod 2 = 0, 0, 75) + 1040 + 100
            Assert.True(Ink(img, New Rectangle(x + 186, y + 8, 230, 14)) > 0, "(" & i & ") " & f.stkota(i))
        Next
    End Sub

    ''' <summary>
    ''' The chosen-problems sheet Form96 (TextBox3–8 pick the problems) draws the chosen problem's
    ''' third working row in layouts 7 and 8 (Button2, Button8): the sheet for the picks 1, 2, 5, 6,
    ''' 9, 10 is the one for the picks 1–6 after problems 5, 6, 9, 10 are moved to 3–6.
    ''' </summary>
    <Fact>
    Public Sub ChosenProblemsSheetDrawsTheChosenProblemsThirdWorkingRow()
        Dim f = Shown()
        Dim boxes = {"TextBox3", "TextBox4", "TextBox5", "TextBox6", "TextBox7", "TextBox8"}
        Dim kept = boxes.Select(Function(b) Ctl(f, b).Text).ToArray()
        Dim picks = {1, 2, 5, 6, 9, 10}
        Try
            For Each b In {"Button2", "Button8"}
                Click(f, b)
                For k = 0 To 5
                    Ctl(f, boxes(k)).Text = picks(k).ToString
                Next
                Click(f, "Button13")
                Dim drawn = Pixels(Picture(_2年小テスト.My.MyProject.Forms.Form96))
                For k = 0 To 5
                    f.monst(k + 1) = f.monst(picks(k)) : f.mkota(k + 1) = f.mkota(picks(k))
                    For r = 0 To 20 Step 10
                        f.stkota(k + 1 + r) = f.stkota(picks(k) + r)
                    Next
                    Ctl(f, boxes(k)).Text = (k + 1).ToString
                Next
                Click(f, "Button13")
                Assert.True(drawn.SequenceEqual(Pixels(Picture(_2年小テスト.My.MyProject.Forms.Form96))), b)
            Next
        Finally
            For k = 0 To 5
                Ctl(f, boxes(k)).Text = kept(k)
            Next
        End Try
    End Sub

    ''' <summary>
    ''' 連立方程式4 (fractional, Button16) with a second equation y = ax (no constant): its scaled
    ''' working line ends with the x term, with no bare "0" after it (not "35x-45=8x0").
    ''' </summary>
    <Fact>
    Public Sub FractionalPairWorkingLeavesOutAZeroConstant()
        Dim f = Shown()
        Dim noConstant = 0
        For run = 1 To 30
            Click(f, "Button16")
            For i = 1 To 10
                Assert.DoesNotMatch("x0", CStr(f.stkota(i)))
                If CStr(f.monst(i)).EndsWith("x") Then noConstant += 1 : Assert.EndsWith("x", CStr(f.stkota(i)).Split("\"c)(1))
            Next
        Next
        Assert.True(noConstant > 0, "連立方程式4 drew no zero constant")
    End Sub
End Class
