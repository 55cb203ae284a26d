Public Class Form121Tests
    Private Shared Function Inked(bmp As Bitmap, x0 As Integer, y0 As Integer, x1 As Integer, y1 As Integer) As Integer
        Dim n As Integer
        For y = y0 To Math.Min(y1, bmp.Height - 1) Step 2
            For x = x0 To Math.Min(x1, bmp.Width - 1) Step 2
                If bmp.GetPixel(x, y).GetBrightness() < 0.5 Then n += 1
            Next
        Next
        Return n
    End Function

    <Fact>
    Public Sub Button1FillsTheTypeListsOfForm122AndForm123()
        Dim f = _2年小テスト.My.MyProject.Forms.Form121
        f.Show()
        f.Button1.PerformClick()
        Dim f2 = _2年小テスト.My.MyProject.Forms.Form122
        For i = 1 To 81
            Assert.False(String.IsNullOrEmpty(f2.mondai(i)), "problem " & i)
            Assert.False(String.IsNullOrEmpty(f2.monkotas(i)), "answer " & i)
        Next
        Assert.True(Inked(CType(f2.PictureBox1.Image, Bitmap), 0, 0, 1300, 1900) > 0)
        Dim f3 = _2年小テスト.My.MyProject.Forms.Form123
        For i = 1 To 19
            Assert.Contains("\", f3.mondai(i))
            Assert.Matches("^x=.*\\y=", f3.monkotas(i))
        Next
        For i = 21 To 28
            Assert.False(String.IsNullOrEmpty(f3.mondai(i)), "rearranging " & i)
            Assert.False(String.IsNullOrEmpty(f3.monkotas(i)), "rearranged " & i)
        Next
        Assert.True(Inked(CType(f3.PictureBox1.Image, Bitmap), 0, 0, 1300, 1900) > 0)
    End Sub

    <Fact>
    Public Sub Button2FillsForm127WithTheChosenTypesAndSettings()
        Dim f = _2年小テスト.My.MyProject.Forms.Form121
        f.Show()
        Dim types = {"1", "20", "40", "70", "301", "305"}
        Dim boxes = {f.TextBox1, f.TextBox2, f.TextBox3, f.TextBox4, f.TextBox5, f.TextBox6}
        For i = 0 To 5
            boxes(i).Text = types(i)
        Next
        Assert.True(f.RadioButton6.Checked)
        f.RadioButton3.Checked = True
        f.RadioButton40.Checked = True
        f.RadioButton1.Checked = True
        f.Button2.PerformClick()
        Dim q = _2年小テスト.My.MyProject.Forms.Form127
        For i = 1 To 4
            Assert.False(String.IsNullOrEmpty(q.mondai(i)), "problem " & i)
            Assert.False(String.IsNullOrEmpty(q.monkotas(i)), "answer " & i)
        Next
        Assert.Matches("^x=.*\\y=", q.monkotas(6))
        Dim sheet = CType(q.PictureBox1.Image, Bitmap)
        Dim nameBox = Inked(sheet, 740, 30, 1290, 90)
        Dim bold = Inked(sheet, 0, 100, 1300, 1900)
        Assert.True(nameBox > 0)
        Assert.True(Inked(sheet, 0, 560, 640, 760) > 0)

        f.RadioButton4.Checked = True
        f.RadioButton2.Checked = True
        f.Button2.PerformClick()
        sheet = CType(_2年小テスト.My.MyProject.Forms.Form127.PictureBox1.Image, Bitmap)
        Assert.Equal(0, Inked(sheet, 740, 30, 1290, 90))
        Assert.True(Inked(sheet, 0, 100, 1300, 1900) < bold)
        f.RadioButton3.Checked = True
        f.RadioButton1.Checked = True
    End Sub

    <Fact>
    Public Sub QuizSheetNumbersAVerticalDivisionOnItsOwnRow()
        ' Types 5 and 8 are drawn as a vertical division on Form127. Their numbers (3) and (4) go
        ' on the row the division is drawn on (y 330), not 70 px below it (y 400).
        Dim f = _2年小テスト.My.MyProject.Forms.Form121
        f.Show()
        Dim types = {"1", "20", "8", "5", "301", "305"}
        Dim boxes = {f.TextBox1, f.TextBox2, f.TextBox3, f.TextBox4, f.TextBox5, f.TextBox6}
        For i = 0 To 5
            boxes(i).Text = types(i)
        Next
        f.Button2.PerformClick()
        Dim sheet = CType(_2年小テスト.My.MyProject.Forms.Form127.PictureBox1.Image, Bitmap)
        For Each x In {0, 650}
            Assert.True(Inked(sheet, x, 335, x + 45, 370) > 0, "number at x " & x)
            Assert.Equal(0, Inked(sheet, x, 405, x + 45, 445))
        Next
    End Sub

    <Fact>
    Public Sub EmptyTypeBoxGetsTheMessage()
        Dim f = _2年小テスト.My.MyProject.Forms.Form121
        f.Show()
        Form101Tests.CheckEmptyTypeBox(f, 301, "1～81，201～208，301～319の数字を入力して下さい。")
    End Sub
End Class
