Public Class Chapter7Tests
    Inherits ChapterTests

    Public Sub New()
        MyBase.New(Function() _2年小テスト.My.MyProject.Forms.Form71, Function() _2年小テスト.My.MyProject.Forms.Form75,
                   Function() _2年小テスト.My.MyProject.Forms.Form72, Function() _2年小テスト.My.MyProject.Forms.Form73,
                   Function() _2年小テスト.My.MyProject.Forms.Form74, Function() _2年小テスト.My.MyProject.Forms.Form76,
                   Function() _2年小テスト.My.MyProject.Forms.Form77)
    End Sub

    Protected Overrides ReadOnly Property ShapeType As Integer = 1
    Protected Overrides ReadOnly Property Shape As New Text.RegularExpressions.Regex("^(?:÷?\(?(?<c>-?\d*)(?<m>(?:[a-z][\^~]?)+)\)?){3}$")

    ''' <summary>複数除法2: a÷b÷c divides the coefficients and subtracts the powers (^ square, ~ cube).</summary>
    <Fact>
    Public Sub MonomialsDivide()
        For Each p In MakeShapeProblems()
            Dim g = p.Problem.Groups, pow As New SortedDictionary(Of Char, Integer)
            For i = 0 To 2
                For Each t As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(g("m").Captures(i).Value, "[a-z][\^~]?")
                    If Not pow.ContainsKey(t.Value(0)) Then pow(t.Value(0)) = 0
                    pow(t.Value(0)) += If(i = 0, 1, -1) * (" ^~".IndexOf(t.Value.PadRight(2)(1)) + 1)
                Next
            Next
            Dim letters = String.Concat(pow.Where(Function(x) x.Value > 0).Select(Function(x) x.Key & {"", "", "^", "~"}(x.Value)))
            Assert.Equal(Poly((Coef(g("c").Captures(0).Value) \ (Coef(g("c").Captures(1).Value) * Coef(g("c").Captures(2).Value)), letters)), p.Answer)
        Next
    End Sub

    ''' <summary>後半4問 印刷 draws problems 7–10 with their working, in each layout the chapter's types use.</summary>
    <Fact>
    Public Sub SecondHalfSheetShowsProblemsSevenToTen()
        AssertSecondHalfSheetShowsProblemsSevenToTen("Button1", "Button11")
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

    ''' <summary>The print buttons of a chapter form in the order of its sheets FormN2, FormN3, FormN4, FormN6, FormN7.</summary>
    Friend Shared ReadOnly SheetButtons As String() = {"Button10", "Button20", "Button21", "Button13", "Button14"}

    ''' <summary>Makes a set with the chapter's first problem button and opens each print sheet in turn.</summary>
    Friend Shared Function OpenSheets(chapter As Form, sheets As Func(Of Form)()) As Form()
        Click(chapter, "Button1")
        Return Enumerable.Range(0, 5).Select(Function(k)
                                                 Click(chapter, SheetButtons(k))
                                                 Return sheets(k)()
                                             End Function).ToArray()
    End Function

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

    ''' <summary>Each sheet prints inside the margins at its own 1310:1940 shape, not stretched to the narrower A4 margin box.</summary>
    Friend Shared Sub AssertSheetsPrintInProportion(chapter As Form, ParamArray sheets As Func(Of Form)())
        Dim wrong = OpenSheets(chapter, sheets).Select(Function(sheet) (sheet.Name, Area:=PrintedArea(sheet))).
            Where(Function(p) Not New Rectangle(150, 150, 527, 869).Contains(p.Area) OrElse Math.Abs(p.Area.Width / p.Area.Height - 1310 / 1940) >= 0.01)
        Assert.Empty(wrong)
    End Sub

    ''' <summary>
    ''' Each sheet's gyou2 draws "#√3/123#", a fraction whose shorter numerator starts with the root
    ''' sign, in a blank part of the sheet: the row of the root's overline, over the "3" and past the
    ''' top of the root sign, gets ink.
    ''' </summary>
    Friend Shared Sub AssertSheetsDrawTheOverlineOfARootStartingANumerator(chapter As Form, ParamArray sheets As Func(Of Form)())
        Dim bar As New Rectangle(1000 + 44, 960 + 1, 8, 1)
        Dim missing As New List(Of String)
        For Each sheet As Object In OpenSheets(chapter, sheets)
            Assert.Equal(0, Ink(Picture(sheet), bar))
            sheet.gyou2(1000, 960, "#√3/123#", 30)
            If Ink(Picture(sheet), bar) = 0 Then missing.Add(sheet.Name)
        Next
        Assert.Empty(missing)
    End Sub

    <Fact>
    Public Sub SheetsPrintInProportion()
        AssertSheetsPrintInProportion(Shown(), Function() _2年小テスト.My.MyProject.Forms.Form72, Function() _2年小テスト.My.MyProject.Forms.Form73,
                                      Function() _2年小テスト.My.MyProject.Forms.Form74, Function() _2年小テスト.My.MyProject.Forms.Form76,
                                      Function() _2年小テスト.My.MyProject.Forms.Form77)
    End Sub

    ''' <summary>A root at the start of a shorter numerator gets its overline on every sheet.</summary>
    <Fact>
    Public Sub SheetsDrawTheOverlineOfARootStartingANumerator()
        AssertSheetsDrawTheOverlineOfARootStartingANumerator(Shown(), Function() _2年小テスト.My.MyProject.Forms.Form72, Function() _2年小テスト.My.MyProject.Forms.Form73,
                                                             Function() _2年小テスト.My.MyProject.Forms.Form74, Function() _2年小テスト.My.MyProject.Forms.Form76,
                                                             Function() _2年小テスト.My.MyProject.Forms.Form77)
    End Sub
End Class
