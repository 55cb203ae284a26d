Public Class Chapter4Tests
    Inherits ChapterTests

    Public Sub New()
        MyBase.New(Function() _2年小テスト.My.MyProject.Forms.Form41, Function() _2年小テスト.My.MyProject.Forms.Form45,
                   Function() _2年小テスト.My.MyProject.Forms.Form42, Function() _2年小テスト.My.MyProject.Forms.Form43,
                   Function() _2年小テスト.My.MyProject.Forms.Form44, Function() _2年小テスト.My.MyProject.Forms.Form46,
                   Function() _2年小テスト.My.MyProject.Forms.Form47)
    End Sub

    Protected Overrides ReadOnly Property ShapeType As Integer = 10
    Protected Overrides ReadOnly Property Shape As New Text.RegularExpressions.Regex("^(?:×?\(?(?<c>-?\d*)(?<v>[a-z])\)?){3}$")

    ''' <summary>複数乗法1: three monomials multiply coefficients, letters in alphabetical order.</summary>
    <Fact>
    Public Sub ThreeMonomialsMultiply()
        For Each p In MakeShapeProblems()
            Dim g = p.Problem.Groups
            Dim c = g("c").Captures.Cast(Of Text.RegularExpressions.Capture).Aggregate(1, Function(n, x) n * Coef(x.Value))
            Assert.Equal(Poly((c, String.Concat(g("v").Captures.Cast(Of Text.RegularExpressions.Capture).Select(Function(x) x.Value).OrderBy(Function(x) x)))), p.Answer)
        Next
    End Sub

    ''' <summary>
    ''' Working with a coefficient ±1: types 1 and 2 expand x^y (xy^) as x×x×y (x×y×y), three letters; type 12 drops the
    ''' factor (-1)², as it drops 1.
    ''' </summary>
    <Fact>
    Public Sub UnitCoefficientsLeaveNoStrayFactorInTheWorking()
        Dim f = Shown()
        For Each t In {({"Button1", "^-?[a-z]\^[a-z]÷"}), ({"Button2", "^-?[a-z]{2}\^÷"}), ({"Button16", "\(-[a-z]\)\^"})}
            Dim seen = False
            For n = 1 To 300
                Click(f, t(0))
                For i = 1 To 10
                    If t(0) = "Button16" Then
                        Assert.DoesNotMatch("^1×", CStr(f.stkota(i)))
                    Else
                        Assert.Equal(3, Text.RegularExpressions.Regex.Match(f.stkota(i + 10), "#(.*)/").Groups(1).Value.Count(Function(ch) Char.IsLetter(ch)))
                    End If
                    If Text.RegularExpressions.Regex.IsMatch(f.monst(i), t(1)) Then seen = True
                Next
                If seen Then Exit For
            Next
            Assert.True(seen, t(0))
        Next
    End Sub
End Class
