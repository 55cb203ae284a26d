Public Class Form104Tests
    Private Shared Function Shown() As Form104
        Dim f = _2年小テスト.My.MyProject.Forms.Form104
        f.Show()
        Return f
    End Function

    ' Counts the non-white pixels of a rectangle of the sheet (every second pixel).
    Private Shared Function Ink(bmp As Bitmap, x0 As Integer, y0 As Integer, x1 As Integer, y1 As Integer) As Integer
        Dim n = 0
        For x = x0 To x1 Step 2
            For y = y0 To y1 Step 2
                If bmp.GetPixel(x, y).GetBrightness() < 0.5 Then n += 1
            Next
        Next
        Return n
    End Function

    <Fact>
    Public Sub Button1FillsForm108WithEightRearrangingProblems()
        Dim f = Shown()
        f.Button1.PerformClick()
        Dim s = _2年小テスト.My.MyProject.Forms.Form108
        For i = 1 To 8
            Dim m = System.Text.RegularExpressions.Regex.Match(s.mondai(i), "\[(.)\]$")
            Assert.True(m.Success, s.mondai(i))
            Assert.StartsWith(m.Groups(1).Value & "=", s.monkotas(i))
            Assert.Equal(3, s.moniti(i))
        Next
        Assert.True(Ink(CType(s.PictureBox1.Image, Bitmap), 0, 0, 1200, 400) > 100)
    End Sub

    <Fact>
    Public Sub Button2FillsForm109WithTitleAndNameBoxFromForm104()
        Dim f = Shown()
        Dim boxes = {f.TextBox1, f.TextBox2, f.TextBox3, f.TextBox4, f.TextBox5, f.TextBox6}
        Dim types = {"1", "5", "201", "208", "312", "313"}
        For i = 0 To 5
            boxes(i).Text = types(i)
        Next
        f.RadioButton39.Checked = True
        f.RadioButton4.Checked = True
        f.TextBox7.Text = ""
        f.Button2.PerformClick()
        Dim s = _2年小テスト.My.MyProject.Forms.Form109
        For i = 1 To 6
            Assert.NotEqual("", s.mondai(i))
            Assert.Equal(f.mondai(i), s.mondai(i))
        Next
        Assert.Equal({1, 4, 3, 3, 7, 7}, s.moniti.Skip(1).Take(6).ToArray())
        Dim img = CType(s.PictureBox1.Image, Bitmap)
        Assert.Equal(0, Ink(img, 100, 10, 700, 74))
        Assert.Equal(0, Ink(img, 740, 28, 1294, 92))

        f.TextBox7.Text = "等式の変形"
        f.RadioButton3.Checked = True
        f.Button2.PerformClick()
        img = CType(_2年小テスト.My.MyProject.Forms.Form109.PictureBox1.Image, Bitmap)
        Assert.True(Ink(img, 100, 10, 700, 74) > 50)
        Assert.True(Ink(img, 740, 28, 1294, 92) > 50)
        f.RadioButton40.Checked = True
    End Sub

    <Fact>
    Public Sub Button7DrawsEachProblemFromItsBoxIncludingTheLastValue()
        Dim f = Shown()
        For Each t In {f.TextBox9, f.TextBox10, f.TextBox11, f.TextBox12, f.TextBox13, f.TextBox14}
            t.Text = "205,208"
        Next
        Dim seen As New HashSet(Of String)
        For run = 1 To 4
            f.Button7.PerformClick()
            Dim s = _2年小テスト.My.MyProject.Forms.Form109
            For Each l In {f.Label16, f.Label17, f.Label18, f.Label19, f.Label20, f.Label21}
                Assert.Contains(l.Text, {"205", "208"})
                seen.Add(l.Text)
            Next
            For i = 1 To 6
                Assert.Equal(3, s.moniti(i))
                Assert.EndsWith("]", s.mondai(i))
            Next
        Next
        Assert.Contains("208", seen)
    End Sub

    <Fact>
    Public Sub SaveThenLoadRoundTripsBothSetsOfBoxes()
        Dim f = Shown()
        Dim nums = {f.TextBox1, f.TextBox2, f.TextBox3, f.TextBox4, f.TextBox5, f.TextBox6}
        Dim ranges = {f.TextBox9, f.TextBox10, f.TextBox11, f.TextBox12, f.TextBox13, f.TextBox14}
        For i = 0 To 5
            nums(i).Text = (201 + i).ToString()
            ranges(i).Text = "201^20" & (i + 3).ToString() & ",301"
        Next
        f.ComboBox1.Text = "t104"
        f.ComboBox3.Text = "t104"
        CatchMessage(Sub() f.Button3.PerformClick())
        CatchMessage(Sub() f.Button5.PerformClick())
        Assert.Equal("201\202\203\204\205\206", File.ReadAllText(Path.GetFullPath(".\data\2Hmon\") & "t104"))
        Assert.True(File.Exists(Path.GetFullPath(".\data\2HRmon\") & "t104"))
        f.Button8.PerformClick()
        f.Button9.PerformClick()
        f.ComboBox2.Text = "t104"
        f.ComboBox4.Text = "t104"
        f.Button4.PerformClick()
        f.Button6.PerformClick()
        For i = 0 To 5
            Assert.Equal((201 + i).ToString(), nums(i).Text)
            Assert.Equal("201^20" & (i + 3).ToString() & ",301", ranges(i).Text)
        Next
    End Sub

    <Fact>
    Public Sub EmptyFileNameGetsItsMessage()
        Dim f = Shown()
        f.ComboBox1.Text = ""
        f.ComboBox2.Text = ""
        f.ComboBox3.Text = ""
        f.ComboBox4.Text = ""
        Assert.Equal("ファイル名がありません。", CatchMessage(Sub() f.Button3.PerformClick()))
        Assert.Equal("ファイル名が選択されていません。", CatchMessage(Sub() f.Button4.PerformClick()))
        Assert.Equal("ファイル名がありません。", CatchMessage(Sub() f.Button5.PerformClick()))
        Assert.Equal("ファイル名が選択されていません。", CatchMessage(Sub() f.Button6.PerformClick()))
    End Sub

    <Fact>
    Public Sub ClearButtonsEmptyTheBoxes()
        Dim f = Shown()
        Dim nums = {f.TextBox1, f.TextBox2, f.TextBox3, f.TextBox4, f.TextBox5, f.TextBox6}
        Dim ranges = {f.TextBox9, f.TextBox10, f.TextBox11, f.TextBox12, f.TextBox13, f.TextBox14}
        For i = 0 To 5
            nums(i).Text = "201"
            ranges(i).Text = "201,202"
        Next
        f.Button8.PerformClick()
        Assert.All(nums, Sub(t) Assert.Equal("", t.Text))
        Assert.All(ranges, Sub(t) Assert.Equal("201,202", t.Text))
        f.Button9.PerformClick()
        Assert.All(ranges, Sub(t) Assert.Equal("", t.Text))
    End Sub

    ' MoSiki1: a·X + b·Y = c solved for X must give X = (p·Y + q)/d with a·p = -d·b and a·q = d·c.
    <Fact>
    Public Sub RearrangedAnswerFollowsFromItsEquation()
        Dim f = Shown()
        Dim coef = Function(s As String) If(s = "" Or s = "+", 1, If(s = "-", -1, Integer.Parse(s)))
        For run = 1 To 200
            f.SikiAtai(201)
            Dim q = System.Text.RegularExpressions.Regex.Match(f.monst0, "^(-?\d*)([a-z])([+-]\d*)([a-z])=(-?\d+) +\[([a-z])\]$")
            Assert.True(q.Success, f.monst0)
            Dim a = coef(q.Groups(1).Value), b = coef(q.Groups(3).Value), c = Integer.Parse(q.Groups(5).Value)
            Dim x = q.Groups(2).Value, y = q.Groups(4).Value
            Assert.Equal(x, q.Groups(6).Value)
            Dim r = System.Text.RegularExpressions.Regex.Match(f.mkota0, "^" & x & "=(?:#(-?\d*)" & y & "([+-]\d+)/(\d+)#|(-?\d*)" & y & "([+-]\d+))$")
            Assert.True(r.Success, f.monst0 & " -> " & f.mkota0)
            Dim p, k, d As Integer
            If r.Groups(3).Success Then
                p = coef(r.Groups(1).Value) : k = Integer.Parse(r.Groups(2).Value) : d = Integer.Parse(r.Groups(3).Value)
            Else
                p = coef(r.Groups(4).Value) : k = Integer.Parse(r.Groups(5).Value) : d = 1
            End If
            Assert.True(a * p = -d * b And a * k = d * c, f.monst0 & " -> " & f.mkota0)
        Next
    End Sub

    ' x × (yz)² × z gives x·y²·z³: "~" is the cube mark the sheets draw.
    <Fact>
    Public Sub Siki56AnswerHasZCubed()
        Dim f = Shown()
        For run = 1 To 20
            f.SikiAtai(56)
            Assert.Matches("(xy\^z|ab\^c)~$", f.mkota0)
        Next
    End Sub

    <Fact>
    Public Sub EquationWorkingShowsEachSolvedValueOnceAndWellFormed()
        Form101Tests.CheckEquationWorking(Shown())
    End Sub

    <Fact>
    Public Sub ThreeFactorProductWorkingIsWellFormedAndMatchesTheAnswer()
        Dim f = Shown()
        Form101Tests.CheckThreeFactorWorkingNumerator(f)
        Form101Tests.CheckThreeMonomialProductWorking(f)
    End Sub

    ' Siki36 to Siki38, a monomial ÷ a monomial: the written-out numerator of the working holds the
    ' dividend's letters as often as the dividend has them, also when its coefficient is 1 or -1
    ' (x× x× y was written for xy).
    <Fact>
    Public Sub Siki36To38WorkingWritesOutTheDividend()
        For Each f In Form105Tests.FrontEnds()
            f.Show()
            For Each n In {36, 37, 38}
                For run = 1 To 1000
                    f.SikiAtai(n)
                    Dim want As New List(Of String)
                    For Each c In System.Text.RegularExpressions.Regex.Replace(CStr(f.monst0).Split("÷"c)(0), "[-0-9]", "")
                        want.Add(If(c = "^"c, want.Last(), c.ToString()))
                    Next
                    Dim written = System.Text.RegularExpressions.Regex.Match(f.stkota1, "^-?#(?:\d+× )?(.*?)/").Groups(1).Value
                    Assert.True(String.Join("× ", want) = written, CType(f, Form).Name & ": " & f.monst0 & " -> " & f.stkota1)
                Next
            Next
        Next
    End Sub

    <Fact>
    Public Sub EmptyTypeBoxGetsTheMessageAndReversedRangesDraw()
        Dim f = Shown()
        Form101Tests.CheckEmptyTypeBox(f, 201, "201～208の数字を入力して下さい。")
        Form101Tests.CheckReversedRanges(f, {201, 202, 203, 204, 201, 204})
    End Sub
End Class
