Public Class Chapter2Tests
    Inherits ChapterTests

    Public Sub New()
        MyBase.New(Function() _2年小テスト.My.MyProject.Forms.Form21, Function() _2年小テスト.My.MyProject.Forms.Form25,
                   Function() _2年小テスト.My.MyProject.Forms.Form22, Function() _2年小テスト.My.MyProject.Forms.Form23,
                   Function() _2年小テスト.My.MyProject.Forms.Form24, Function() _2年小テスト.My.MyProject.Forms.Form26,
                   Function() _2年小テスト.My.MyProject.Forms.Form27)
    End Sub

    Protected Overrides ReadOnly Property ShapeType As Integer = 5
    Protected Overrides ReadOnly Property Shape As New Text.RegularExpressions.Regex("^(?<a>-?\d*)\((?:(?<c>[+-]?\d*)(?<v>[a-z]\^?)){2}(?<d>[+-]\d+)\)$")

    ''' <summary>分配a(bx+cy+d): a multiplies every term.</summary>
    <Fact>
    Public Sub FactorIsDistributed()
        For Each p In MakeShapeProblems()
            Dim g = p.Problem.Groups, a = Coef(g("a").Value)
            Assert.Equal(Poly((a * Coef(g("c").Captures(0).Value), g("v").Captures(0).Value), (a * Coef(g("c").Captures(1).Value), g("v").Captures(1).Value), (a * CInt(g("d").Value), "")), p.Answer)
        Next
    End Sub
End Class
