Public Class Chapter3Tests
    Inherits ChapterTests

    Public Sub New()
        MyBase.New(Function() _2年小テスト.My.MyProject.Forms.Form31, Function() _2年小テスト.My.MyProject.Forms.Form35,
                   Function() _2年小テスト.My.MyProject.Forms.Form32, Function() _2年小テスト.My.MyProject.Forms.Form33,
                   Function() _2年小テスト.My.MyProject.Forms.Form34, Function() _2年小テスト.My.MyProject.Forms.Form36,
                   Function() _2年小テスト.My.MyProject.Forms.Form37)
    End Sub

    Protected Overrides ReadOnly Property ShapeType As Integer = 5
    Protected Overrides ReadOnly Property Shape As New Text.RegularExpressions.Regex("^\(?(?<c>-?\d*)(?<v>[a-z]+)\)?×\(?(?<d>-?\d*)\k<v>\)?$")

    ''' <summary>乗法1: (cx)×(dx) is (cd)x^ — coefficients multiply and each letter is squared.</summary>
    <Fact>
    Public Sub LikeMonomialsMultiplyToSquares()
        For Each p In MakeShapeProblems()
            Dim g = p.Problem.Groups
            Assert.Equal(Poly((Coef(g("c").Value) * Coef(g("d").Value), String.Concat(g("v").Value.Select(Function(ch) ch & "^")))), p.Answer)
        Next
    End Sub
End Class
