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

    ''' <summary>
    ''' 後半4問 印刷 (Button21, Form94) draws problems 7–10 with their working as (1)–(4): the sheet is
    ''' the one drawn after problems 1–4 (with their answers and working) are overwritten by 7–10.
    ''' </summary>
    <Fact>
    Public Sub LatterFourSheetDrawsProblemsSevenToTen()
        Dim f = Shown()
        Dim png = Function() As Byte()
                      Using m As New IO.MemoryStream
                          Picture(_2年小テスト.My.MyProject.Forms.Form94).Save(m, Imaging.ImageFormat.Png)
                          Return m.ToArray()
                      End Using
                  End Function
        For Each b In {"Button1", "Button15"}
            Click(f, b)
            Click(f, "Button21")
            Dim drawn = png()
            Dim monst = CType(f.monst, String()), mkota = CType(f.mkota, String()), stkota = CType(f.stkota, String())
            For k = 1 To 4
                Assert.NotEqual(monst(k + 6), monst(k))
                monst(k) = monst(k + 6) : mkota(k) = mkota(k + 6)
                For o = 0 To 20 Step 10
                    stkota(k + o) = stkota(k + 6 + o)
                Next
            Next
            Click(f, "Button21")
            Assert.True(drawn.SequenceEqual(png()), b)
        Next
    End Sub
End Class
