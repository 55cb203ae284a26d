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
        Dim strips = Function(img As Image) Enumerable.Range(0, (img.Width + 99) \ 100).Select(Function(k) Ink(img, New Rectangle(100 * k, 0, 100, img.Height))).ToArray()
        For Each p In sheets
            Click(f, p.Key)
            Dim afterRearranging = strips(Picture(p.Value.Invoke()))
            f.miti(2) = 0
            Click(f, p.Key)
            Assert.Equal(strips(Picture(p.Value.Invoke())), afterRearranging)
        Next
    End Sub

    ''' <summary>
    ''' 後半4問 印刷 (Button21) lays out problems 7–10 with their working as (1)–(4): the sheet stays
    ''' the same when problems 1–4 are overwritten by 7–10, for 等式変形① (layout 3) and the 連立 layouts
    ''' 5, 6 and 7.
    ''' </summary>
    <Fact>
    Public Sub SecondHalfSheetShowsProblemsSevenToTen()
        Dim f = Shown()
        For Each b In {"Button1", "Button6", "Button11", "Button16"}
            Click(f, b)
            Click(f, "Button21")
            Dim made = Pixels(Picture(_2年小テスト.My.MyProject.Forms.Form84))
            For i = 1 To 4
                f.monst(i) = f.monst(i + 6) : f.mkota(i) = f.mkota(i + 6)
                For k = 0 To 20 Step 10
                    f.stkota(i + k) = f.stkota(i + k + 6)
                Next
            Next
            Click(f, "Button21")
            Assert.True(made.SequenceEqual(Pixels(Picture(_2年小テスト.My.MyProject.Forms.Form84))), b)
        Next
    End Sub

    Shared Function Pixels(img As Image) As Byte()
        Using ms As New IO.MemoryStream()
            img.Save(ms, Imaging.ImageFormat.Bmp)
            Return ms.ToArray()
        End Using
    End Function
End Class
