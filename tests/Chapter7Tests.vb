Public Class Chapter7Tests
    Inherits ChapterTests

    Public Sub New()
        MyBase.New(Function() _2年小テスト.My.MyProject.Forms.Form71, Function() _2年小テスト.My.MyProject.Forms.Form75,
                   Function() _2年小テスト.My.MyProject.Forms.Form72, Function() _2年小テスト.My.MyProject.Forms.Form73,
                   Function() _2年小テスト.My.MyProject.Forms.Form74, Function() _2年小テスト.My.MyProject.Forms.Form76,
                   Function() _2年小テスト.My.MyProject.Forms.Form77)
    End Sub

    Protected Overrides ReadOnly Property ShapeType As Integer = 1
    Protected Overrides ReadOnly Property Shape As New Text.RegularExpressions.Regex("^(?:÷?\(?(?<c>-?\d*)(?<m>(?:[a-z][\^~]?)+)\)?){3}$")

    ''' <summary>複数除法2: a÷b÷c divides the coefficients and subtracts the powers (^ square, ~ cube).</summary>
    <Fact>
    Public Sub MonomialsDivide()
        For Each p In MakeShapeProblems()
            Dim g = p.Problem.Groups, pow As New SortedDictionary(Of Char, Integer)
            For i = 0 To 2
                For Each t As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(g("m").Captures(i).Value, "[a-z][\^~]?")
                    If Not pow.ContainsKey(t.Value(0)) Then pow(t.Value(0)) = 0
                    pow(t.Value(0)) += If(i = 0, 1, -1) * (" ^~".IndexOf(t.Value.PadRight(2)(1)) + 1)
                Next
            Next
            Dim letters = String.Concat(pow.Where(Function(x) x.Value > 0).Select(Function(x) x.Key & {"", "", "^", "~"}(x.Value)))
            Assert.Equal(Poly((Coef(g("c").Captures(0).Value) \ (Coef(g("c").Captures(1).Value) * Coef(g("c").Captures(2).Value)), letters)), p.Answer)
        Next
    End Sub

    ''' <summary>後半4問 印刷 draws problems 7–10 with their working, in each layout the chapter's types use.</summary>
    <Fact>
    Public Sub SecondHalfSheetShowsProblemsSevenToTen()
        AssertSecondHalfSheetShowsProblemsSevenToTen("Button1", "Button11")
    End Sub

    ''' <summary>
    ''' Mon11 (Button15) with a coefficient of -1, e.g. y=-x+3 [x]: the first working line is already
    ''' the answer, so no further line follows (a blank one then the answer again was drawn).
    ''' </summary>
    <Fact>
    Public Sub SolvingWithCoefficientMinusOneEndsAtTheFirstLine()
        Dim f = Shown(), seen = 0
        For n = 1 To 100
            Click(f, "Button15")
            For i = 1 To 10
                If Text.RegularExpressions.Regex.IsMatch(f.monst(i), "=-[a-z][+-]") Then
                    seen += 1
                    Assert.Equal(CStr(f.mkota(i)), CStr(f.stkota(i)))
                    Assert.True(f.stkota(i + 10) = "" AndAlso f.stkota(i + 20) = "", f.monst(i) & ": " & f.stkota(i + 10) & " / " & f.stkota(i + 20))
                End If
            Next
            If seen >= 3 Then Exit For
        Next
        Assert.True(seen > 0)
    End Sub
End Class
