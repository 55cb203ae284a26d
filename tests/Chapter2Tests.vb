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
    <Fact>
    Public Sub SheetsPrintInProportion()
        Chapter1Tests.AssertSheetsPrintInProportion(Shown(), {Function() _2年小テスト.My.MyProject.Forms.Form22, Function() _2年小テスト.My.MyProject.Forms.Form23,
                                                              Function() _2年小テスト.My.MyProject.Forms.Form24, Function() _2年小テスト.My.MyProject.Forms.Form26,
                                                              Function() _2年小テスト.My.MyProject.Forms.Form27})
    End Sub

    ''' <summary>A root at the start of a shorter numerator gets its overline on every sheet.</summary>
    <Fact>
    Public Sub SheetsDrawTheOverlineOfARootStartingANumerator()
        Dim f = Shown()
        Click(f, "Button1")
        For Each b In Chapter1Tests.SheetButtons
            Click(f, b)
        Next
        For Each s As Form In {_2年小テスト.My.MyProject.Forms.Form22, _2年小テスト.My.MyProject.Forms.Form23, _2年小テスト.My.MyProject.Forms.Form24,
                               _2年小テスト.My.MyProject.Forms.Form26, _2年小テスト.My.MyProject.Forms.Form27}
            Assert.True(Chapter1Tests.RootOverlineInk(s, 1000, 960) > 0, s.Name)
        Next
    End Sub
End Class
