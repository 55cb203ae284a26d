''' <summary>
''' Answers of the simultaneous equations come in lowest terms: a common factor above the old
''' divisor bound (20 or 2000) was left in, e.g. x=#12/3#, y=#0/2#.
''' </summary>
Public Class ReductionTests
    Shared ReadOnly Fraction As New Text.RegularExpressions.Regex("#(\d+)/(\d+)#")

    Shared Sub AssertLowest(answer As String, what As String)
        For Each m As Text.RegularExpressions.Match In Fraction.Matches(answer)
            Assert.True(Numerics.BigInteger.GreatestCommonDivisor(CLng(m.Groups(1).Value), CLng(m.Groups(2).Value)).IsOne, what & ": " & answer)
        Next
    End Sub

    ''' <summary>HoSiki8, 9, 13, 15 of Form101/105/111 and 連立方程式 Mon2, Mon6, Mon8 of Form91.</summary>
    <Fact>
    Public Sub SimultaneousEquationAnswersAreInLowestTerms()
        For Each f As Object In {_2年小テスト.My.MyProject.Forms.Form101, _2年小テスト.My.MyProject.Forms.Form105, _2年小テスト.My.MyProject.Forms.Form111}
            f.Show()
            For Each n In {308, 309, 313, 315}
                For r = 1 To 300
                    f.SikiAtai(n)
                    AssertLowest(f.mkota0, CType(f, Form).Name & " " & n)
                Next
            Next
        Next
        Dim g = _2年小テスト.My.MyProject.Forms.Form91
        g.Show()
        For Each b In {g.Button2, g.Button6, g.Button8}
            For r = 1 To 60
                b.PerformClick()
                For i = 1 To 10
                    AssertLowest(g.mkota(i), b.Name)
                Next
            Next
        Next
    End Sub
End Class
