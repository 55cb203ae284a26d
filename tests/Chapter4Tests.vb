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

    ''' <summary>Chapter 4's sheets, as Chapter3Tests.AssertSheetsPrintAndDrawFractions says.</summary>
    <Fact>
    Public Sub SheetsPrintInProportionAndDrawFractionsAsTheyShould()
        Chapter3Tests.AssertSheetsPrintAndDrawFractions(Chapter3Tests.Sheets(Shown(),
            Function() _2年小テスト.My.MyProject.Forms.Form42, Function() _2年小テスト.My.MyProject.Forms.Form43,
            Function() _2年小テスト.My.MyProject.Forms.Form44, Function() _2年小テスト.My.MyProject.Forms.Form46,
            Function() _2年小テスト.My.MyProject.Forms.Form47))
    End Sub
End Class
