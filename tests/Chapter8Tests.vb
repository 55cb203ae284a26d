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
End Class
