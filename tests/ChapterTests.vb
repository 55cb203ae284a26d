''' <summary>
''' The jobs every chapter form (Form11, Form21, …) shares, through its own handlers: its twelve
''' problem buttons, 答表示, its print forms FormN2, FormN3, FormN4, FormN6, FormN7 and its tile form
''' FormN5. Each ChapterNTests gives its forms and checks its own chapter's rule.
''' </summary>
Public MustInherit Class ChapterTests
    ''' <summary>Problem types 1 to 12 in button order: Button11 makes Mon10, Button15 Mon11, Button16 Mon12.</summary>
    Protected Shared ReadOnly ProblemButtons As String() =
        {"Button1", "Button2", "Button3", "Button4", "Button5", "Button6", "Button7", "Button8", "Button9", "Button11", "Button15", "Button16"}
    ''' <summary>The print buttons, for FormN2, FormN3, FormN4, FormN6 and FormN7.</summary>
    Shared ReadOnly PrintButtons As String() = {"Button10", "Button20", "Button21", "Button13", "Button14"}

    ReadOnly chapter As Func(Of Form)
    ReadOnly tiles As Func(Of Form)
    ReadOnly sheets As Func(Of Form)()

    Protected Sub New(chapter As Func(Of Form), tiles As Func(Of Form), ParamArray sheets As Func(Of Form)())
        Me.chapter = chapter
        Me.tiles = tiles
        Me.sheets = sheets
    End Sub

    ''' <summary>The chapter form's default instance, shown (handlers run only on shown controls).</summary>
    Protected Function Shown() As Object
        Dim f = chapter()
        f.Show()
        Return f
    End Function

    Protected Shared Function Ctl(f As Form, name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    Protected Shared Sub Click(f As Form, button As String)
        CType(Ctl(f, button), Button).PerformClick()
    End Sub

    Shared Sub Check(f As Form, button As String)
        CType(Ctl(f, button), RadioButton).Checked = True
    End Sub

    ''' <summary>Dark pixels in a part of a bitmap (transparent and white ones are not ink).</summary>
    Protected Shared Function Ink(img As Image, r As Rectangle) As Integer
        Dim bmp = CType(img, Bitmap)
        r.Intersect(New Rectangle(0, 0, bmp.Width, bmp.Height))
        Dim data = bmp.LockBits(r, Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppArgb)
        Dim px(r.Width * r.Height - 1) As Integer
        For y = 0 To r.Height - 1
            Runtime.InteropServices.Marshal.Copy(data.Scan0 + y * data.Stride, px, y * r.Width, r.Width)
        Next
        bmp.UnlockBits(data)
        Return px.Count(Function(p) (p >> 24 And 255) > 128 AndAlso (p >> 16 And 255) + (p >> 8 And 255) + (p And 255) < 600)
    End Function

    Protected Shared Function Picture(f As Form) As Image
        Return CType(Ctl(f, "PictureBox1"), PictureBox).Image
    End Function

    ''' <summary>Empties the problems, answers, working and picture, so a click must make them anew.</summary>
    Shared Sub Clear(f As Object)
        Array.Clear(f.monst, 0, 11)
        Array.Clear(f.mkota, 0, 11)
        Array.Clear(f.stkota, 0, 101)
        CType(Ctl(f, "PictureBox1"), PictureBox).Image = Nothing
    End Sub

    ''' <summary>Ten problems with answers, some working, and a picture with ink.</summary>
    Shared Sub AssertMade(f As Object, what As String)
        For i = 1 To 10
            Assert.False(String.IsNullOrEmpty(f.monst(i)), what & ": problem " & i)
            Assert.False(String.IsNullOrEmpty(f.mkota(i)), what & ": answer " & i & " of " & f.monst(i))
        Next
        If f.miti(1) <> 4 Then ' column sums (筆算) are their own working
            Assert.True(CType(f.stkota, String()).Any(Function(s) Not String.IsNullOrEmpty(s)), what & ": working")
        End If
        Assert.True(Ink(Picture(f), New Rectangle(0, 0, 600, 610)) > 0, what & ": picture")
    End Sub

    <Fact>
    Public Sub ProblemButtonsMakeTenProblemsWithAnswersAndDrawThem()
        Dim f = Shown()
        For Each b In ProblemButtons
            Clear(f)
            Click(f, b)
            AssertMade(f, b)
        Next
    End Sub

    <Fact>
    Public Sub AnswerButtonRedrawsWithAnswers()
        Dim f = Shown()
        For Each b In ProblemButtons
            Check(f, "RadioButton6")
            Click(f, b)
            Dim bare = Ink(Picture(f), New Rectangle(0, 0, 600, 610))
            Click(f, "Button12")
            Assert.True(Ink(Picture(f), New Rectangle(0, 0, 600, 610)) > bare, b)
            Assert.True(CType(Ctl(f, "RadioButton5"), RadioButton).Checked)
            Assert.Equal(CType(f.stkota, String()), CType(f.monstkota, String()))
        Next
    End Sub

    ''' <summary>
    ''' 問題+答え and 答表示 keep the title and each row "(n) problem=answer" on its line. The title
    ''' is drawn at y = 0 and row n at y = 55n, its label at the left from y 55n+14; a line that
    ''' wraps goes on 40 px lower from x = 0, into the top left of the next row, which stays white
    ''' otherwise.
    ''' Problems with "\" (column sums, systems) have their own layouts.
    ''' </summary>
    <Fact>
    Public Sub AnswerButtonKeepsEachRowOnItsLine()
        Dim f = Shown()
        For Each b In ProblemButtons
            For Each display In {"RadioButton5", "RadioButton6"}
                Check(f, display)
                Click(f, b)
                If CType(f.monst, String()).Any(Function(s) s IsNot Nothing AndAlso s.Contains("\")) Then Continue For
                If display = "RadioButton6" Then Click(f, "Button12")
                For n = 1 To 10
                    Assert.True(Ink(Picture(f), New Rectangle(0, 55 * n, 40, 14)) = 0, b & " " & display & ": line " & (n - 1) & " runs into row " & n & ": " & f.monst(n - 1))
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Each print form lays its sheet out from the chapter form's problems, with the title (変更:
    ''' TextBox2 at x 100; 通常: "小テスト"+TextBox1 at x 190), the name box (740,30)-(1290,90) and
    ''' bold or regular letters as the chapter form says.
    ''' </summary>
    <Fact>
    Public Sub PrintFormsBuildTheirSheetsFromTheProblemsAndSettings()
        Dim f = Shown()
        Click(f, "Button1")
        Dim title As New Rectangle(100, 10, 80, 50), nameBox As New Rectangle(735, 35, 10, 50), body As New Rectangle(0, 95, 1310, 935)
        For k = 0 To 4
            Check(f, "RadioButton39") : Ctl(f, "TextBox2").Text = "授業前小テスト"
            Check(f, "RadioButton3") : Check(f, "RadioButton1")
            Click(f, PrintButtons(k))
            Dim s As Object = sheets(k)()
            Dim name = s.Name
            For i = 0 To 10
                Assert.Equal(f.monst(i), s.mondai(i))
            Next
            Dim changedNamedBold = CType(Picture(s).Clone(), Image)
            Check(f, "RadioButton40") : Check(f, "RadioButton4") : Check(f, "RadioButton2")
            Click(f, PrintButtons(k))
            Dim usualRegular = Picture(sheets(k)())
            Assert.True(Ink(changedNamedBold, title) > 0 AndAlso Ink(usualRegular, title) = 0, name & ": title")
            Assert.True(Ink(changedNamedBold, nameBox) > 0 AndAlso Ink(usualRegular, nameBox) = 0, name & ": name box")
            Assert.True(Ink(changedNamedBold, body) > Ink(usualRegular, body) AndAlso Ink(usualRegular, body) > 0, name & ": bold")
        Next
    End Sub

    <Fact>
    Public Sub TilesMakeProblemsOfTheirType()
        Dim t = tiles()
        t.Show()
        For k = 1 To 12
            Dim tile = Ctl(t, "PictureBox" & k)
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tile, {EventArgs.Empty})
            Dim f As Object = chapter()
            AssertMade(f, "tile " & k)
            If k = ShapeType Then
                For i = 1 To 10
                    Assert.Matches(Shape, f.monst(i))
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' 後半4問 印刷 (Button21) lays out problems 7–10 with their answers and working as (1)–(4): for
    ''' each type button, FormN4's sheet is the one it draws after problems 1–4 are overwritten by 7–10.
    ''' </summary>
    Protected Sub AssertSecondHalfSheetShowsProblemsSevenToTen(ParamArray types As String())
        Dim f = Shown()
        For Each b In types
            Click(f, b)
            Click(f, PrintButtons(2))
            Dim drawn = Pixels(Picture(sheets(2)()))
            For i = 1 To 4
                f.monst(i) = f.monst(i + 6) : f.mkota(i) = f.mkota(i + 6)
                For k = 0 To 20 Step 10
                    f.stkota(i + k) = f.stkota(i + k + 6)
                Next
            Next
            Click(f, PrintButtons(2))
            Assert.True(drawn.SequenceEqual(Pixels(Picture(sheets(2)()))), b)
        Next
    End Sub

    Protected Shared Function Pixels(img As Image) As Byte()
        Using ms As New IO.MemoryStream()
            img.Save(ms, Imaging.ImageFormat.Bmp)
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>One problem type of the chapter (1–12) and the pattern its problems have.</summary>
    Protected MustOverride ReadOnly Property ShapeType As Integer
    Protected MustOverride ReadOnly Property Shape As Text.RegularExpressions.Regex

    ''' <summary>Makes problems of ShapeType by its button and returns the matches of each problem.</summary>
    Protected Function MakeShapeProblems() As (Problem As Text.RegularExpressions.Match, Answer As String)()
        Dim f = Shown()
        Click(f, ProblemButtons(ShapeType - 1))
        Return Enumerable.Range(1, 10).Select(Function(i) (Shape.Match(f.monst(i)), CStr(f.mkota(i)))).ToArray()
    End Function

    ''' <summary>A written coefficient: "" or "+" is 1, "-" is -1.</summary>
    Protected Shared Function Coef(s As String) As Integer
        If s = "" Or s = "+" Or s = "-" Then Return CInt(s & "1")
        Return CInt(s)
    End Function

    ''' <summary>Terms written as the program writes them: 1 and -1 before a letter left out, zero terms dropped, "0" if none.</summary>
    Protected Shared Function Poly(ParamArray terms As (C As Long, V As String)()) As String
        Dim s = ""
        For Each t In terms.Where(Function(x) x.C <> 0)
            Dim c = If(t.V = "" Or Math.Abs(t.C) <> 1, Math.Abs(t.C).ToString, "")
            s &= If(t.C < 0, "-", If(s = "", "", "+")) & c & t.V
        Next
        Return If(s = "", "0", s)
    End Function

    ''' <summary>n/d as the program writes it: "3", "-#11/3#".</summary>
    Protected Shared Function Frac(n As Long, d As Long) As String
        Dim k = CLng(Numerics.BigInteger.GreatestCommonDivisor(n, d)) * Math.Sign(d)
        n \= k : d \= k
        Return If(d = 1, n.ToString, If(n < 0, "-", "") & "#" & Math.Abs(n) & "/" & d & "#")
    End Function

    ''' <summary>One equation "ax+by=c" of a pair "ax+by=c\dx+ey=f".</summary>
    Protected Const Equation As String = "(?<a>-?\d*)x(?<b>[+-]\d*)y=(?<c>-?\d+)"

    ''' <summary>The answer "x=…\y=…" of a pair matched by Equation\Equation, by Cramer's rule.</summary>
    Protected Shared Function SolvePair(m As Text.RegularExpressions.Match) As String
        Dim v = Function(g As String, i As Integer) CLng(Coef(m.Groups(g).Captures(i).Value))
        Dim det = v("a", 0) * v("b", 1) - v("b", 0) * v("a", 1)
        Return "x=" & Frac(v("c", 0) * v("b", 1) - v("b", 0) * v("c", 1), det) & "\y=" & Frac(v("a", 0) * v("c", 1) - v("c", 0) * v("a", 1), det)
    End Function

    ''' <summary>
    ''' Gyou2 draws a fraction's denominator once, as dark as when the numerator is the longer part,
    ''' and draws the overline of a root that opens a numerator shorter than its denominator.
    ''' </summary>
    <Fact>
    Public Sub Gyou2DrawsDenominatorsOnceAndRootsWithOverlines()
        Dim f = Shown()
        Click(f, "Button1")
        Dim img = Picture(f)
        Using gr = Graphics.FromImage(img)
            gr.Clear(Color.White)
        End Using
        f.Gyou2(0, 0, "#1/22#", 25)
        f.Gyou2(0, 100, "#333/22#", 25)
        f.Gyou2(0, 200, "#√3/123#", 25)
        Assert.Equal(Ink(img, New Rectangle(0, 127, 100, 20)), Ink(img, New Rectangle(0, 27, 100, 20)))
        Assert.True(Ink(img, New Rectangle(44, 199, 8, 3)) > 0, "overline")
    End Sub

    ''' <summary>A number box holding 11 digits or pasted text gets the 1～10 message and is emptied (Integer.Parse crashed); so does an empty one (its sheet crashed on load).</summary>
    <Fact>
    Public Sub NumberBoxesRefuseNonNumbersWithTheRangeMessage()
        Dim f = Shown()
        For Each t In {({"Button13", "TextBox3", "99999999999"}), ({"Button13", "TextBox8", "x"}), ({"Button14", "TextBox6", "1.5"}),
                       ({"Button13", "TextBox5", ""}), ({"Button14", "TextBox4", ""})}
            Dim box = Ctl(f, t(1)), kept = box.Text
            box.Text = t(2)
            Assert.Equal("1～10の数字を入力して下さい。", CatchMessage(Sub() Click(f, t(0))))
            Assert.Equal("", box.Text)
            box.Text = kept
        Next
    End Sub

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

    ''' <summary>The sheet is printed inside the margins at its picture's own shape, not stretched to the narrower A4 margin box.</summary>
    Friend Shared Sub AssertPrintsInProportion(sheet As Form)
        Dim img = Picture(sheet), area = PrintedArea(sheet)
        Assert.True(New Rectangle(150, 150, 527, 869).Contains(area) AndAlso Math.Abs(area.Width / area.Height - img.Width / img.Height) < 0.01,
                    sheet.Name & ": printed " & area.ToString() & " for a " & img.Width & "x" & img.Height & " sheet")
    End Sub

    ''' <summary>A fraction drawn by a sheet's gyou2 on a whitened part of the sheet at (1000, 960): the ink in a part of it.</summary>
    Shared Function FractionInk(sheet As Object, fraction As String, part As Rectangle) As Integer
        Using gr = Graphics.FromImage(Picture(sheet))
            gr.FillRectangle(Brushes.White, 1000, 960, 150, 80)
        End Using
        sheet.gyou2(1000, 960, fraction, 30)
        part.Offset(1000, 960)
        Return Ink(Picture(sheet), part)
    End Function

    ''' <summary>
    ''' Each print sheet prints in proportion; its gyou2 draws the overline of a root that starts a
    ''' shorter numerator ("#√3/123#", over the "3", past the top of the √ sign itself), and draws a
    ''' denominator under a shorter numerator once, as dark as under a numerator of its own length.
    ''' </summary>
    <Fact>
    Public Sub SheetsPrintInProportionAndDrawFractionsAsTheyShould()
        Dim f = Shown()
        Click(f, "Button1")
        Dim denominator As New Rectangle(0, 28, 60, 25)
        For k = 0 To 4
            Click(f, PrintButtons(k))
            Dim s = sheets(k)()
            AssertPrintsInProportion(s)
            Assert.True(FractionInk(s, "#√3/123#", New Rectangle(44, 0, 10, 2)) > 0, s.Name & ": overline")
            Assert.True(FractionInk(s, "#45/23#", denominator) = FractionInk(s, "#1/23#", denominator), s.Name & ": denominator")
        Next
    End Sub

    ''' <summary>
    ''' Each print sheet heads its answer half (from y 1040) with the instruction line, as it heads its
    ''' question half, in every layout the type buttons give.
    ''' </summary>
    <Fact>
    Public Sub PrintSheetsHeadTheAnswerHalfAsTheQuestionHalf()
        Dim f = Shown()
        For Each b In ProblemButtons
            Click(f, b)
            For k = 0 To 4
                Click(f, PrintButtons(k))
                Dim img = Picture(sheets(k)()), heading = Ink(img, New Rectangle(0, 95, 700, 40))
                Assert.True(heading > 0 AndAlso Ink(img, New Rectangle(0, 1135, 700, 40)) = heading, b & " " & PrintButtons(k) & " layout " & f.miti(1))
            Next
        Next
    End Sub
End Class
