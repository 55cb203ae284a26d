Public Class Chapter3Tests
    Inherits ChapterTests

    Public Sub New()
        MyBase.New(Function() _2年小テスト.My.MyProject.Forms.Form31, Function() _2年小テスト.My.MyProject.Forms.Form35,
                   Function() _2年小テスト.My.MyProject.Forms.Form32, Function() _2年小テスト.My.MyProject.Forms.Form33,
                   Function() _2年小テスト.My.MyProject.Forms.Form34, Function() _2年小テスト.My.MyProject.Forms.Form36,
                   Function() _2年小テスト.My.MyProject.Forms.Form37)
    End Sub

    Protected Overrides ReadOnly Property ShapeType As Integer = 5
    Protected Overrides ReadOnly Property Shape As New Text.RegularExpressions.Regex("^\(?(?<c>-?\d*)(?<v>[a-z]+)\)?×\(?(?<d>-?\d*)\k<v>\)?$")

    ''' <summary>乗法1: (cx)×(dx) is (cd)x^ — coefficients multiply and each letter is squared.</summary>
    <Fact>
    Public Sub LikeMonomialsMultiplyToSquares()
        For Each p In MakeShapeProblems()
            Dim g = p.Problem.Groups
            Assert.Equal(Poly((Coef(g("c").Value) * Coef(g("d").Value), String.Concat(g("v").Value.Select(Function(ch) ch & "^")))), p.Answer)
        Next
    End Sub

    ''' <summary>Chapter 3's print sheets Form32, Form33, Form34, Form36 and Form37.</summary>
    Function OpenSheets() As Form()
        Return Sheets(Shown(), Function() _2年小テスト.My.MyProject.Forms.Form32, Function() _2年小テスト.My.MyProject.Forms.Form33,
                      Function() _2年小テスト.My.MyProject.Forms.Form34, Function() _2年小テスト.My.MyProject.Forms.Form36,
                      Function() _2年小テスト.My.MyProject.Forms.Form37)
    End Function

    ''' <summary>A chapter form's five print sheets, each opened by its print button after problems of type 1.</summary>
    Friend Shared Function Sheets(chapter As Form, ParamArray sheet As Func(Of Form)()) As Form()
        Click(chapter, "Button1")
        For Each b In {"Button10", "Button20", "Button21", "Button13", "Button14"}
            Click(chapter, b)
        Next
        Return sheet.Select(Function(s) s()).ToArray()
    End Function

    ''' <summary>
    ''' The part of an A4 page (827 × 1169 hundredths of an inch, margins 150 as the sheets preset
    ''' them) that a sheet's PrintPage handler paints.
    ''' </summary>
    Friend Shared Function PrintedArea(sheet As Form) As Rectangle
        Using page As New Bitmap(827, 1169), pg = Graphics.FromImage(page)
            Dim e As New Printing.PrintPageEventArgs(pg, New Rectangle(150, 150, 527, 869), New Rectangle(0, 0, 827, 1169), Nothing)
            sheet.GetType().GetMethod("pd_PrintPage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(sheet, {sheet, e})
            Dim xs = Enumerable.Range(0, 827).Where(Function(x) page.GetPixel(x, 600).A > 0).ToArray()
            Dim ys = Enumerable.Range(0, 1169).Where(Function(y) page.GetPixel(300, y).A > 0).ToArray()
            Return Rectangle.FromLTRB(xs.Min(), ys.Min(), xs.Max() + 1, ys.Max() + 1)
        End Using
    End Function

    ''' <summary>
    ''' A fraction drawn by a sheet's gyou2 on a cleared part of the sheet at (x, y): the ink in the
    ''' given part of it, relative to (x, y).
    ''' </summary>
    Friend Shared Function FractionInk(sheet As Object, x As Integer, y As Integer, fraction As String, part As Rectangle) As Integer
        Using gr = Graphics.FromImage(Picture(sheet))
            gr.FillRectangle(Brushes.White, x, y, 150, 80)
        End Using
        sheet.gyou2(x, y, fraction, 30)
        part.Offset(x, y)
        Return Ink(Picture(sheet), part)
    End Function

    ''' <summary>
    ''' Each sheet prints whole at its 1310:1940 shape inside the margins, not stretched to the
    ''' narrower A4 margin box; a root that starts a shorter numerator ("#√3/123#") gets its
    ''' overline, which runs on past the top of the root sign; the denominator "23" under a
    ''' shorter numerator is drawn as under one of its own length, once.
    ''' </summary>
    Friend Shared Sub AssertSheetsPrintAndDrawFractions(sheets As Form())
        For Each s In sheets
            Dim area = PrintedArea(s)
            Assert.True(New Rectangle(150, 150, 527, 869).Contains(area), s.Name & ": " & area.ToString())
            Assert.True(Math.Abs(area.Width / area.Height - 1310 / 1940) < 0.01, s.Name & ": " & area.ToString())
            Assert.True(FractionInk(s, 1000, 960, "#√3/123#", New Rectangle(44, 0, 10, 2)) > 0, s.Name & ": overline")
            Dim denominator As New Rectangle(0, 28, 60, 25)
            Assert.True(FractionInk(s, 1000, 960, "#45/23#", denominator) = FractionInk(s, 1000, 960, "#1/23#", denominator), s.Name & ": denominator")
        Next
    End Sub

    <Fact>
    Public Sub SheetsPrintInProportionAndDrawFractionsAsTheyShould()
        AssertSheetsPrintAndDrawFractions(OpenSheets())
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
