Public Class Chapter5Tests
    Inherits ChapterTests

    ''' <summary>Form51 and its sheets: the chapter rules are checked in Form51Tests.</summary>
    Public Sub New()
        MyBase.New(Function() _2年小テスト.My.MyProject.Forms.Form51, Function() _2年小テスト.My.MyProject.Forms.Form55,
                   Function() _2年小テスト.My.MyProject.Forms.Form52, Function() _2年小テスト.My.MyProject.Forms.Form53,
                   Function() _2年小テスト.My.MyProject.Forms.Form54, Function() _2年小テスト.My.MyProject.Forms.Form56,
                   Function() _2年小テスト.My.MyProject.Forms.Form57)
    End Sub

    Protected Overrides ReadOnly Property ShapeType As Integer = 1
    Protected Overrides ReadOnly Property Shape As New Text.RegularExpressions.Regex("^(?:[×÷]?\(?-?\d*[a-z^]+\)?\^?){3}$")

    ''' <summary>The print sheets of a chapter form, in the order of its print buttons.</summary>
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
    ''' stretched to the narrower A4 margin box; and a fraction whose shorter numerator starts with
    ''' the root sign, "#√3/123#", drawn by the sheet's gyou2 at (1000, 960), gets the root's
    ''' overline over the "3", on past the bar of the √ glyph itself.
    ''' </summary>
    Friend Shared Sub AssertSheetsPrintInProportionAndDrawRoots(chapter As Form, sheets As Func(Of Form)())
        chapter.Show()
        Click(chapter, "Button1")
        For k = 0 To 4
            Click(chapter, SheetButtons(k))
            Dim sheet As Object = sheets(k)()
            Dim area = PrintedArea(sheet)
            Assert.True(New Rectangle(150, 150, 527, 869).Contains(area), sheet.Name & ": " & area.ToString())
            Assert.True(Math.Abs(area.Width / area.Height - 1310 / 1940) < 0.01, sheet.Name & ": " & area.ToString())
            sheet.gyou2(1000, 960, "#√3/123#", 30)
            Assert.True(Ink(Picture(sheet), New Rectangle(1044, 959, 8, 4)) > 0, sheet.Name & ": overline")
        Next
    End Sub

    <Fact>
    Public Sub SheetsPrintInProportionAndDrawTheOverlineOfARootStartingANumerator()
        AssertSheetsPrintInProportionAndDrawRoots(_2年小テスト.My.MyProject.Forms.Form51,
            {Function() _2年小テスト.My.MyProject.Forms.Form52, Function() _2年小テスト.My.MyProject.Forms.Form53,
             Function() _2年小テスト.My.MyProject.Forms.Form54, Function() _2年小テスト.My.MyProject.Forms.Form56,
             Function() _2年小テスト.My.MyProject.Forms.Form57})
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
