Public Class Form111Tests
    Private Shared Function Inked(bmp As Bitmap, x0 As Integer, y0 As Integer, x1 As Integer, y1 As Integer) As Boolean
        For y = y0 To Math.Min(y1, bmp.Height - 1) Step 2
            For x = x0 To Math.Min(x1, bmp.Width - 1) Step 2
                If bmp.GetPixel(x, y).GetBrightness() < 0.5 Then Return True
            Next
        Next
        Return False
    End Function

    <Fact>
    Public Sub Button1ListsAllCalculationsAndSystems()
        Dim f = _2年小テスト.My.MyProject.Forms.Form111
        f.Show()
        f.Button1.PerformClick()
        Dim f2 = _2年小テスト.My.MyProject.Forms.Form112
        For i = 1 To 81
            Assert.False(String.IsNullOrEmpty(f2.mondai(i)), "problem " & i)
            Assert.False(String.IsNullOrEmpty(f2.monkotas(i)), "answer " & i)
        Next
        Assert.True(Inked(CType(f2.PictureBox1.Image, Bitmap), 0, 0, 1300, 1900))
        Dim f3 = _2年小テスト.My.MyProject.Forms.Form113
        For i = 1 To 19
            Assert.Contains("\", f3.mondai(i))
            Assert.Matches("^x=.*\\y=", f3.monkotas(i))
        Next
        Assert.True(Inked(CType(f3.PictureBox1.Image, Bitmap), 0, 0, 1300, 1900))
    End Sub

    <Fact>
    Public Sub Button2FillsQuizSheetInBothLayouts()
        Dim f = _2年小テスト.My.MyProject.Forms.Form111
        f.Show()
        Dim types = {"1", "20", "40", "56", "301", "318"}
        Dim boxes = {f.TextBox1, f.TextBox2, f.TextBox3, f.TextBox4, f.TextBox5, f.TextBox6}
        For i = 0 To 5
            boxes(i).Text = types(i)
        Next
        f.RadioButton5.Checked = True
        f.Button2.PerformClick()
        Dim q = _2年小テスト.My.MyProject.Forms.Form114
        For i = 1 To 4
            Assert.False(String.IsNullOrEmpty(q.mondai(i)), "problem " & i)
            Assert.False(String.IsNullOrEmpty(q.monkotas(i)), "answer " & i)
        Next
        For i = 5 To 6
            Assert.Contains("\", q.mondai(i))
            Assert.Matches("^x=.*\\y=", q.monkotas(i))
        Next
        Assert.True(Inked(CType(q.PictureBox1.Image, Bitmap), 650, 600, 1300, 760))
        f.RadioButton6.Checked = True
        f.Button2.PerformClick()
        q = _2年小テスト.My.MyProject.Forms.Form114
        Assert.True(Inked(CType(q.PictureBox1.Image, Bitmap), 0, 600, 640, 760))
        Assert.False(Inked(CType(q.PictureBox1.Image, Bitmap), 650, 600, 1300, 760))
        f.RadioButton5.Checked = True
    End Sub

    <Fact>
    Public Sub Button7DrawsEveryListedValue()
        Dim f = _2年小テスト.My.MyProject.Forms.Form111
        f.Show()
        Dim ranges = {"1,2", "10^11", "20,30^31", "40", "301,302", "303^304"}
        Dim boxes = {f.TextBox9, f.TextBox10, f.TextBox11, f.TextBox12, f.TextBox13, f.TextBox14}
        Dim labels = {f.Label16, f.Label17, f.Label18, f.Label19, f.Label20, f.Label21}
        Dim seen(5) As HashSet(Of String)
        For i = 0 To 5
            boxes(i).Text = ranges(i)
            seen(i) = New HashSet(Of String)
        Next
        For r = 1 To 40
            f.Button7.PerformClick()
            For i = 0 To 5
                seen(i).Add(labels(i).Text)
            Next
        Next
        Assert.Equal({"1", "2"}, seen(0).OrderBy(Function(s) s))
        Assert.Equal({"10", "11"}, seen(1).OrderBy(Function(s) s))
        Assert.Equal({"20", "30", "31"}, seen(2).OrderBy(Function(s) s))
        Assert.Equal({"40"}, seen(3))
        Assert.Equal({"301", "302"}, seen(4).OrderBy(Function(s) s))
        Assert.Equal({"303", "304"}, seen(5).OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub SaveAndLoadRoundTripAndClear()
        Dim f = _2年小テスト.My.MyProject.Forms.Form111
        f.Show()
        Dim nums = {f.TextBox1, f.TextBox2, f.TextBox3, f.TextBox4, f.TextBox5, f.TextBox6}
        Dim ranges = {f.TextBox9, f.TextBox10, f.TextBox11, f.TextBox12, f.TextBox13, f.TextBox14}
        For i = 0 To 5
            nums(i).Text = (i + 7).ToString()
            ranges(i).Text = (i + 1) & "^" & (i + 9) & ",30"
        Next
        f.ComboBox1.Text = "Form111Tests"
        f.ComboBox3.Text = "Form111Tests"
        CatchMessage(Sub() f.Button3.PerformClick())
        CatchMessage(Sub() f.Button5.PerformClick())
        Assert.Equal("7\8\9\10\11\12", File.ReadAllText(Path.GetFullPath(".\data\A21mon\") & "Form111Tests"))
        f.Button8.PerformClick()
        f.Button9.PerformClick()
        Assert.True(nums.Concat(ranges).All(Function(t) t.Text = ""))
        f.ComboBox2.Text = "Form111Tests"
        f.ComboBox4.Text = "Form111Tests"
        f.Button4.PerformClick()
        f.Button6.PerformClick()
        For i = 0 To 5
            Assert.Equal((i + 7).ToString(), nums(i).Text)
            Assert.Equal((i + 1) & "^" & (i + 9) & ",30", ranges(i).Text)
        Next
    End Sub

    <Fact>
    Public Sub EmptyFileNameIsRefused()
        Dim f = _2年小テスト.My.MyProject.Forms.Form111
        f.Show()
        f.ComboBox1.Text = ""
        f.ComboBox4.Text = ""
        Assert.Equal("ファイル名がありません。", CatchMessage(Sub() f.Button3.PerformClick()))
        Assert.Equal("ファイル名が選択されていません。", CatchMessage(Sub() f.Button6.PerformClick()))
    End Sub

    <Fact>
    Public Sub AnswersFollowFromTheProblems()
        Dim f = _2年小テスト.My.MyProject.Forms.Form111
        Dim eq As New System.Text.RegularExpressions.Regex("^([+-]?\d*)x([+-]\d*)y=(-?\d+)$")
        Dim c = Function(s As String) If(s = "" Or s = "+", 1, If(s = "-", -1, Integer.Parse(s)))
        For r = 1 To 20
            ' A system and its solution: x and y satisfy both equations.
            f.SikiAtai(301 + r Mod 4)
            Dim ans = System.Text.RegularExpressions.Regex.Match(f.mkota0, "^x=(-?\d+)\\y=(-?\d+)$")
            Assert.True(ans.Success, f.mkota0)
            For Each line In f.monst0.Split("\"c)
                Dim m = eq.Match(line)
                Assert.True(m.Success, line)
                Assert.Equal(Integer.Parse(m.Groups(3).Value),
                             c(m.Groups(1).Value) * Integer.Parse(ans.Groups(1).Value) + c(m.Groups(2).Value) * Integer.Parse(ans.Groups(2).Value))
            Next
            ' Siki56: x × (yz)² × z gives x·y²·z³ (~ marks the cube).
            f.SikiAtai(56)
            Assert.Matches("[xa][yb]\^[zc]~$", f.mkota0)
        Next
    End Sub

    <Fact>
    Public Sub EquationWorkingShowsEachSolvedValueOnceAndWellFormed()
        Dim f = _2年小テスト.My.MyProject.Forms.Form111
        f.Show()
        Form101Tests.CheckEquationWorking(f)
    End Sub

    <Fact>
    Public Sub ThreeFactorProductWorkingIsWellFormedAndMatchesTheAnswer()
        Dim f = _2年小テスト.My.MyProject.Forms.Form111
        f.Show()
        Form101Tests.CheckThreeFactorWorkingNumerator(f)
        Form101Tests.CheckThreeMonomialProductWorking(f)
    End Sub

    <Fact>
    Public Sub QuizSheetNumbersAVerticalDivisionOnItsOwnRow()
        ' Types 5 and 8 are drawn as a vertical division. Their numbers (3) and (4) go on the row
        ' the division is drawn on, raised 20 + 50 px like it (y 330), not 70 px below (y 400).
        Dim f = _2年小テスト.My.MyProject.Forms.Form111
        f.Show()
        Dim types = {"1", "20", "8", "5", "301", "318"}
        Dim boxes = {f.TextBox1, f.TextBox2, f.TextBox3, f.TextBox4, f.TextBox5, f.TextBox6}
        For i = 0 To 5
            boxes(i).Text = types(i)
        Next
        f.RadioButton5.Checked = True
        f.Button2.PerformClick()
        Dim sheet = CType(_2年小テスト.My.MyProject.Forms.Form114.PictureBox1.Image, Bitmap)
        For Each x In {0, 650}
            Assert.True(Inked(sheet, x, 335, x + 45, 370), "number at x " & x)
            Assert.False(Inked(sheet, x, 405, x + 45, 445), "number below its row at x " & x)
        Next
    End Sub

    <Fact>
    Public Sub EmptyTypeBoxGetsTheMessageAndReversedRangesDraw()
        Dim f = _2年小テスト.My.MyProject.Forms.Form111
        f.Show()
        Form101Tests.CheckEmptyTypeBox(f, 301, "1～81，301～319の数字を入力して下さい。")
        Form101Tests.CheckReversedRanges(f, {1, 20, 40, 60, 301, 310})
    End Sub
End Class
