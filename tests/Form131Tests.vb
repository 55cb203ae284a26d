Public Class Form131Tests
    ' Form131's twelve buttons and the layout (moniti(1)) each one sets.
    Private Shared ReadOnly Buttons As String() = {"Button1", "Button2", "Button3", "Button4", "Button5", "Button6",
                                                  "Button7", "Button8", "Button9", "Button11", "Button15", "Button16"}
    Private Shared ReadOnly Layouts As Integer() = {1, 1, 1, 2, 1, 3, 1, 4, 4, 4, 4, 4}

    Private Shared Function Shown() As Form131
        Dim f = _2年小テスト.My.MyProject.Forms.Form131
        f.Show()
        f.RadioButton5.Checked = True
        Return f
    End Function

    Private Shared Function Click(f As Form, name As String) As Button
        Dim b = CType(f.Controls.Find(name, True)(0), Button)
        b.PerformClick()
        Return b
    End Function

    Private Shared Function Dark(bmp As Bitmap, x0 As Integer, y0 As Integer, x1 As Integer, y1 As Integer) As Integer
        Dim n = 0
        For x = x0 To x1 - 1
            For y = y0 To y1 - 1
                If bmp.GetPixel(x, y).GetBrightness() < 0.5 Then n += 1
            Next
        Next
        Return n
    End Function

    <Fact>
    Public Sub EachButtonMakesProblemsAnswersAndGraph()
        Dim f = Shown()
        For i = 0 To Buttons.Length - 1
            f.mondai(1) = "" : f.monkotas(1) = "" : f.moniti(1) = 0
            Graphics.FromImage(f.img4).Clear(Color.White)
            Click(f, Buttons(i))
            Assert.Equal(Layouts(i), f.moniti(1))
            Assert.NotEqual("", f.mondai(1))
            Assert.NotEqual("", f.monkotas(1))
            If Layouts(i) <> 4 Then Assert.NotEqual("", f.mondai(2))
            Assert.True(Dark(f.img4, 0, 0, 600, 600) > 1000, Buttons(i) & ": graph not drawn")
            Assert.True(Dark(CType(f.PictureBox1.Image, Bitmap), 0, 0, 600, 600) > 1000, Buttons(i) & ": picture empty")
        Next
    End Sub

    <Fact>
    Public Sub AnswerButtonRedrawsWithAnswers()
        Dim f = Shown()
        For Each name In {"Button1", "Button4", "Button6", "Button8"}
            f.RadioButton6.Checked = True
            Click(f, name)
            Assert.True(f.Button12.Visible)
            ' The answers go right of question 1's graph (320, 60), or under the question for two lines.
            Dim area = If(f.moniti(1) = 4, New Rectangle(30, 40, 560, 30), New Rectangle(320, 60, 270, 30))
            Dim before = Dark(CType(f.PictureBox1.Image, Bitmap), area.Left, area.Top, area.Right, area.Bottom)
            f.Button12.PerformClick()
            Dim after = Dark(CType(f.PictureBox1.Image, Bitmap), area.Left, area.Top, area.Right, area.Bottom)
            Assert.True(after > before + 50, name & ": " & before & " -> " & after)
            Assert.True(Dark(CType(f.PictureBox1.Image, Bitmap), 0, 150, 280, 290) > 1000, name & ": graph lost")
            Assert.False(f.Button12.Visible)
            Assert.True(f.RadioButton5.Checked)
        Next
    End Sub

    <Fact>
    Public Sub PrintSheetIsBuiltFromForm131()
        Dim f = Shown()
        f.Button4.PerformClick()
        Dim title As Func(Of Boolean, Boolean, Boolean, Bitmap) =
            Function(bold, nameBox, own)
                f.RadioButton1.Checked = bold : f.RadioButton2.Checked = Not bold
                f.RadioButton3.Checked = nameBox : f.RadioButton4.Checked = Not nameBox
                f.RadioButton40.Checked = Not own : f.RadioButton39.Checked = own
                f.Button10.PerformClick()
                Dim s = _2年小テスト.My.MyProject.Forms.Form132
                For i = 1 To 10
                    Assert.Equal(f.monkotas(i), s.monkotas(i))
                Next
                Assert.Equal(f.mondai(1), s.mondai(1))
                Assert.Equal(f.mondai(2), s.mondai(2))
                Return CType(s.PictureBox1.Image, Bitmap)
            End Function
        Dim plain = title(False, True, False)
        ' Question 1's graph (Form131's img4) and question 2's grid (img2) and answer graph (pic).
        Assert.True(Dark(plain, 0, 250, 600, 750) > 5000)
        Assert.True(Dark(plain, 650, 250, 1250, 750) > 5000)
        Assert.True(Dark(plain, 650, 1290, 1250, 1790) > Dark(plain, 650, 250, 1250, 750))
        ' Name box on the questions and on the answers; the title starts at 190 in the "通常" style.
        Assert.True(Dark(plain, 740, 30, 1291, 31) > 500)
        Assert.True(Dark(plain, 740, 1070, 1291, 1071) > 500)
        Assert.Equal(0, Dark(plain, 100, 10, 185, 70))
        Dim boldOwn = title(True, False, True)
        Assert.Equal(0, Dark(boldOwn, 740, 30, 1291, 31))
        Assert.True(Dark(boldOwn, 100, 10, 185, 70) > 100)
        Dim boldPlain = title(True, True, False)
        Assert.True(Dark(boldPlain, 190, 10, 700, 70) > Dark(plain, 190, 10, 700, 70) * 1.2)
    End Sub

    <Fact>
    Public Sub PrintSheetShowsTheLineHintOnlyForItsOwnProblem()
        Dim f = Shown()
        ' The line under question 2's answer graph: 1次関数グラフ2's two points; none for the other layout-1 types.
        Dim hint As Func(Of String, Integer) =
            Function(name)
                Click(f, name)
                f.Button10.PerformClick()
                Return Dark(CType(_2年小テスト.My.MyProject.Forms.Form132.PictureBox1.Image, Bitmap), 650, 1792, 1250, 1860)
            End Function
        For Each name In {"Button1", "Button3", "Button5", "Button7"}
            Assert.True(hint("Button2") > 100)
            Assert.True(hint(name) = 0, name)
        Next
    End Sub

    <Fact>
    Public Sub IntersectionMonsFinishAndCloseForm139()
        Dim f = Shown()
        For Each name In {"Button8", "Button9"}
            Click(f, name)
            Assert.Empty(Application.OpenForms.OfType(Of _2年小テスト.Form139)())
        Next
    End Sub

    ' "y=-#3/2#x+4", "y=x", "y=2", "x=3" and values "5", "-#7/3#".
    Private Shared Function Num(s As String, ByRef i As Integer) As Double
        If i < s.Length AndAlso s(i) = "#"c Then
            Dim j = s.IndexOf("#"c, i + 1)
            Dim p = s.Substring(i + 1, j - i - 1).Split("/"c)
            i = j + 1
            Return CDbl(p(0)) / CDbl(p(1))
        End If
        Dim k = i
        While i < s.Length AndAlso Char.IsDigit(s(i))
            i += 1
        End While
        Return If(i = k, 1.0, CDbl(s.Substring(k, i - k)))
    End Function

    Private Shared Function Value(s As String) As Double
        Dim i = If(s.StartsWith("-"), 1, 0)
        Return If(i = 1, -1, 1) * Num(s, i)
    End Function

    Private Shared Function OnLine(line As String, x As Double, y As Double) As Boolean
        If line.StartsWith("x=") Then Return Math.Abs(Value(line.Substring(2)) - x) < 0.000001
        Dim s = line.Substring(2), i = 0, rhs = 0.0
        While i < s.Length
            Dim sign = 1.0
            If s(i) = "+"c Then i += 1 Else If s(i) = "-"c Then sign = -1 : i += 1
            Dim c = sign * Num(s, i)
            If i < s.Length AndAlso s(i) = "x"c Then c *= x : i += 1
            rhs += c
        End While
        Return Math.Abs(rhs - y) < 0.000001
    End Function

    <Fact>
    Public Sub IntersectionLiesOnBothLines()
        Dim f = Shown()
        For Each name In {"Button8", "Button9", "Button11", "Button15", "Button16"}
            For n = 1 To 5
                Click(f, name)
                Dim x = Value(f.monkotas(3)), y = Value(f.monkotas(4))
                Dim what = name & ": " & f.monkotas(1) & " " & f.monkotas(2) & " " & f.monkotas(5)
                Assert.True(OnLine(f.monkotas(1), x, y), what)
                Assert.True(OnLine(f.monkotas(2), x, y), what)
            Next
        Next
        ' 2直線の交点1 gives a fractional x and a whole y; 2直線の交点2 the other way round.
        Click(f, "Button8")
        Assert.True(f.monkotas(3).Contains("#") AndAlso Not f.monkotas(4).Contains("#"), f.monkotas(5))
        Click(f, "Button9")
        Assert.True(Not f.monkotas(3).Contains("#") AndAlso f.monkotas(4).Contains("#"), f.monkotas(5))
    End Sub

    ' Gyou2, fractions whose numerator is shorter than the denominator and starts with a root: the
    ' root's overline (at y = yy + 1) is drawn, and it stops at a sign that follows the root.
    <Fact>
    Public Sub Gyou2DrawsTheRootOverlineOfAShortNumerator()
        Dim f = Shown()
        Click(f, "Button1")
        Dim bmp = CType(f.PictureBox1.Image, Bitmap)
        Using gr = Graphics.FromImage(bmp)
            gr.FillRectangle(Brushes.White, 600, 400, 300, 100)
        End Using
        f.Gyou2(620, 420, "#√3/123#", 20)
        f.Gyou2(760, 420, "#√3+1/12345#", 20)
        Assert.True(Dark(bmp, 648, 421, 672, 422) > 15, "no overline over √3")
        Assert.True(Dark(bmp, 790, 421, 808, 422) > 15, "no overline over √3+1")
        Assert.Equal(0, Dark(bmp, 815, 421, 845, 422))
    End Sub

    ''' <summary>Slopes and values are in lowest terms, and a whole slope has no denominator: "y=3x", not "y=#3/1#x".</summary>
    <Fact>
    Public Sub SlopesAreReducedAndWholeSlopesHaveNoDenominator()
        Dim f = Shown()
        For Each name In {"Button1", "Button2", "Button3", "Button6"}
            For n = 1 To 10
                Click(f, name)
                For i = 1 To 3
                    For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(f.monkotas(i), "#(\d+)/(\d+)#")
                        Dim a = CInt(m.Groups(1).Value), b = CInt(m.Groups(2).Value)
                        Assert.True(b > 1 AndAlso Numerics.BigInteger.GreatestCommonDivisor(a, b).IsOne, name & ": " & f.monkotas(i))
                    Next
                Next
            Next
        Next
    End Sub
End Class
