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

    ''' <summary>
    ''' Coefficient answers of Siki79 and Siki54 to 57 in Form101/104/105/111, 文字式 Mon7 of Form71
    ''' and the slopes of Form131 Mon12, e.g. #4/2#xy, #16/54#xy~z, y=#2/2#x. The products reach
    ''' 59049 while the divisors stopped at 10, 100 or 1000 (Siki54 to 57 slipped about once in 4000).
    ''' </summary>
    <Fact>
    Public Sub CoefficientAnswersAreInLowestTerms()
        For Each f As Object In {_2年小テスト.My.MyProject.Forms.Form101, _2年小テスト.My.MyProject.Forms.Form104, _2年小テスト.My.MyProject.Forms.Form105, _2年小テスト.My.MyProject.Forms.Form111}
            f.Show()
            For Each n In {54, 55, 56, 57, 79}
                Dim what = CType(f, Form).Name & " " & n
                For r = 1 To 2000
                    f.SikiAtai(n)
                    AssertLowest(f.mkota0, what)
                Next
            Next
        Next
        Dim g = _2年小テスト.My.MyProject.Forms.Form71
        g.Show()
        For r = 1 To 50
            g.Button7.PerformClick()
            For i = 1 To 10
                AssertLowest(g.mkota(i), "Form71 Mon7")
            Next
        Next
        Dim h = _2年小テスト.My.MyProject.Forms.Form131
        h.Show()
        For r = 1 To 30
            h.Button16.PerformClick()
            AssertLowest(h.monkotas(1) & h.monkotas(2), "Form131 Mon12")
        Next
    End Sub
End Class
