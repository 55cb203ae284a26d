Public Class Form105Tests
    ' Dark pixels in the sheet's title strip (left of the name box).
    Private Shared Function TitleInk(bmp As Bitmap) As Integer
        Dim n As Integer = 0
        For x = 100 To 699
            For y = 10 To 59
                If bmp.GetPixel(x, y).GetBrightness() < 0.5 Then n += 1
            Next
        Next
        Return n
    End Function

    <Fact>
    Public Sub Button2FillsForm107WithSystemsSolutionsAndTitle()
        Dim f = _2年小テスト.My.MyProject.Forms.Form105
        f.Show()
        f.TextBox1.Text = "301" : f.TextBox2.Text = "303" : f.TextBox3.Text = "305"
        f.TextBox4.Text = "307" : f.TextBox5.Text = "318" : f.TextBox6.Text = "319"
        f.RadioButton40.Checked = True
        f.TextBox8.Text = "No.7"
        f.Button2.PerformClick()
        Dim s = _2年小テスト.My.MyProject.Forms.Form107
        Assert.Equal({5, 5, 6, 7, 9, 9}, s.moniti.Skip(1).Take(6).ToArray())
        For i = 1 To 6
            Assert.Equal(f.mondai(i), s.mondai(i))
            Assert.Contains("=", s.mondai(i).Split("\"c)(1))
            Assert.StartsWith("x=", s.monkotas(i))
            Assert.Contains("\y=", s.monkotas(i))
        Next
        Assert.True(TitleInk(CType(s.PictureBox1.Image, Bitmap)) > 0)

        ' 変更 with an empty free title leaves the title strip blank.
        f.RadioButton39.Checked = True
        f.TextBox7.Text = ""
        f.Button2.PerformClick()
        Assert.Equal(0, TitleInk(CType(_2年小テスト.My.MyProject.Forms.Form107.PictureBox1.Image, Bitmap)))
        f.RadioButton40.Checked = True
    End Sub

    <Fact>
    Public Sub Button7DrawsEveryListedTypeIncludingTheLast()
        Dim f = _2年小テスト.My.MyProject.Forms.Form105
        f.Show()
        Dim boxes = {f.TextBox9, f.TextBox10, f.TextBox11, f.TextBox12, f.TextBox13, f.TextBox14}
        Dim labels = {f.Label16, f.Label17, f.Label18, f.Label19, f.Label20, f.Label21}
        For Each b In boxes
            b.Text = "301,318"
        Next
        Dim seen = labels.Select(Function(x) New HashSet(Of String)).ToArray()
        For run = 1 To 20
            f.Button7.PerformClick()
            Dim s = _2年小テスト.My.MyProject.Forms.Form107
            For i = 1 To 6
                Dim drawn = labels(i - 1).Text
                Assert.Contains(drawn, {"301", "318"})
                seen(i - 1).Add(drawn)
                ' 301 is an addition-method system (layout 5), 318 two lines set equal (layout 9).
                Assert.Equal(If(drawn = "301", 5, 9), s.moniti(i))
                Assert.Equal(f.mondai(i), s.mondai(i))
            Next
        Next
        Assert.All(seen, Sub(h) Assert.Contains("318", h))
    End Sub

    <Fact>
    Public Sub Button1FillsForm106WithTheNineteenTypes()
        Dim f = _2年小テスト.My.MyProject.Forms.Form105
        f.Show()
        f.Button1.PerformClick()
        Dim l = _2年小テスト.My.MyProject.Forms.Form106
        Assert.Equal({5, 5, 5, 5, 6, 6, 7, 7, 7, 7, 7, 7, 7, 7, 8, 8, 8, 9, 9}, l.moniti.Skip(1).Take(19).ToArray())
        For i = 1 To 19
            Assert.Equal(f.mondai(i), l.mondai(i))
            Assert.Contains("\", l.mondai(i))
            Assert.Contains("y=", l.monkotas(i))
        Next
        Assert.NotNull(l.PictureBox1.Image)
    End Sub

    <Fact>
    Public Sub RangesSaveAndLoadThroughData2RRmon()
        Dim f = _2年小テスト.My.MyProject.Forms.Form105
        f.Show()
        Dim boxes = {f.TextBox9, f.TextBox10, f.TextBox11, f.TextBox12, f.TextBox13, f.TextBox14}
        Dim lists = {"301", "302^305", "306,307", "308", "309^311,319", "318"}
        For i = 0 To 5
            boxes(i).Text = lists(i)
        Next
        f.ComboBox3.Text = "i6ranges"
        CatchMessage(Sub() f.Button5.PerformClick())
        Dim path = System.IO.Path.GetFullPath(".\data\2RRmon\i6ranges")
        Assert.True(File.Exists(path))
        For Each b In boxes
            b.Text = ""
        Next
        f.ComboBox4.Text = "i6ranges"
        f.Button6.PerformClick()
        Assert.Equal(lists, boxes.Select(Function(b) b.Text).ToArray())
        File.Delete(path)
    End Sub

    <Fact>
    Public Sub EmptyFileNameGetsItsMessage()
        Dim f = _2年小テスト.My.MyProject.Forms.Form105
        f.Show()
        f.ComboBox3.Text = ""
        Assert.Equal("ファイル名がありません。", CatchMessage(Sub() f.Button5.PerformClick()))
        f.TextBox9.Text = "301"
        f.ComboBox4.Text = ""
        Assert.Equal("ファイル名が選択されていません。", CatchMessage(Sub() f.Button6.PerformClick()))
        Assert.Equal("301", f.TextBox9.Text)
    End Sub

    <Fact>
    Public Sub SolutionSatisfiesItsSystem()
        Dim f = _2年小テスト.My.MyProject.Forms.Form105
        Dim eq As New System.Text.RegularExpressions.Regex("^(-?\d*)x([+-]\d*)y=(-?\d+)$")
        Dim coef = Function(t As String) If(t = "" Or t = "+", 1, If(t = "-", -1, CInt(t)))
        For n = 301 To 304
            For k = 1 To 5
                f.SikiAtai(n)
                Dim sol = f.mkota0.Split("\"c)
                Dim x = CInt(sol(0).Substring(2)), y = CInt(sol(1).Substring(2))
                For Each line In f.monst0.Split("\"c)
                    Dim m = eq.Match(line)
                    Assert.True(m.Success, line)
                    Assert.Equal(CInt(m.Groups(3).Value), coef(m.Groups(1).Value) * x + coef(m.Groups(2).Value) * y)
                Next
            Next
        Next
    End Sub

    <Fact>
    Public Sub Siki56AnswerHasTheThirdLetterCubed()
        Dim f = _2年小テスト.My.MyProject.Forms.Form105
        ' x × (yz)² × z: the third letter comes once squared and once alone.
        f.SikiAtai(56)
        Dim z = If(f.monst0.Contains("z"), "z", "c")
        Assert.EndsWith(z & "~", f.mkota0)
        Assert.EndsWith(z & "~", f.stkota0)
    End Sub

    <Fact>
    Public Sub EquationWorkingShowsEachSolvedValueOnceAndWellFormed()
        Dim f = _2年小テスト.My.MyProject.Forms.Form105
        f.Show()
        Form101Tests.CheckEquationWorking(f)
    End Sub

    <Fact>
    Public Sub ThreeFactorProductWorkingIsWellFormedAndMatchesTheAnswer()
        Dim f = _2年小テスト.My.MyProject.Forms.Form105
        f.Show()
        Form101Tests.CheckThreeFactorWorkingNumerator(f)
        Form101Tests.CheckThreeMonomialProductWorking(f)
    End Sub

    ''' <summary>The four front ends that make every calculation type through SikiAtai.</summary>
    Shared Function FrontEnds() As Object()
        Return {_2年小テスト.My.MyProject.Forms.Form101, _2年小テスト.My.MyProject.Forms.Form104, _2年小テスト.My.MyProject.Forms.Form105, _2年小テスト.My.MyProject.Forms.Form111}
    End Function

    ' Siki14, (ax+by)/p ± (cx+dy)/q with a fraction coefficient per letter: an answer whose x
    ' part cancels starts with no "+", every term of the first step after the first carries its
    ' sign, and the second step brings each letter's two terms over the least common denominator
    ' of the reduced fractions of the first step, so the numerators and it share no factor.
    <Fact>
    Public Sub Siki14AnswerAndWorkingAreWellFormed()
        Dim term As New System.Text.RegularExpressions.Regex("[+-]?#(\d+)/(\d+)#(?:x\^|[a-z])")
        For Each f In FrontEnds()
            f.Show()
            For run = 1 To 3000
                f.SikiAtai(14)
                Dim what = CType(f, Form).Name & ": " & f.monst0 & " -> " & f.stkota0 & " -> " & f.stkota1 & " -> " & f.mkota0
                Assert.False(CStr(f.mkota0).StartsWith("+"), what)
                Assert.DoesNotMatch("[a-z^]#", CStr(f.stkota0))
                Dim t = term.Matches(f.stkota1)
                Assert.Equal(4, t.Count)
                For i = 0 To 2 Step 2
                    Dim g = Numerics.BigInteger.GreatestCommonDivisor(CLng(t(i).Groups(1).Value), CLng(t(i + 1).Groups(1).Value))
                    Assert.True(Numerics.BigInteger.GreatestCommonDivisor(g, CLng(t(i).Groups(2).Value)).IsOne, what)
                Next
            Next
        Next
    End Sub

    ' Siki70 and Siki71 divide by a squared fraction: the products reach 9·9·81, so with all three
    ' fractions 8/9 the answer was 6/6 while the divisor search stopped at 1000 (about once in
    ' 5000 problems).
    <Fact>
    Public Sub Siki70And71AnswersAreInLowestTerms()
        Dim fraction As New System.Text.RegularExpressions.Regex("#(\d+)/(\d+)#")
        For Each f In FrontEnds()
            f.Show()
            For Each n In {70, 71}
                For run = 1 To 20000
                    f.SikiAtai(n)
                    Dim m = fraction.Match(f.mkota0)
                    If m.Success AndAlso Not Numerics.BigInteger.GreatestCommonDivisor(CLng(m.Groups(1).Value), CLng(m.Groups(2).Value)).IsOne Then
                        Assert.Fail(CType(f, Form).Name & " " & n & ": " & f.monst0 & " -> " & f.mkota0)
                    End If
                Next
            Next
        Next
    End Sub

    ' Working lines: Siki4's flipped term of coefficient 1 reads "-y", not "-1y"; in Siki15 a
    ' positive second fraction follows "×" with no "+"; in Siki69 only a negative reciprocal is
    ' put in the brackets Í…Ì.
    <Fact>
    Public Sub WorkingLinesHaveNoStraySignsOrBrackets()
        For Each f In FrontEnds()
            f.Show()
            Dim name = CType(f, Form).Name
            For run = 1 To 300
                f.SikiAtai(4)
                Assert.DoesNotMatch("[+-]1[a-z]", name & " " & f.stkota0 & " " & f.stkota1)
                f.SikiAtai(15)
                Assert.DoesNotContain("×+", name & " " & f.stkota0)
                f.SikiAtai(69)
                Assert.DoesNotContain("Í#", name & " " & f.stkota0)
            Next
        Next
    End Sub

    <Fact>
    Public Sub EmptyTypeBoxGetsTheMessageAndReversedRangesDraw()
        Dim f = _2年小テスト.My.MyProject.Forms.Form105
        f.Show()
        Form101Tests.CheckEmptyTypeBox(f, 301, "301～319の数字を入力して下さい。")
        Form101Tests.CheckReversedRanges(f, {301, 305, 310, 315, 301, 310})
    End Sub
End Class
