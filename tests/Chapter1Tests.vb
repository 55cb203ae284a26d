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
    ''' <summary>The print buttons of a chapter form in the order of its sheets FormN2, FormN3, FormN4, FormN6, FormN7.</summary>
    Friend Shared ReadOnly SheetButtons As String() = {"Button10", "Button20", "Button21", "Button13", "Button14"}

    ''' <summary>
    ''' The part of an A4 page (827 × 1169 hundredths of an inch, the sheets' preset margins of 150)
    ''' that a sheet's own PrintPage handler paints.
    ''' </summary>
    Friend Shared Function PrintedArea(sheet As Form) As Rectangle
        Using page As New Bitmap(827, 1169), pg = Graphics.FromImage(page)
            Dim e As New Printing.PrintPageEventArgs(pg, New Rectangle(150, 150, 527, 869), New Rectangle(0, 0, 827, 1169), Nothing)
            sheet.GetType().GetMethod("pd_PrintPage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(sheet, {sheet, e})
            Dim data = page.LockBits(New Rectangle(0, 0, 827, 1169), Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppArgb)
            Dim px(827 * 1169 - 1) As Integer
            Runtime.InteropServices.Marshal.Copy(data.Scan0, px, 0, px.Length)
            page.UnlockBits(data)
            Dim painted = Enumerable.Range(0, px.Length).Where(Function(i) (px(i) >> 24 And 255) > 0).ToArray()
            Return Rectangle.FromLTRB(painted.Min(Function(i) i Mod 827), painted.Min(Function(i) i \ 827), painted.Max(Function(i) i Mod 827) + 1, painted.Max(Function(i) i \ 827) + 1)
        End Using
    End Function

    ''' <summary>
    ''' Each print button's sheet is printed inside the margins at its own 1310:1940 shape, not
    ''' stretched to the narrower A4 margin box.
    ''' </summary>
    Friend Shared Sub AssertSheetsPrintInProportion(chapter As Form, sheets As Func(Of Form)())
        Click(chapter, "Button1")
        For k = 0 To 4
            Click(chapter, SheetButtons(k))
            Dim sheet = sheets(k)()
            Dim area = PrintedArea(sheet)
            Assert.True(New Rectangle(150, 150, 527, 869).Contains(area), sheet.Name & ": " & area.ToString())
            Assert.True(Math.Abs(area.Width / area.Height - 1310 / 1940) < 0.01, sheet.Name & ": " & area.ToString())
        Next
    End Sub

    ''' <summary>
    ''' A fraction whose shorter numerator starts with the root sign, "#√13/1234#", drawn by a
    ''' sheet's gyou2 at (x, y): the ink in the rows of the root's overline over "13", right of where
    ''' the √ glyph's own top stroke ends.
    ''' </summary>
    Friend Shared Function RootOverlineInk(sheet As Object, x As Integer, y As Integer) As Integer
        sheet.gyou2(x, y, "#√13/1234#", 30)
        Return Ink(Picture(sheet), New Rectangle(x + 48, y, 16, 2))
    End Function

    <Fact>
    Public Sub SheetsPrintInProportion()
        AssertSheetsPrintInProportion(Shown(), {Function() _2年小テスト.My.MyProject.Forms.Form12, Function() _2年小テスト.My.MyProject.Forms.Form13,
                                                Function() _2年小テスト.My.MyProject.Forms.Form14, Function() _2年小テスト.My.MyProject.Forms.Form16,
                                                Function() _2年小テスト.My.MyProject.Forms.Form17})
    End Sub

    ''' <summary>A root at the start of a shorter numerator gets its overline on every sheet.</summary>
    <Fact>
    Public Sub SheetsDrawTheOverlineOfARootStartingANumerator()
        Dim f = Shown()
        Click(f, "Button1")
        For Each b In SheetButtons
            Click(f, b)
        Next
        For Each s As Form In {_2年小テスト.My.MyProject.Forms.Form12, _2年小テスト.My.MyProject.Forms.Form13, _2年小テスト.My.MyProject.Forms.Form14,
                               _2年小テスト.My.MyProject.Forms.Form16, _2年小テスト.My.MyProject.Forms.Form17}
            Assert.True(RootOverlineInk(s, 1000, 960) > 0, s.Name)
        Next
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

    ''' <summary>A number box holding 11 digits or pasted text gets the 1～10 message and is emptied (Integer.Parse crashed).</summary>
    <Fact>
    Public Sub NumberBoxesRefuseNonNumbersWithTheRangeMessage()
        Dim f = Shown()
        For Each t In {({"Button13", "TextBox3", "99999999999"}), ({"Button13", "TextBox8", "x"}), ({"Button14", "TextBox6", "1.5"})}
            Dim box = Ctl(f, t(1)), kept = box.Text
            box.Text = t(2)
            Assert.Equal("1～10の数字を入力して下さい。", CatchMessage(Sub() Click(f, t(0))))
            Assert.Equal("", box.Text)
            box.Text = kept
        Next
    End Sub
End Class
