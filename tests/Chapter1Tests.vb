Public Class Chapter1Tests
    Inherits ChapterTests

    Public Sub New()
        MyBase.New(Function() _2年小テスト.My.MyProject.Forms.Form11, Function() _2年小テスト.My.MyProject.Forms.Form15,
                   Function() _2年小テスト.My.MyProject.Forms.Form12, Function() _2年小テスト.My.MyProject.Forms.Form13,
                   Function() _2年小テスト.My.MyProject.Forms.Form14, Function() _2年小テスト.My.MyProject.Forms.Form16,
                   Function() _2年小テスト.My.MyProject.Forms.Form17)
    End Sub

    Protected Overrides ReadOnly Property ShapeType As Integer = 1
    Protected Overrides ReadOnly Property Shape As New Text.RegularExpressions.Regex("^(?:(?<c>[+-]?\d*)(?<v>x\^|[xyab])){4}$")

    ''' <summary>同類項1: kx+my+lx+iy is (k+l)x+(m+i)y.</summary>
    <Fact>
    Public Sub LikeTermsAreGathered()
        For Each p In MakeShapeProblems()
            Dim c = p.Problem.Groups("c").Captures, v = p.Problem.Groups("v").Captures
            Assert.Equal(v(0).Value, v(2).Value)
            Assert.Equal(Poly((Coef(c(0).Value) + Coef(c(2).Value), v(0).Value), (Coef(c(1).Value) + Coef(c(3).Value), v(1).Value)), p.Answer)
        Next
    End Sub

    ''' <summary>答表示 redraws column sums (同類項筆算1) in columns, each with its rule under the second row.</summary>
    <Fact>
    Public Sub AnswerButtonRedrawsColumnSumsInColumns()
        Dim f = _2年小テスト.My.MyProject.Forms.Form11
        f.Show()
        f.RadioButton6.Checked = True
        f.Button5.PerformClick()
        f.Button12.PerformClick()
        Assert.True(Enumerable.Range(55, 170).All(Function(x) Ink(f.PictureBox1.Image, New Rectangle(x, 126, 1, 3)) > 0))
    End Sub

    ''' <summary>同類項4 (A)-(B): a term +y in B becomes -y, not -1y, once the bracket is removed.</summary>
    <Fact>
    Public Sub SubtractedUnitTermLosesItsOne()
        Dim f = Shown(), seen = False
        For n = 1 To 200
            Click(f, "Button4")
            For i = 1 To 10
                Assert.DoesNotMatch("\D1[a-z]", CStr(f.stkota(i)) & " " & CStr(f.stkota(i + 10)))
                If Text.RegularExpressions.Regex.IsMatch(f.monst(i), "\+[a-z]\)$") Then seen = True
            Next
            If seen Then Exit For
        Next
        Assert.True(seen)
    End Sub
End Class
