Public Class Form101Tests
    Private Shared Function Shown() As Form101
        Dim f = _2年小テスト.My.MyProject.Forms.Form101
        f.Show()
        Return f
    End Function

    Private Shared Function Dark(bmp As Bitmap, x0 As Integer, y0 As Integer, x1 As Integer, y1 As Integer) As Integer
        Dim n As Integer = 0
        For x As Integer = x0 To x1
            For y As Integer = y0 To y1
                If bmp.GetPixel(x, y).GetBrightness() < 0.5 Then n += 1
            Next
        Next
        Return n
    End Function

    <Fact>
    Public Sub Button1_ListsAll81ProblemsWithAnswersOnForm102()
        Dim f = Shown()
        f.Button1.PerformClick()
        Dim p = _2年小テスト.My.MyProject.Forms.Form102
        Assert.True(p.Visible)
        For i As Integer = 1 To 81
            Assert.False(String.IsNullOrEmpty(p.mondai(i)), "problem " & i)
            Assert.False(String.IsNullOrEmpty(p.monkotas(i)), "answer " & i)
            Assert.Equal(f.mondai(i), p.mondai(i))
        Next
        Assert.True(Dark(CType(p.PictureBox1.Image, Bitmap), 0, 0, 400, 100) > 0)
    End Sub

    <Fact>
    Public Sub Button2_PutsTheSixChosenTypesOnForm103WithTitleNameBoxAndFont()
        Dim f = Shown()
        Dim boxes = {f.TextBox1, f.TextBox2, f.TextBox3, f.TextBox4, f.TextBox5, f.TextBox6}
        Dim types = {"1", "5", "56", "12", "30", "81"}
        For k As Integer = 0 To 5
            boxes(k).Text = types(k)
        Next
        f.RadioButton5.Checked = True
        f.RadioButton1.Checked = True : f.RadioButton3.Checked = True : f.RadioButton40.Checked = True
        f.TextBox8.Text = "No.7"
        f.Button2.PerformClick()
        Dim q = _2年小テスト.My.MyProject.Forms.Form103
        For k As Integer = 1 To 6
            Assert.Equal(f.mondai(k), q.mondai(k))
            Assert.Equal(f.monkotas(k), q.monkotas(k))
            Assert.False(String.IsNullOrEmpty(q.mondai(k)))
        Next
        ' Type 5 is the column sum with three "\"-separated rows; type 56 a product of three factors.
        Assert.Equal(4, q.moniti(2))
        Assert.Equal(2, q.mondai(2).Split("\"c).Length - 1)
        Assert.Equal(1, q.moniti(3))
        Assert.Equal(3, q.mondai(3).Split("×"c).Length)
        Dim boldSheet As New Bitmap(q.PictureBox1.Image)

        f.RadioButton2.Checked = True : f.RadioButton4.Checked = True : f.RadioButton39.Checked = True
        f.TextBox7.Text = "計算テスト"
        f.Button2.PerformClick()
        Dim thinSheet = CType(_2年小テスト.My.MyProject.Forms.Form103.PictureBox1.Image, Bitmap)

        ' Name box frame at x = 740 only when 氏名欄有; the free title starts at x = 100, "小テスト" at 190.
        Assert.True(Dark(boldSheet, 740, 40, 741, 80) > 0)
        Assert.Equal(0, Dark(thinSheet, 738, 25, 1295, 95))
        Assert.Equal(0, Dark(boldSheet, 100, 15, 180, 65))
        Assert.True(Dark(thinSheet, 100, 15, 180, 65) > 0)
        ' The instruction line is the same text on both sheets: bold ink outweighs regular.
        Assert.True(Dark(boldSheet, 0, 95, 400, 130) > Dark(thinSheet, 0, 95, 400, 130))
    End Sub

    <Fact>
    Public Sub Button7_DrawsFromEachBoxListIncludingItsLastValue()
        Dim f = Shown()
        Dim boxes = {f.TextBox9, f.TextBox10, f.TextBox11, f.TextBox12, f.TextBox13, f.TextBox14}
        Dim labels = {f.Label16, f.Label17, f.Label18, f.Label19, f.Label20, f.Label21}
        Dim ranges = {"5,6", "3^4,10", "1^3", "7", "8,9", "79^81"}
        Dim allowed = {({5, 6}), ({3, 4, 10}), ({1, 2, 3}), ({7}), ({8, 9}), ({79, 80, 81})}
        For k As Integer = 0 To 5
            boxes(k).Text = ranges(k)
        Next
        Dim seen As New HashSet(Of String)
        For run As Integer = 1 To 40
            f.Button7.PerformClick()
            For k As Integer = 0 To 5
                Dim v = CInt(labels(k).Text)
                Assert.Contains(v, allowed(k))
                seen.Add(k & ":" & v)
            Next
        Next
        For k As Integer = 0 To 5
            Assert.Contains(k & ":" & allowed(k).Last(), seen)
        Next
        Assert.Equal(f.mondai(1), _2年小テスト.My.MyProject.Forms.Form103.mondai(1))
    End Sub

    <Fact>
    Public Sub SaveThenLoadRestoresTheBoxesAndEmptyNamesAreRefused()
        Dim f = Shown()
        Dim nums = {f.TextBox1, f.TextBox2, f.TextBox3, f.TextBox4, f.TextBox5, f.TextBox6}
        Dim rngs = {f.TextBox9, f.TextBox10, f.TextBox11, f.TextBox12, f.TextBox13, f.TextBox14}
        Dim numVals = {"3", "14", "", "56", "201", "319"}
        Dim rngVals = {"1^5", "2,7", "", "3^7,10", "9", "60^81"}
        For k As Integer = 0 To 5
            nums(k).Text = numVals(k) : rngs(k).Text = rngVals(k)
        Next
        f.ComboBox1.Text = "i4test" : f.ComboBox3.Text = "i4test"
        CatchMessage(Sub() f.Button3.PerformClick())
        CatchMessage(Sub() f.Button5.PerformClick())
        Assert.Equal("3\14\\56\201\319", File.ReadAllText(".\data\2Kmon\i4test"))
        Assert.Equal("1^5\2,7\\3^7,10\9\60^81", File.ReadAllText(".\data\2KRmon\i4test"))
        For k As Integer = 0 To 5
            nums(k).Text = "x" : rngs(k).Text = "x"
        Next
        f.ComboBox2.Text = "i4test" : f.ComboBox4.Text = "i4test"
        f.Button4.PerformClick()
        f.Button6.PerformClick()
        Assert.Equal(numVals, nums.Select(Function(t) t.Text).ToArray())
        Assert.Equal(rngVals, rngs.Select(Function(t) t.Text).ToArray())
        File.Delete(".\data\2Kmon\i4test") : File.Delete(".\data\2KRmon\i4test")

        f.ComboBox1.Text = "" : f.ComboBox3.Text = ""
        Assert.Equal("ファイル名がありません。", CatchMessage(Sub() f.Button3.PerformClick()))
        Assert.Equal("ファイル名がありません。", CatchMessage(Sub() f.Button5.PerformClick()))
    End Sub

    <Fact>
    Public Sub Button8AndButton9ClearTheirBoxes()
        Dim f = Shown()
        Dim nums = {f.TextBox1, f.TextBox2, f.TextBox3, f.TextBox4, f.TextBox5, f.TextBox6}
        Dim rngs = {f.TextBox9, f.TextBox10, f.TextBox11, f.TextBox12, f.TextBox13, f.TextBox14}
        For Each t In nums.Concat(rngs)
            t.Text = "12"
        Next
        f.Button8.PerformClick()
        Assert.All(nums, Sub(t) Assert.Equal("", t.Text))
        Assert.All(rngs, Sub(t) Assert.Equal("12", t.Text))
        f.Button9.PerformClick()
        Assert.All(rngs, Sub(t) Assert.Equal("", t.Text))
    End Sub

    ''' <summary>Siki1: the answer is the sum of the problem's like terms.</summary>
    <Fact>
    Public Sub Siki1AnswerSumsTheLikeTermsOfItsProblem()
        Dim f = Shown()
        Dim terms As New System.Text.RegularExpressions.Regex("([+-]?)(\d*)(x\^|[a-z])")
        Dim sums = Function(s As String)
                       Dim d As New Dictionary(Of String, Integer)
                       For Each m As System.Text.RegularExpressions.Match In terms.Matches(s)
                           Dim c = If(m.Groups(2).Value = "", 1, CInt(m.Groups(2).Value)) * If(m.Groups(1).Value = "-", -1, 1)
                           d(m.Groups(3).Value) = If(d.ContainsKey(m.Groups(3).Value), d(m.Groups(3).Value), 0) + c
                       Next
                       Return d.Where(Function(p) p.Value <> 0).OrderBy(Function(p) p.Key).ToList()
                   End Function
        For run As Integer = 1 To 30
            f.SikiAtai(1)
            Assert.Equal(sums(f.monst0), sums(f.mkota0))
        Next
    End Sub

    ''' <summary>Siki56: x × (yz)² × z, so the answer's letters carry degrees 1, 2 and 3.</summary>
    <Fact>
    Public Sub Siki56AnswerDegreesFollowFromItsFactors()
        Dim f = Shown()
        For run As Integer = 1 To 30
            f.SikiAtai(56)
            Dim want As New Dictionary(Of Char, Integer)
            For Each factor In f.monst0.Split("×"c)
                Dim sq = factor.EndsWith("^") Or factor.EndsWith("Ò")
                For Each c In factor.Where(Function(ch) ch >= "a"c And ch <= "z"c)
                    want(c) = If(want.ContainsKey(c), want(c), 0) + If(sq, 2, 1)
                Next
            Next
            Dim got As New Dictionary(Of Char, Integer)
            Dim a = f.mkota0
            For i As Integer = 0 To a.Length - 1
                If a(i) >= "a"c And a(i) <= "z"c Then
                    Dim nx = If(i + 1 < a.Length, a(i + 1), " "c)
                    got(a(i)) = If(nx = "^"c, 2, If(nx = "~"c, 3, 1))
                End If
            Next
            Assert.Equal(want.OrderBy(Function(p) p.Key), got.OrderBy(Function(p) p.Key))
            Assert.EndsWith(a.Substring(a.Length - 2), f.stkota0)
        Next
    End Sub

    ''' <summary>
    ''' The equation working of each front end: MoSiki2 with a = -1 (the moved step stkota0 is
    ''' already the answer) leaves both later steps empty; in HoSiki6 the back-substitution x = …
    ''' is followed by the value of x; HoSiki19 with a second intercept of 0 has no "0" glued to
    ''' an x term.
    ''' </summary>
    Friend Shared Sub CheckEquationWorking(f As Object)
        Dim bare = 0
        For run = 1 To 300
            f.SikiAtai(202)
            If CStr(f.stkota1) = "" Then
                bare += 1
                Assert.Equal("", CStr(f.stkota2))
            End If
        Next
        Assert.True(bare > 0, "MoSiki2 drew no a = -1")
        For run = 1 To 5
            f.SikiAtai(306)
            Assert.Equal(CStr(f.mkota0).Split("\"c)(0), CStr(f.stkota2))
        Next
        Dim noConstant = 0
        For run = 1 To 400
            f.SikiAtai(319)
            If CStr(f.monst0).EndsWith("x") Then noConstant += 1
            Assert.DoesNotMatch("x0", CStr(f.stkota0))
        Next
        Assert.True(noConstant > 0, "HoSiki19 drew no zero intercept")
    End Sub

    <Fact>
    Public Sub EquationWorkingShowsEachSolvedValueOnceAndWellFormed()
        CheckEquationWorking(Shown())
    End Sub

    ''' <summary>A type box left empty gets the front end's message instead of throwing.</summary>
    Friend Shared Sub CheckEmptyTypeBox(f As Form, type As Integer, message As String)
        For k = 1 To 6
            f.Controls.Find("TextBox" & k, True)(0).Text = If(k = 4, "", type.ToString())
        Next
        Assert.Equal(message, CatchMessage(Sub() CType(f.Controls.Find("Button2", True)(0), Button).PerformClick()))
    End Sub

    ''' <summary>
    ''' Ranges written high to low, before a comma and last ("low+2^low,low+4^low+3"), draw from
    ''' low to low+4 as written low to high.
    ''' </summary>
    Friend Shared Sub CheckReversedRanges(f As Form, lows As Integer())
        For k = 0 To 5
            f.Controls.Find("TextBox" & (9 + k), True)(0).Text = (lows(k) + 2) & "^" & lows(k) & "," & (lows(k) + 4) & "^" & (lows(k) + 3)
        Next
        Dim seen As New HashSet(Of Integer)
        For run = 1 To 20
            CType(f.Controls.Find("Button7", True)(0), Button).PerformClick()
            For k = 0 To 5
                Dim v = CInt(f.Controls.Find("Label" & (16 + k), True)(0).Text) - lows(k)
                Assert.InRange(v, 0, 4)
                seen.Add(v)
            Next
        Next
        Assert.Equal(5, seen.Count)
    End Sub

    <Fact>
    Public Sub EmptyTypeBoxGetsTheMessageAndReversedRangesDraw()
        Dim f = Shown()
        CheckEmptyTypeBox(f, 1, "1～81の数字を入力して下さい。")
        CheckReversedRanges(f, {1, 10, 20, 30, 40, 77})
    End Sub

    ''' <summary>
    ''' Siki55 to Siki57: when the two factors after the first have numerator 1, the first piece
    ''' closes the working's numerator: no "× " is left after it, and it reads 1 rather than nothing.
    ''' </summary>
    Friend Shared Sub CheckThreeFactorWorkingNumerator(f As Object)
        For Each n In {55, 56, 57}
            Dim hits = 0
            For run = 1 To 2000
                f.SikiAtai(n)
                If Form51Tests.OnesAfterFirst(CStr(f.monst0)) Then
                    hits += 1
                    Assert.DoesNotMatch("^×|#/|× [×/]", CStr(f.stkota0))
                End If
            Next
            Assert.True(hits > 0, "Siki" & n & " drew no numerators of 1")
        Next
    End Sub

    ''' <summary>
    ''' Siki52 to Siki54, three monomials multiplied: with every reduced denominator 1 the step is
    ''' a plain product whose letters carry the answer's powers (xyz, x^y^z, x~yz^); and in Siki54
    ''' with the yz and xz coefficients both 1 the coefficients of the step neither end in "× "
    ''' nor vanish.
    ''' </summary>
    Friend Shared Sub CheckThreeMonomialProductWorking(f As Object)
        For Each n In {52, 53, 54}
            Dim plain = 0, ones = 0
            For run = 1 To 3000
                f.SikiAtai(n)
                Dim st = CStr(f.stkota0)
                Assert.DoesNotMatch("^×|#/|× [/×]", st)
                If CStr(f.monst0).Split("×"c).Count(Function(t) Text.RegularExpressions.Regex.IsMatch(t, "^(#1/\d#)?[a-z]{2}$")) = 2 Then ones += 1
                If st.Contains("#") Then Continue For
                plain += 1
                Assert.Equal(CStr(f.mkota0).TrimStart("-0123456789".ToCharArray()), st.Substring(st.LastIndexOf("×"c) + 1))
            Next
            Assert.True(plain > 0 And (n < 54 Or ones > 0), "Siki" & n & " drew no unit denominators or unit coefficients")
        Next
    End Sub

    <Fact>
    Public Sub ThreeFactorProductWorkingIsWellFormedAndMatchesTheAnswer()
        Dim f = Shown()
        CheckThreeFactorWorkingNumerator(f)
        CheckThreeMonomialProductWorking(f)
    End Sub
End Class
