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
    ''' 後半4問 印刷 (Button21) lays out problems 7–10 with their working as (1)–(4): the sheet stays
    ''' the same when problems 1–4 are overwritten by 7–10, for 等式変形① (layout 3) and the 連立 layouts
    ''' 5, 6 and 7.
    ''' </summary>
    <Fact>
    Public Sub SecondHalfSheetShowsProblemsSevenToTen()
        Dim f = Shown()
        For Each b In {"Button1", "Button6", "Button11", "Button16"}
            f.miti(2) = 0 ' as a fresh Form81 has it (等式変形 leaves 3)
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
