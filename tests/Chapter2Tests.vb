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

    ''' <summary>Fraction sums write each sign once: no "×+" in the product step (type 3), no term glued to the one before it
    ''' in the split step and no leading "+" when the x terms cancel (type 2).</summary>
    <Fact>
    Public Sub FractionStepsAndAnswersWriteEachSignOnce()
        Dim f = Shown(), cancelled = False
        For n = 1 To 3
            Click(f, "Button3")
            For i = 1 To 10
                Assert.DoesNotContain("×+", CStr(f.stkota(i)))
            Next
        Next
        For n = 1 To 300
            Click(f, "Button2")
            For i = 1 To 10
                Assert.DoesNotMatch("[a-z]#", CStr(f.stkota(i)))
                Assert.False(CStr(f.mkota(i)).StartsWith("+"), f.monst(i) & "=" & f.mkota(i))
                If CStr(f.monst(i)).Contains("y") AndAlso Not CStr(f.mkota(i)).Contains("x") Then cancelled = True
            Next
            If cancelled Then Exit For
        Next
        Assert.True(cancelled)
    End Sub
End Class
