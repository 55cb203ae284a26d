' Builds a printable worksheet image of nineteen questions and lets the user print it or copy it
' to the clipboard. On load, the form picks a bold or regular font set and copies question data
' from Form111. It then lays questions 1 to 19 out in three columns on the 1300x1940 bitmap img
' through g, and shows the result in PictureBox1. gyou2 is the core renderer: it walks a marked-up
' string one character at a time, draws plain text, small digits, roots, fractions and stretched
' brackets, and wraps lines by pixel width and width units. gyou23 repeats this onto img3, and
' GyouItiEnd repeats only the width arithmetic to measure a line. The renderers read the fonttype
' fields, so those must be assigned, as Load does first, before any renderer runs.
Imports System.Drawing.Printing

Public Class Form113

    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' The sheet bitmap. Load paints it white, draws every question into it through g, and assigns
    ''' it to PictureBox1.Image, the image that printing and the clipboard copy read. gyou2 and
    ''' gkakko take absolute pixel coordinates on this 1300x1940 surface, and anything placed
    ''' outside it is clipped.
    ''' </summary>
    Dim img As New Bitmap(1300, 1940)
    Dim g As Graphics = Graphics.FromImage(img)

    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)

    ''' <summary>
    ''' A separate 300x600 surface reached through g3; gyou23 and kakko draw into it with the same
    ''' coordinate rules that gyou2 and gkakko use on img.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Sizes are in points. fntc draws the braces in kakko and gkakko, fnt the root sign in gyou2
    ''' and gyou23, fnti the $...$ segments and fntt the small 2 inside roots; Load picks fonttype1
    ''' to fonttype4 from this list.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)

    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b draws the fraction bars, root overlines and arcs in gyou2 and gyou23.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random()

    ''' <summary>
    ''' Question arrays with slots 0 to 120. Load copies slots 0 to 19 from Form111, and the layout
    ''' then draws questions 1 to 19 from mondai and monkotas.
    ''' </summary>
    Public moniti(120) As Integer   'マジック
    Public monkotas(120) As String  '解説
    Public mondai(120) As String    '問題文

    Public monstkota0(120) As String    '選択肢0
    Public monstkota1(120) As String    '選択肢1
    Public monstkota2(120) As String    '選択肢2

    ''' <summary>
    ''' Font roles set in Load: fonttype1 for ordinary text, numerals and brackets, fonttype2 for
    ''' small digits, fonttype3 for italic lowercase letters, fonttype4 at the 40-point size. gyou2,
    ''' gyou23 and GyouItiEnd read them, so they must be set before any of these runs.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Counts the bytes the text needs in Shift_JIS: 1 for a half-width character such as "A", 2
    ''' for a full-width one such as "あ". The renderers compare this with the character count to
    ''' tell half-width glyphs (14 px, 1 unit) from full-width ones (28 px, 2 units).
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is larger than its
    ''' length: sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab". iLength is expected to
    ''' be zero or more.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, _
            ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is larger:
    ''' sLeft("abcde", 2) gives "ab". Like sRight, it expects a non-negative iLength.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, _
            ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Prints the sheet. The PrintDocument is wired to pd_PrintPage, the print dialog picks the
    ''' printer, and the page setup dialog then edits the same document's page settings before Print
    ''' runs.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        Dim pDlg As New PrintDialog()
        pDlg.Document = pd

        Dim psdlg As New PageSetupDialog()
        psdlg.Document = pd
        ' Margins are in hundredths of an inch, so 150 gives 1.5 inches on each side. They are set
        ' before the setup dialog opens so it starts from these values, and pd_PrintPage later
        ' fits the image inside the resulting MarginBounds.
        psdlg.PageSettings.Margins.Top = 150
        psdlg.PageSettings.Margins.Bottom = 150
        psdlg.PageSettings.Margins.Right = 150
        psdlg.PageSettings.Margins.Left = 150

        ' Printing needs OK from both dialogs in turn; cancelling either one returns without
        ' printing. Print then raises PrintPage, which pd_PrintPage handles.
        If (pDlg.ShowDialog() = DialogResult.OK) Then
            If (psdlg.ShowDialog() = DialogResult.OK) Then
                pd.Print()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Draws PictureBox1.Image into the page's margin rectangle at the largest scale that fits both
    ''' width and height. It relies on Load having set PictureBox1.Image to the sheet bitmap.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As PrintPageEventArgs)

        Dim margin As Rectangle

        margin = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' VB's / divides in floating point, and the smaller ratio wins so neither side overflows.
        ' Example: margin bounds of 550x800 with the 1300x1940 sheet give 550/1300 ≈ 0.423 and
        ' 800/1940 ≈ 0.412. The scale is therefore 0.412, and the image is drawn 536x800 from the
        ' top-left corner of the margins.
        Dim scale As Double = Math.Min(margin.Width / pimg.Width, margin.Height / pimg.Height)
        margin = New Rectangle(margin.X, margin.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        ' The sheet is scaled to fit the margin rectangle, keeping its 1300x1940 proportions.
        ' Everything goes on one page.
        e.Graphics.DrawImage(PictureBox1.Image, margin)

        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a tall opening brace on g3. The brace is rendered in fntc into a white 30x60 scratch
    ''' bitmap, which is then stretched to 30 pixels wide and bai pixels tall at (xx-10, yy-13).
    ''' With bai = 150 the glyph is stretched 2.5 times vertically. The white scratch background is
    ''' copied too, so it covers whatever was already drawn in that block.
    ''' </summary>
    Public Sub kakko(xx%, yy%, bai%)
        Dim Img As New Bitmap(30, 60)
        Dim Gr As Graphics = Graphics.FromImage(Img)
        Gr.FillRectangle(System.Drawing.Brushes.White, 0, 0, 30, 60)
        Gr.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(Img, xx - 10, yy - 13, 30, bai)
        Gr.Dispose()
        Img.Dispose()
    End Sub

    ''' <summary>
    ''' Same brace drawing as kakko, but onto g, the sheet. Load calls it with bai = 150, so the
    ''' brace runs from 3 pixels above to 147 pixels below the row top it receives, beside both
    ''' question lines and the explanation.
    ''' </summary>
    Public Sub gkakko(xx%, yy%, bai%)
        Dim Img As New Bitmap(30, 60)
        Dim Gr As Graphics = Graphics.FromImage(Img)
        Gr.FillRectangle(System.Drawing.Brushes.White, 0, 0, 30, 60)
        Gr.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(Img, xx - 10, yy - 13, 30, bai)
        Gr.Dispose()
        Img.Dispose()
    End Sub

    ''' <summary>
    ''' Renders one marked-up string onto the sheet through g, starting at (xx, yy), one character
    ''' per loop pass. Plain characters and lowercase letters are drawn directly. Marker characters
    ''' start small digits, stacked signs, stretched brackets and delimited segments ($, &amp;, @,
    ''' ¢, #), which are cut out of st and drawn as a unit. When a or b passes the limit derived
    ''' from su, drawing moves down one line. GyouItiEnd repeats the same width arithmetic without
    ''' drawing, so its results match only while the advances here stay equal.
    ''' </summary>
    Public Sub gyou2(xx%, yy%, st$, su%)
        Dim a%, b%, c%, d%, i%, j%, k%, l%, m%, n%, o%, hh%, pos%, sp%, idx%, shift%, barLen%, rootLen%
        Dim a2$, bunsi$, c3$, tmp1$
        Dim Img As New Bitmap(50, 100)
        Dim Gr As Graphics = Graphics.FromImage(Img)
        Dim kabusetu As Boolean = False

        ' c is the line pitch used on wrap. The 12-pixel shift moves the text line down so that
        ' numerators and raised digits, drawn 12 pixels higher, land at the y the caller passed.
        c = 40
        yy = 12 + yy

        ' a is the horizontal pen offset from xx in pixels, and b counts width units (1 for
        ' half-width, 2 for full-width characters). Both restart at 0 on each new line.
        a = 0
        b = 0

        ' VB evaluates the loop's upper bound once, so the pass count is the original length. Each
        ' pass handles the first character of st and removes it at the bottom of the loop.
        ' Handlers that swallow a whole segment remove it early and append spaces, so st stays
        ' long enough for the remaining passes. Those trailing spaces are drawn as plain
        ' characters, which advance a and b but leave no mark.
        For i = 1 To st.Length

            ' Þ and Ý switch kabusetu on and off without drawing or advancing. While it is on,
            ' ordinary denominator characters are drawn 4 pixels lower (yy - 8 instead of yy - 12
            ' from the denominator offset). ß or á in a denominator also switch it on.
            If Strings.Left(st, 1) = "Þ" Then
                kabusetu = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                kabusetu = False
            Else

                ' Characters that pass this test, lowercase letters among them, are drawn in
                ' fonttype3 4 pixels above the text line. They advance 22 pixels for m and w and
                ' 15 for the rest, one width unit each.
                If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                    g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 2)
                    If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                        a = a + 22
                    Else
                        a = a + 15
                    End If
                    b = b + 1

                Else

                    ' $...$ draws its contents in italic fnti. Trace for st = "$ab$x": dropping
                    ' the $ and adding three spaces gives "ab$x   ", so pos is 2 and a2 is "ab".
                    ' Removing two characters and adding four spaces leaves "$x" plus padding, and
                    ' the bottom-of-loop Remove drops the closing $, so the next pass draws x.
                    If Strings.Left(st, 1) = "$" Then
                        st = st.Remove(0, 1) & "   "
                        pos = st.IndexOf("$")
                        a2 = Strings.Left(st, pos)
                        tmp1 = ""
                        For sp = 1 To a2.Length + 2
                            tmp1 = tmp1 & " "
                        Next
                        st = st.Remove(0, pos) & tmp1
                        'タンジェント$tan30°･････
                        g.DrawString(a2, fnti, Brushes.Black, xx + a + 3, yy)
                        ' Each character of an italic segment advances 32 pixels, more than twice
                        ' plain text, but counts only one width unit.
                        a = a + a2.Length * 32
                        b = b + a2.Length

                    ElseIf Strings.Left(st, 1) = "Ò" Then
                        ' Ò and Ó draw a small 2 or 3 raised 12 pixels, while ~ and ¡ below draw 3
                        ' and 4 at text height. Each advances 12 pixels and one unit.
                        g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                        a = a + 12
                        b = b + 1

                    ElseIf Strings.Left(st, 1) = "Ó" Then
                        g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                        a = a + 12
                        b = b + 1

                    ElseIf Strings.Left(st, 1) = "~" Then   '3のベクトル　ve3
                        g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy)
                        a = a + 12
                        b = b + 1

                    ElseIf Strings.Left(st, 1) = "¡" Then   '4のベクトル　ve4
                        g.DrawString("4", fonttype2, Brushes.Black, xx + a + 3, yy)
                        a = a + 12
                        b = b + 1

                    ElseIf Strings.Left(st, 1) = "Í" Then      '（ベクトル
                        ' Bracket markers render the glyph into the 50x100 scratch Img, cleared
                        ' white first so an earlier glyph does not show through. The glyph is then
                        ' stretched to 50x200 on the sheet, doubling its height. The copied white
                        ' background covers that 50x200 block of the sheet.
                        Gr.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                        Gr.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                        g.DrawImage(Img, xx + a + 5, yy - 12, 50, 200)
                        a = a + 11
                        b = b + 1

                    ElseIf Strings.Left(st, 1) = "Ì" Then      '）ベクトル
                        Gr.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                        Gr.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                        g.DrawImage(Img, xx + a + 3, yy - 12, 50, 200)
                        ' The closing bracket advances 12 pixels (14 - 5 + 3), one more than the
                        ' opening one.
                        a = a + 14 - 5 + 3
                        b = b + 1

                        'Wowロガリズム{}{}{}{}{}{}{}{}{}{}{}{}{}{}{}{}{}{}{}{}{}{}{}{}{}{}{}{}
                    ElseIf Strings.Left(st, 1) = "Ú" Then      'ベクトルの{
                        Gr.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                        Gr.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                        g.DrawImage(Img, xx + a + 5, yy - 12, 50, 200)
                        a = a + 11
                        b = b + 1

                    ElseIf Strings.Left(st, 1) = "Ù" Then      'ベクトルの}
                        Gr.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                        Gr.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                        g.DrawImage(Img, xx + a + 3, yy - 12, 50, 200)
                        a = a + 14 - 5 + 3
                        b = b + 1

                    ElseIf Strings.Left(st, 1) = "&" Then
                        ' &...& draws a square root. The segment is cut out of st as in the $ case
                        ' and a √ is drawn. Each character of the contents follows with its own
                        ' advance, and an overline is drawn over the contents last.
                        st = st.Remove(0, 1) & "   "
                        pos = st.IndexOf("&")
                        a2 = Strings.Left(st, pos)
                        tmp1 = ""
                        For sp = 1 To a2.Length + 2
                            tmp1 = tmp1 & " "
                        Next

                        st = st.Remove(0, pos) & tmp1

                        ' The root sign uses fnt, the regular 20-point font, whichever font set
                        ' Load chose, and advances 19 pixels.
                        g.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
                        a = a + 19
                        b = b + 1

                        c3 = a2
                        For o = 1 To a2.Length
                            ' Inside a root, characters passing this test (lowercase letters) take
                            ' 18 pixels in fonttype3 and ^ becomes a small 2 taking 10. Characters
                            ' from the apostrophe to 9 in code order (digits, parentheses and
                            ' arithmetic signs) take 15, and anything else 23.
                            If Strings.Left(c3, 1) >= "a" And Strings.Left(c3, i) < "{" Then

                                g.DrawString(Strings.Left(c3, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 3)
                                If Strings.Left(c3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                    a = a + 18
                                Else
                                    a = a + 18
                                End If
                                b = b + 1

                            Else

                                If Strings.Left(c3, 1) = "^" Then
                                    g.DrawString("2", fntt, Brushes.Black, xx + a, yy)
                                    a = a + 10
                                    b = b + 1

                                ElseIf Strings.Left(c3, 1) >= "'" And Strings.Left(c3, 1) < ":" Then
                                    g.DrawString(Strings.Left(c3, 1), fonttype1, Brushes.Black, xx + a, yy - 6 + 7)
                                    a = a + 15
                                    b = b + 1

                                Else

                                    g.DrawString(Strings.Left(c3, 1), fonttype1, Brushes.Black, xx + a, yy - 6 + 7)
                                    a = a + 23
                                    b = b + 1
                                End If
                            End If

                            ' c3 is consumed one character per pass, so its first character is
                            ' always the one being placed.
                            c3 = c3.Remove(0, 1)
                        Next

                        ' The overline starts a2.Length * 16 - 10 pixels left of the end of the
                        ' contents and runs 5 past it, just below yy. Example: &3& puts a 15-pixel
                        ' 3 after the 19-pixel sign, and the line spans 16 - 10 + 5 = 11 pixels,
                        ' ending 5 pixels right of the 3.
                        g.DrawLine(pen1b, xx + a - a2.Length * 16 + 10, yy + 1, xx + a + 5, yy + 1)

                        'WOW logarizumu
                    ElseIf Strings.Left(st, 1) = "@" Then
                        ' @...@ draws its contents as one string in fonttype1 and advances 16
                        ' pixels per character.
                        st = st.Remove(0, 1) & "   "
                        pos = st.IndexOf("@")
                        a2 = Strings.Left(st, pos)
                        tmp1 = ""
                        For sp = 1 To a2.Length + 2
                            tmp1 = tmp1 & " "
                        Next
                        st = st.Remove(0, pos) & tmp1
                        g.DrawString(a2, fonttype1, Brushes.Black, xx + a + 3, yy)
                        a = a + a2.Length * 16
                        b = b + a2.Length

                    ElseIf Strings.Left(st, 1) = "¢" Then
                        ' ¢...¢ draws its contents like @...@ and adds an arc over them. The 185°
                        ' start with a 170° sweep traces the upper half of a 10-pixel-high
                        ' ellipse, 24 pixels wide for two characters and 36 for any other length.
                        st = st.Remove(0, 1) & "   "
                        pos = st.IndexOf("¢")
                        a2 = Strings.Left(st, pos)
                        tmp1 = ""
                        For sp = 1 To a2.Length + 2
                            tmp1 = tmp1 & " "
                        Next
                        st = st.Remove(0, pos) & tmp1

                        g.DrawString(a2, fonttype1, Brushes.Black, xx + a + 3, yy)
                        If a2.Length = 2 Then
                            g.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                        Else
                            g.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                        End If
                        a = a + a2.Length * 16
                        b = b + a2.Length

                    ElseIf Strings.Left(st, 1) = "Æ" Then   '数１の数２
                        ' Æ stacks a + over a - drawn 10 pixels lower, in one 17-pixel column.
                        g.DrawString("+", fonttype1, Brushes.Black, xx + a + 3, yy - 2)
                        g.DrawString("-", fonttype1, Brushes.Black, xx + a + 3, yy + 8)
                        a = a + 17
                        b = b + 1

                    ElseIf Strings.Left(st, 1) = "^" Then
                        ' ^ outside a root or fraction draws a small 2 at text height, advancing
                        ' 12 pixels.
                        g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy)
                        a = a + 12
                        b = b + 1

                    ElseIf Strings.Left(st, 1) = "#" Then   '分数
                        ' #num/den# draws a fraction. Trace for "#1/2#x": removing # and adding
                        ' two spaces gives "1/2#x  ", and the slash at 1 gives bunsi "1". Cutting
                        ' through the slash and padding leaves "2#x...", and the # at 1 gives a2
                        ' "2". Cutting that leaves "#x...", so the loop's own Remove drops the
                        ' closing #. A missing slash or closing # leaves pos at -1, which
                        ' Strings.Left rejects with an exception.
                        st = st.Remove(0, 1) & "  "
                        pos = st.IndexOf("/")
                        bunsi = Strings.Left(st, pos)


                        st = st.Remove(0, pos + 1) & "                   　  "
                        pos = st.IndexOf("#")
                        a2 = Strings.Left(st, pos)

                        st = st.Remove(0, pos) & "                    　 "
                        a = a + 2

                        ' A numerator of exactly "0" draws only 0, 15 pixels wide, whatever the
                        ' denominator.
                        If bunsi = "0" Then
                            g.DrawString("0", fonttype1, Brushes.Black, xx + a, yy)
                            a = a + 15
                            b = b + 1

                        Else
                            ' A denominator of exactly "1" prints the numerator inline on the text
                            ' line, 15 pixels per character, with no bar.
                            If a2 = "1" Then
                                g.DrawString(bunsi, fonttype1, Brushes.Black, xx + a, yy)
                                a = a + bunsi.Length * 15
                                b = b + bunsi.ToString.Length
                            Else

                                ' Shorter numerator: it is centred over the denominator by shift,
                                ' 7 pixels per character of difference, which is half a character
                                ' cell. Example: #1/12# gives shift 7, so the 1 sits 7 pixels
                                ' right of where 12 begins.
                                If bunsi.ToString.Length < a2.ToString.Length Then

                                    shift = (a2.ToString.Length - bunsi.ToString.Length) * 7

                                    j = xx + a + 5
                                    m = 0
                                    k = 0
                                    l = 0
                                    n = 0
                                    o = 0

                                    ' j is the numerator's x cursor. A √ draws the sign and moves
                                    ' j 17 pixels. It sets m to 6 to mark that a root was seen,
                                    ' sets hh to where the overline starts, and sets rootLen to
                                    ' the number of characters from the first √ to the end of the
                                    ' numerator.
                                    For idx = 0 To bunsi.Length - 1

                                        If bunsi.Substring(idx, 1) = "√" Then
                                            g.DrawString("√", fonttype1, Brushes.Black, j + shift, yy - 12)
                                            k = j + 15 + 5

                                            j = j + 15 + 2
                                            m = 6
                                            n = 2
                                            hh = j
                                            rootLen = bunsi.Length - bunsi.IndexOf("√")


                                        ElseIf bunsi.Substring(idx, 1) = "Æ" Then
                                            g.DrawString("+", fonttype1, Brushes.Black, j + shift, yy - 14)
                                            g.DrawString("-", fonttype1, Brushes.Black, j + shift, yy - 4)
                                            j = j + 14

                                        ElseIf bunsi.Substring(idx, 1) = "^" Then
                                            g.DrawString("2", fonttype2, Brushes.Black, j + shift + 4, yy - 12)
                                            j = j + 10

                                        Else

                                            If bunsi.Substring(idx, 1) >= "a" And bunsi.Substring(idx, 1) <= "z" Then   'm1の文字はイタリック体に
                                                g.DrawString(bunsi.Substring(idx, 1), fonttype3, Brushes.Black, j + shift, yy - 12 - 5 + 2)
                                            Else
                                                g.DrawString(bunsi.Substring(idx, 1), fonttype1, Brushes.Black, j + shift, yy - 12)
                                            End If

                                            j = j + 14
                                        End If

                                        ' After a root, a + or - in the numerator records o, 9
                                        ' pixels left of j after that sign's 14-pixel advance,
                                        ' which is 5 pixels into the sign's cell. The overline can
                                        ' then stop there and leave the sign outside it; a later
                                        ' sign overwrites o.
                                        If m = 6 Then

                                            If bunsi.Substring(idx, 1) = "+" Or bunsi.Substring(idx, 1) = "-" Then
                                                o = j + 5 - 14
                                            End If
                                        End If
                                    Next


                                    ' This overline is drawn whenever the numerator has a root
                                    ' sign, first character included. It is 15 px per character from
                                    ' the sign on, less 7, or it stops at o, a sign after the root.
                                    ' Example: rootLen 2 gives a 23 px line.
                                    If bunsi.IndexOf("√") >= 0 Then
                                        g.DrawLine(pen1b, hh + shift, yy - 11, If(o > 0, o + shift, hh + shift + 15 * rootLen - 7), yy - 11)
                                    End If


                                    ' Denominator characters sit 15 pixels apart from xx + a + 5,
                                    ' starting 11 pixels below yy. Lowercase letters are italic, ^
                                    ' becomes a small 2, and ß and á are handled below.
                                    For idx = 0 To a2.Length - 1
                                        If a2.Substring(idx, 1) >= "a" And a2.Substring(idx, 1) <= "z" Then

                                            g.DrawString(a2.Substring(idx, 1), fonttype3, Brushes.Black, xx + a + 5 + 15 * idx, 23 + yy - 12 - 5 + 2)
                                        Else

                                            If a2.Substring(idx, 1) = "^" Then
                                                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 5 + 15 * idx, 23 + yy - 12 + 2)
                                            Else
                                                ' ß and á in a denominator draw a √ 4 pixels lower
                                                ' and switch kabusetu on for the rest of the string
                                                ' until Ý. They also draw an overline starting 10
                                                ' pixels into the next character's cell: 10 pixels
                                                ' long for ß, 25 for á.
                                                If a2.Substring(idx, 1) = "ß" Then    'YのベクトルでßHyphen3
                                                    g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + 15 * idx, 23 + yy - 8)
                                                    kabusetu = True
                                                    g.DrawLine(pen1b, xx + a + 15 + 15 * (idx + 1), 25 + yy - 9, xx + a + 15 + 15 * (idx + 1) + 10, 25 + yy - 9)
                                                Else

                                                    If a2.Substring(idx, 1) = "á" Then    'YのベクトルでßHyphen4
                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + 15 * idx, 23 + yy - 8)
                                                        kabusetu = True
                                                        g.DrawLine(pen1b, xx + a + 15 + 15 * (idx + 1), 25 + yy - 9, xx + a + 15 + 15 * (idx + 1) + 25, 25 + yy - 9)
                                                    Else

                                                        If kabusetu = False Then
                                                            g.DrawString(a2.Substring(idx, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * idx, 23 + yy - 12)


                                                        Else
                                                            g.DrawString(a2.Substring(idx, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * idx, 23 + yy - 8)

                                                        End If

                                                    End If
                                                End If

                                            End If
                                        End If
                                    Next

                                    ' Bar length follows the longer denominator: 13 pixels per
                                    ' character plus 5, and the bar runs from xx + a + 5 to 13
                                    ' pixels past barLen, 13 pixels below yy. Example: #1/12#
                                    ' gives barLen 31, a 39-pixel bar, an advance of 43 pixels and
                                    ' 3 width units.
                                    barLen = a2.ToString.Length * 13 + 5
                                    g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + barLen + 13, 25 + yy - 12)
                                    a = a + barLen + 7 + 5
                                    b = b + a2.ToString.Length + 1

                                Else


                                    ' Numerator at least as long: the numerator starts at xx + a +
                                    ' 5 unshifted. The denominator is shifted right by 7 pixels
                                    ' per character of difference, plus n = 2 when the numerator
                                    ' holds a root.
                                    shift = (bunsi.ToString.Length - a2.ToString.Length) * 7
                                    j = xx + a + 5
                                    m = 0
                                    k = 0
                                    l = 0
                                    n = 0
                                    o = 0

                                    For idx = 0 To bunsi.Length - 1
                                        If bunsi.Substring(idx, 1) = "√" Then
                                            g.DrawString("√", fonttype1, Brushes.Black, j, yy - 12)
                                            k = j + 15 + 5

                                            j = j + 15 + 2
                                            m = 6
                                            n = 2

                                        ElseIf bunsi.Substring(idx, 1) = "Æ" Then
                                            g.DrawString("+", fonttype1, Brushes.Black, j, yy - 14)
                                            g.DrawString("-", fonttype1, Brushes.Black, j, yy - 4)
                                            j = j + 14

                                        ElseIf bunsi.Substring(idx, 1) = "^" Then
                                            g.DrawString("2", fonttype2, Brushes.Black, j + 4, yy - 12)
                                            j = j + 10
                                        Else
                                            If bunsi.Substring(idx, 1) >= "a" And bunsi.Substring(idx, 1) <= "z" Then   'm1の文字はイタリック体に
                                                g.DrawString(bunsi.Substring(idx, 1), fonttype3, Brushes.Black, j, yy - 12 - 5)
                                            Else
                                                g.DrawString(bunsi.Substring(idx, 1), fonttype1, Brushes.Black, j, yy - 12)
                                            End If
                                            j = j + 14
                                        End If
                                        If m = 6 Then

                                            If bunsi.Substring(idx, 1) = "+" Or bunsi.Substring(idx, 1) = "-" Then
                                                o = j + 5 - 14
                                            End If
                                        End If
                                    Next

                                    ' With a root, the overline runs from k, 3 pixels right of
                                    ' where the radicand starts, to l = j + 5 after the numerator.
                                    ' It stops at o instead when a + or - came after the root.
                                    If m = 6 Then
                                        l = j + 5
                                        If l > o And o > 0 Then
                                            g.DrawLine(pen1b, k, yy - 11, o, yy - 11)
                                        Else
                                            g.DrawLine(pen1b, k, yy - 11, l, yy - 11)
                                        End If
                                    End If


                                    For idx = 0 To a2.Length - 1
                                        If a2.Substring(idx, 1) >= "a" And a2.Substring(idx, 1) <= "z" Then

                                            g.DrawString(a2.Substring(idx, 1), fonttype3, Brushes.Black, xx + a + 5 + shift + n + 15 * idx, 23 + yy - 12 - 5 + 2)
                                        Else
                                            If a2.Substring(idx, 1) = "^" Then
                                                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 5 + shift + n + 15 * idx, 23 + yy - 12 + 2)
                                            Else
                                                If a2.Substring(idx, 1) = "ß" Then    'YのベクトルでßHyphen1
                                                    g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + shift + n + 15 * idx, 23 + yy - 8)

                                                    kabusetu = True
                                                    g.DrawLine(pen1b, xx + a + 15 + shift + n + 15 * (idx + 1), 25 + yy - 9, xx + a + 15 + shift + n + 15 * (idx + 1) + 10, 25 + yy - 9)
                                                Else

                                                    If a2.Substring(idx, 1) = "á" Then    'YのベクトルでßHyphen3
                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + shift + n + 15 * idx, 23 + yy - 8)

                                                        kabusetu = True
                                                        g.DrawLine(pen1b, xx + a + 15 + shift + n + 15 * (idx + 1), 25 + yy - 9, xx + a + 15 + shift + n + 15 * (idx + 1) + 25, 25 + yy - 9)
                                                    Else

                                                        If kabusetu = False Then
                                                            g.DrawString(a2.Substring(idx, 1), fonttype1, Brushes.Black, xx + a + 5 + shift + n + 15 * idx, 23 + yy - 12)
                                                        Else
                                                            g.DrawString(a2.Substring(idx, 1), fonttype1, Brushes.Black, xx + a + 5 + shift + n + 15 * idx, 23 + yy - 8)
                                                        End If

                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                    ' Bar length follows the numerator: 14 pixels per character
                                    ' plus 5, plus m = 6 when there is a root. Example: #3/4#
                                    ' gives barLen 19, a bar from xx + a + 5 to xx + a + 26, an
                                    ' advance of 26 pixels and 2 width units.
                                    barLen = bunsi.ToString.Length * 14 + 5
                                    g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + barLen + 7 + m, 25 + yy - 12)

                                    a = a + barLen + 7 + 5 + m - 5
                                    b = b + bunsi.ToString.Length + 1
                                End If
                            End If

                        End If
                    Else
                        ' Any other character, including spaces and the padding appended by
                        ' segment handlers, is drawn in fonttype1 on the text line.
                        g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + a, yy)

                        ' Width comes from LenB. A 1-byte Shift_JIS character advances 14 pixels
                        ' and one unit, and a 2-byte one 28 pixels and two units. The exception is
                        ' °, which also counts two units but advances only 12.
                        If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                            a = a + 14
                            b = b + 1
                        Else
                            If Strings.Left(st, 1) = "°" Then
                                a = a + 12
                            Else
                                a = a + 28
                            End If
                            b = b + 2
                        End If
                    End If

                End If
            End If


            ' Wrap rule: start a new line once b reaches twice su or a passes 27 pixels per su.
            ' With su = 20, as Load uses for question text, that is 40 units (20 full-width
            ' characters) or more than 540 pixels, whichever comes first.
            If b >= su * 2 Or a > 27 * su Then
                ' If the character after the one just drawn is a full stop or comma, it is drawn
                ' at the end of this line instead of starting the next. Appending a space and
                ' removing the current character puts it first in st, and the Remove at the bottom
                ' then consumes it, so one pass handles two characters.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + a, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                d = a
                b = 0
                ' The wrap moves yy down 40 pixels and returns a to 0 while xx is kept, so wrapped
                ' lines start under the first.
                yy = yy + c
                a = 0
            End If

            st = st.Remove(0, 1)
        Next
        ' Only the scratch bitmap and its Graphics are released here; g and the sheet stay alive
        ' for later calls.
        Gr.Dispose()
        Img.Dispose()
    End Sub

    ''' <summary>
    ''' Same markup, widths and wrap rule as gyou2, drawing through g3. There is no Þ/Ý
    ''' handling, and denominators treat ß and á as plain characters.
    ''' </summary>
    Public Sub gyou23(xx%, yy%, st$, su%)
        Dim a%, b%, c%, d%, i%, j%, k%, l%, m%, n%, o%, pos%, sp%, idx%, shift%, barLen%
        Dim a2$, bunsi$, c3$, tmp1$
        Dim Img As New Bitmap(50, 100)
        Dim Gr As Graphics = Graphics.FromImage(Img)

        c = 40
        yy = 12 + yy

        a = 0
        b = 0


        ' Unlike gyou2, this test is a plain a-to-z range, so only lowercase ASCII letters take
        ' the italic path.
        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    a = a + 22
                Else
                    a = a + 15
                End If
                b = b + 1

            Else

                If Strings.Left(st, 1) = "$" Then
                    st = st.Remove(0, 1) & "   "
                    pos = st.IndexOf("$")
                    a2 = Strings.Left(st, pos)
                    tmp1 = ""
                    For sp = 1 To a2.Length + 2
                        tmp1 = tmp1 & " "
                    Next
                    st = st.Remove(0, pos) & tmp1
                    'タンジェント$tan30°･････
                    g3.DrawString(a2, fnti, Brushes.Black, xx + a + 3, yy)
                    a = a + a2.Length * 32
                    b = b + a2.Length

                ElseIf Strings.Left(st, 1) = "Ò" Then
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                    a = a + 12
                    b = b + 1

                ElseIf Strings.Left(st, 1) = "Ó" Then   '3のベクトル　ve3
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                    a = a + 12
                    b = b + 1

                ElseIf Strings.Left(st, 1) = "~" Then   '3のベクトル　ve3
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy)
                    a = a + 12
                    b = b + 1

                ElseIf Strings.Left(st, 1) = "¡" Then   '4のベクトル　ve4
                    g3.DrawString("4", fonttype2, Brushes.Black, xx + a + 3, yy)
                    a = a + 12
                    b = b + 1

                ElseIf Strings.Left(st, 1) = "Í" Then      '（ベクトル@@
                    Gr.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)

                    Gr.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                    ' Bracket glyphs are stretched onto g3 as gyou2 does on g, so the white 50x200
                    ' block also lands on img3.
                    g3.DrawImage(Img, xx + a + 5, yy - 12, 50, 200)
                    a = a + 11
                    b = b + 1

                ElseIf Strings.Left(st, 1) = "Ì" Then      '）ベクトル
                    Gr.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                    Gr.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                    g3.DrawImage(Img, xx + a + 3, yy - 12, 50, 200)
                    a = a + 14 - 5 + 3
                    b = b + 1

                    'Wowrogalizumu ｛｝！
                ElseIf Strings.Left(st, 1) = "Ú" Then      '）ベクトルの｛
                    Gr.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                    Gr.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                    g3.DrawImage(Img, xx + a + 5, yy - 12, 50, 200)
                    a = a + 11
                    b = b + 1

                ElseIf Strings.Left(st, 1) = "Ù" Then      '）ベクトルの｝
                    Gr.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                    Gr.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                    g3.DrawImage(Img, xx + a + 3, yy - 12, 50, 200)
                    a = a + 14 - 5 + 3
                    b = b + 1

                ElseIf Strings.Left(st, 1) = "&" Then
                    st = st.Remove(0, 1) & "   "
                    pos = st.IndexOf("&")
                    a2 = Strings.Left(st, pos)
                    tmp1 = ""
                    For sp = 1 To a2.Length + 2
                        tmp1 = tmp1 & " "
                    Next
                    st = st.Remove(0, pos) & tmp1
                    g3.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
                    a = a + 19
                    b = b + 1
                    c3 = a2
                    For o = 1 To a2.Length
                        If Strings.Left(c3, 1) >= "a" And Strings.Left(c3, i) < "{" Then
                            ' Root contents here use fixed fonts, fntcc for letters and fnt for
                            ' the rest, so the bold setting from Load does not reach them.
                            g3.DrawString(Strings.Left(c3, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 3)

                            If Strings.Left(c3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                a = a + 18
                            Else
                                a = a + 18
                            End If
                            b = b + 1
                        Else

                            If Strings.Left(c3, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, xx + a, yy)
                                a = a + 10
                                b = b + 1
                            ElseIf Strings.Left(c3, 1) >= "'" And Strings.Left(c3, 1) < ":" Then
                                g3.DrawString(Strings.Left(c3, 1), fnt, Brushes.Black, xx + a, yy - 6 + 7)
                                a = a + 15
                                b = b + 1

                            Else
                                g3.DrawString(Strings.Left(c3, 1), fnt, Brushes.Black, xx + a, yy - 6 + 7)
                                a = a + 23
                                b = b + 1
                            End If
                        End If
                        c3 = c3.Remove(0, 1)
                    Next
                    g3.DrawLine(pen1b, xx + a - a2.Length * 16 + 10, yy + 1, xx + a + 5, yy + 1)

                    'WOW logarizumu@@装いも新たに！！
                ElseIf Strings.Left(st, 1) = "@" Then
                    st = st.Remove(0, 1) & "   "
                    pos = st.IndexOf("@")
                    a2 = Strings.Left(st, pos)
                    tmp1 = ""
                    For sp = 1 To a2.Length + 2
                        tmp1 = tmp1 & " "
                    Next
                    st = st.Remove(0, pos) & tmp1
                    g3.DrawString(a2, fonttype1, Brushes.Black, xx + a + 3, yy)
                    a = a + a2.Length * 16
                    b = b + a2.Length


                ElseIf Strings.Left(st, 1) = "¢" Then
                    st = st.Remove(0, 1) & "   "
                    pos = st.IndexOf("¢")
                    a2 = Strings.Left(st, pos)
                    tmp1 = ""
                    For sp = 1 To a2.Length + 2
                        tmp1 = tmp1 & " "
                    Next
                    st = st.Remove(0, pos) & tmp1


                    g3.DrawString(a2, fonttype1, Brushes.Black, xx + a + 3, yy)
                    If a2.Length = 2 Then
                        g3.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                    Else
                        g3.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                    End If
                    a = a + a2.Length * 16
                    b = b + a2.Length

                ElseIf Strings.Left(st, 1) = "Æ" Then   '数１の数２
                    g3.DrawString("+", fonttype1, Brushes.Black, xx + a + 3, yy - 2)
                    g3.DrawString("-", fonttype1, Brushes.Black, xx + a + 3, yy + 8)
                    a = a + 17
                    b = b + 1

                ElseIf Strings.Left(st, 1) = "^" Then
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy)
                    a = a + 12
                    b = b + 1

                ElseIf Strings.Left(st, 1) = "#" Then   '分数
                    st = st.Remove(0, 1) & "  "
                    pos = st.IndexOf("/")
                    bunsi = Strings.Left(st, pos)


                    st = st.Remove(0, pos + 1) & "                   　  "
                    pos = st.IndexOf("#")
                    a2 = Strings.Left(st, pos)

                    st = st.Remove(0, pos) & "                    　 "
                    a = a + 2

                    If bunsi = "0" Then
                        g3.DrawString("0", fonttype1, Brushes.Black, xx + a, yy)
                        a = a + 15
                        b = b + 1

                    Else
                        If a2 = "1" Then
                            g3.DrawString(bunsi, fonttype1, Brushes.Black, xx + a, yy)
                            a = a + bunsi.Length * 15
                            b = b + bunsi.ToString.Length
                        Else

                            If bunsi.ToString.Length < a2.ToString.Length Then

                                shift = (a2.ToString.Length - bunsi.ToString.Length) * 7

                                j = xx + a + 5
                                m = 0
                                k = 0
                                l = 0
                                n = 0
                                o = 0

                                For idx = 0 To bunsi.Length - 1
                                    If bunsi.Substring(idx, 1) = "√" Then
                                        g3.DrawString("√", fonttype1, Brushes.Black, j + shift, yy - 12)
                                        k = j + 15 + 5

                                        j = j + 15 + 2
                                        m = 6
                                        n = 2
                                    ElseIf bunsi.Substring(idx, 1) = "Æ" Then
                                        g3.DrawString("+", fonttype1, Brushes.Black, j + shift, yy - 14)
                                        g3.DrawString("-", fonttype1, Brushes.Black, j + shift, yy - 4)
                                        j = j + 14

                                    ElseIf bunsi.Substring(idx, 1) = "^" Then
                                        g3.DrawString("2", fonttype2, Brushes.Black, j + shift + 4, yy - 12)
                                        j = j + 10

                                    Else
                                        If bunsi.Substring(idx, 1) >= "a" And bunsi.Substring(idx, 1) <= "z" Then
                                            g3.DrawString(bunsi.Substring(idx, 1), fonttype3, Brushes.Black, j + shift, yy - 12 - 5 + 2)
                                        Else
                                            g3.DrawString(bunsi.Substring(idx, 1), fonttype1, Brushes.Black, j + shift, yy - 12)
                                        End If
                                        j = j + 14
                                    End If
                                    If m = 6 Then

                                        If bunsi.Substring(idx, 1) = "+" Or bunsi.Substring(idx, 1) = "-" Then
                                            o = j + 5 - 14
                                        End If
                                    End If
                                Next
                                ' The overline runs from k to o, or to j + 5 when no sign follows
                                ' the root. It is moved right by shift along with the numerator.
                                If m = 6 Then g3.DrawLine(pen1b, k + shift, yy - 11, If(o > 0, o, j + 5) + shift, yy - 11)


                                ' Denominator characters other than lowercase letters, ^ included,
                                ' are drawn as they are in fonttype1, 15 pixels apart.
                                For idx = 0 To a2.Length - 1
                                    If a2.Substring(idx, 1) >= "a" And a2.Substring(idx, 1) <= "z" Then

                                        g3.DrawString(a2.Substring(idx, 1), fonttype3, Brushes.Black, xx + a + 5 + 15 * idx, 23 + yy - 12 - 5 + 2)
                                    Else
                                        g3.DrawString(a2.Substring(idx, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * idx, 23 + yy - 12)
                                    End If
                                Next

                                barLen = a2.ToString.Length * 13 + 5
                                g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + barLen + 13, 25 + yy - 12)
                                a = a + barLen + 7 + 5
                                b = b + a2.ToString.Length + 1

                            Else


                                shift = (bunsi.ToString.Length - a2.ToString.Length) * 7

                                j = xx + a + 5
                                m = 0
                                k = 0
                                l = 0
                                n = 0
                                o = 0

                                For idx = 0 To bunsi.Length - 1
                                    If bunsi.Substring(idx, 1) = "√" Then
                                        g3.DrawString("√", fonttype1, Brushes.Black, j, yy - 12)
                                        k = j + 15 + 5

                                        j = j + 15 + 2
                                        m = 6
                                        n = 2
                                    ElseIf bunsi.Substring(idx, 1) = "Æ" Then
                                        g3.DrawString("+", fonttype1, Brushes.Black, j, yy - 14)
                                        g3.DrawString("-", fonttype1, Brushes.Black, j, yy - 4)
                                        j = j + 14

                                    ElseIf bunsi.Substring(idx, 1) = "^" Then
                                        g3.DrawString("2", fonttype2, Brushes.Black, j + 4, yy - 12)
                                        j = j + 10

                                    Else
                                        If bunsi.Substring(idx, 1) >= "a" And bunsi.Substring(idx, 1) <= "z" Then
                                            g3.DrawString(bunsi.Substring(idx, 1), fonttype3, Brushes.Black, j, yy - 12 - 5 + 2)
                                        Else
                                            g3.DrawString(bunsi.Substring(idx, 1), fonttype1, Brushes.Black, j, yy - 12)
                                        End If
                                        j = j + 14
                                    End If
                                    If m = 6 Then

                                        If bunsi.Substring(idx, 1) = "+" Or bunsi.Substring(idx, 1) = "-" Then
                                            o = j + 5 - 14
                                        End If
                                    End If
                                Next

                                If m = 6 Then
                                    l = j + 5
                                    If l > o And o > 0 Then
                                        g3.DrawLine(pen1b, k, yy - 11, o, yy - 11)
                                    Else
                                        g3.DrawLine(pen1b, k, yy - 11, l, yy - 11)
                                    End If
                                End If
                                For idx = 0 To a2.Length - 1
                                    If a2.Substring(idx, 1) >= "a" And a2.Substring(idx, 1) <= "z" Then

                                        g3.DrawString(a2.Substring(idx, 1), fonttype3, Brushes.Black, xx + a + 5 + shift + n + 15 * idx, 23 + yy - 12 - 5 + 2)
                                    Else
                                        g3.DrawString(a2.Substring(idx, 1), fonttype1, Brushes.Black, xx + a + 5 + shift + n + 15 * idx, 23 + yy - 12)
                                    End If
                                Next

                                barLen = bunsi.ToString.Length * 14 + 5

                                g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + barLen + 7 + m, 25 + yy - 12)

                                a = a + barLen + 7 + 5 + m - 5
                                b = b + bunsi.ToString.Length + 1
                            End If
                        End If

                    End If
                Else
                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + a, yy)

                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        a = a + 14
                        b = b + 1
                    Else
                        If Strings.Left(st, 1) = "°" Then
                            a = a + 12
                        Else
                            a = a + 28
                        End If
                        b = b + 2
                    End If
                End If

            End If

            ' Same wrap and trailing-punctuation rule as gyou2, with the punctuation drawn on g3.
            If b >= su * 2 Or a > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + a, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                d = a
                b = 0
                yy = yy + c
                a = 0
            End If
            st = st.Remove(0, 1)
        Next
        Gr.Dispose()
        Img.Dispose()
    End Sub

    ''' <summary>
    ''' Measures a marked-up string with gyou2's rules without drawing on the sheet. It returns the
    ''' pen offset a at the last comma met. With no comma the function returns 0, VB's default for
    ''' an unassigned Integer result. Example: "ab,c" gives 15 + 15 = 30.
    ''' </summary>
    Public Function GyouItiEnd(xx%, yy%, st$, su%) As Integer
        Dim a%, b%, c%, d%, i%, j%, k%, l%, m%, n%, o%, hh%, pos%, sp%, idx%, shift%, barLen%, rootLen%
        Dim a2$, bunsi$, c3$, tmp1$
        Dim kabusetu As Boolean = False
        ' Bracket markers still draw into this scratch bitmap, which is disposed at the end;
        ' nothing here reaches g or the sheet.
        Dim Img As New Bitmap(50, 100)
        Dim Gr As Graphics = Graphics.FromImage(Img)

        c = 40
        yy = 12 + yy
        a = 0
        b = 0


        For i = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                kabusetu = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                kabusetu = False
            Else

                If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                    If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                        a = a + 22
                    Else
                        a = a + 15
                    End If
                    b = b + 1
                Else
                    If Strings.Left(st, 1) = "," Then
                        ' A comma records the current offset, then adds 14 px and one unit as in
                        ' gyou2. A later comma overwrites the value, and a wrap resets a, so the
                        ' value is relative to the comma's own line.
                        GyouItiEnd = a
                        a = a + 14
                        b = b + 1
                    ElseIf Strings.Left(st, 1) = "$" Then
                        st = st.Remove(0, 1) & "   "
                        pos = st.IndexOf("$")
                        a2 = Strings.Left(st, pos)
                        tmp1 = ""
                        For sp = 1 To a2.Length + 2
                            tmp1 = tmp1 & " "
                        Next
                        st = st.Remove(0, pos) & tmp1
                        a = a + a2.Length * 32
                        b = b + a2.Length
                    ElseIf Strings.Left(st, 1) = "Ò" Then
                        a = a + 12
                        b = b + 1
                    ElseIf Strings.Left(st, 1) = "Ó" Then
                        a = a + 12
                        b = b + 1
                    ElseIf Strings.Left(st, 1) = "~" Then
                        a = a + 12
                        b = b + 1
                    ElseIf Strings.Left(st, 1) = "¡" Then
                        a = a + 12
                        b = b + 1
                    ElseIf Strings.Left(st, 1) = "Í" Then
                        Gr.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                        Gr.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                        a = a + 11
                        b = b + 1

                    ElseIf Strings.Left(st, 1) = "Ì" Then
                        Gr.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                        Gr.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                        a = a + 14 - 5 + 3
                        b = b + 1
                        'WOWrogalizumu{}
                    ElseIf Strings.Left(st, 1) = "Ú" Then
                        Gr.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                        Gr.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                        a = a + 11
                        b = b + 1

                    ElseIf Strings.Left(st, 1) = "Ù" Then
                        Gr.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                        Gr.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                        a = a + 14 - 5 + 3
                        b = b + 1
                    ElseIf Strings.Left(st, 1) = "&" Then
                        st = st.Remove(0, 1) & "   "
                        pos = st.IndexOf("&")
                        a2 = Strings.Left(st, pos)
                        tmp1 = ""
                        For sp = 1 To a2.Length + 2
                            tmp1 = tmp1 & " "
                        Next
                        st = st.Remove(0, pos) & tmp1
                        a = a + 19
                        b = b + 1
                        c3 = a2
                        For o = 1 To a2.Length
                            If Strings.Left(c3, 1) >= "a" And Strings.Left(c3, i) < "{" Then
                                If Strings.Left(c3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                    a = a + 18
                                Else
                                    a = a + 18
                                End If
                                b = b + 1
                            Else

                                If Strings.Left(c3, 1) = "^" Then
                                    a = a + 10
                                    b = b + 1
                                ElseIf Strings.Left(c3, 1) >= "'" And Strings.Left(c3, 1) < ":" Then

                                    a = a + 15
                                    b = b + 1
                                Else
                                    a = a + 23
                                    b = b + 1
                                End If
                            End If
                            c3 = c3.Remove(0, 1)
                        Next
                        'WOW logarizumu
                    ElseIf Strings.Left(st, 1) = "@" Then
                        st = st.Remove(0, 1) & "   "
                        pos = st.IndexOf("@")
                        a2 = Strings.Left(st, pos)
                        tmp1 = ""
                        For sp = 1 To a2.Length + 2
                            tmp1 = tmp1 & " "
                        Next
                        st = st.Remove(0, pos) & tmp1
                        a = a + a2.Length * 16
                        b = b + a2.Length

                    ElseIf Strings.Left(st, 1) = "¢" Then
                        st = st.Remove(0, 1) & "   "
                        pos = st.IndexOf("¢")
                        a2 = Strings.Left(st, pos)
                        tmp1 = ""
                        For sp = 1 To a2.Length + 2
                            tmp1 = tmp1 & " "
                        Next
                        st = st.Remove(0, pos) & tmp1
                        a = a + a2.Length * 16
                        b = b + a2.Length

                    ElseIf Strings.Left(st, 1) = "Æ" Then
                        a = a + 17
                        b = b + 1
                    ElseIf Strings.Left(st, 1) = "^" Then
                        a = a + 12
                        b = b + 1
                    ElseIf Strings.Left(st, 1) = "#" Then   '分数
                        st = st.Remove(0, 1) & "  "
                        pos = st.IndexOf("/")
                        bunsi = Strings.Left(st, pos)


                        st = st.Remove(0, pos + 1) & "                   　  "
                        pos = st.IndexOf("#")
                        a2 = Strings.Left(st, pos)

                        st = st.Remove(0, pos) & "                    　 "
                        a = a + 2

                        ' Fraction widths follow gyou2: 15 for a 0 numerator, and 15 per character
                        ' over a denominator of 1. Otherwise the barLen formulas of the two
                        ' stacked cases apply. Of the values computed on the way, only m changes
                        ' a, adding 6 in the longer-numerator case.
                        If bunsi = "0" Then
                            a = a + 15
                            b = b + 1
                        Else
                            If a2 = "1" Then
                                a = a + bunsi.Length * 15
                                b = b + bunsi.ToString.Length
                            Else
                                If bunsi.ToString.Length < a2.ToString.Length Then
                                    shift = (a2.ToString.Length - bunsi.ToString.Length) * 7

                                    j = xx + a + 5
                                    m = 0
                                    k = 0
                                    l = 0
                                    n = 0
                                    o = 0

                                    For idx = 0 To bunsi.Length - 1
                                        If bunsi.Substring(idx, 1) = "√" Then
                                            k = j + 15 + 5

                                            j = j + 15 + 2
                                            m = 6
                                            n = 2
                                            hh = j
                                            rootLen = bunsi.Length - bunsi.IndexOf("√")


                                        ElseIf bunsi.Substring(idx, 1) = "Æ" Then
                                            j = j + 14

                                        ElseIf bunsi.Substring(idx, 1) = "^" Then
                                            j = j + 10
                                        Else
                                            j = j + 14
                                        End If

                                        If m = 6 Then

                                            If bunsi.Substring(idx, 1) = "+" Or bunsi.Substring(idx, 1) = "-" Then
                                                o = j + 5 - 14
                                            End If
                                        End If
                                    Next

                                    For idx = 0 To a2.Length - 1
                                        If a2.Substring(idx, 1) >= "a" And a2.Substring(idx, 1) <= "z" Then
                                        Else

                                            If a2.Substring(idx, 1) = "^" Then

                                            Else

                                                If a2.Substring(idx, 1) = "ß" Then    'YのベクトルでßHyphen4
                                                    kabusetu = True
                                                Else
                                                    If a2.Substring(idx, 1) = "á" Then    'YのベクトルでßHyphen4
                                                        kabusetu = True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next

                                    barLen = a2.ToString.Length * 13 + 5

                                    a = a + barLen + 7 + 5
                                    b = b + a2.ToString.Length + 1
                                Else
                                    shift = (bunsi.ToString.Length - a2.ToString.Length) * 7
                                    j = xx + a + 5
                                    m = 0
                                    k = 0
                                    l = 0
                                    n = 0
                                    o = 0

                                    For idx = 0 To bunsi.Length - 1
                                        If bunsi.Substring(idx, 1) = "√" Then
                                            k = j + 15 + 5

                                            j = j + 15 + 2
                                            m = 6
                                            n = 2

                                        ElseIf bunsi.Substring(idx, 1) = "Æ" Then
                                            j = j + 14

                                        ElseIf bunsi.Substring(idx, 1) = "^" Then
                                            j = j + 10
                                        Else
                                            j = j + 14
                                        End If
                                        If m = 6 Then

                                            If bunsi.Substring(idx, 1) = "+" Or bunsi.Substring(idx, 1) = "-" Then
                                                o = j + 5 - 14
                                            End If
                                        End If
                                    Next

                                    If m = 6 Then
                                        l = j + 5
                                    End If


                                    For idx = 0 To a2.Length - 1
                                        If a2.Substring(idx, 1) >= "a" And a2.Substring(idx, 1) <= "z" Then
                                        Else
                                            If a2.Substring(idx, 1) = "^" Then
                                            Else
                                                If a2.Substring(idx, 1) = "ß" Then    'YのベクトルでßHyphen4
                                                    kabusetu = True
                                                Else
                                                    If a2.Substring(idx, 1) = "á" Then    'YのベクトルでßHyphen4
                                                        kabusetu = True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                    barLen = bunsi.ToString.Length * 14 + 5
                                    a = a + barLen + 7 + 5 + m - 5
                                    b = b + bunsi.ToString.Length + 1
                                End If
                            End If
                        End If
                    Else
                        If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                            a = a + 14
                            b = b + 1
                        Else
                            If Strings.Left(st, 1) = "°" Then
                                a = a + 12
                            Else
                                a = a + 28
                            End If
                            b = b + 2
                        End If
                    End If
                End If
            End If

            ' The wrap mirrors gyou2, including the lookahead that swallows a full stop or comma
            ' after the last character of a line. A comma swallowed this way is skipped and does
            ' not set the result.
            If b >= su * 2 Or a > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                d = a
                b = 0
                yy = yy + c
                a = 0
            End If

            st = st.Remove(0, 1)
        Next

        Gr.Dispose()
        Img.Dispose()
    End Function
    ''' <summary>
    ''' Builds the sheet when the form opens. It chooses fonts, copies question data from Form111,
    ''' and draws questions 1 to 19 in three columns before showing the result.
    ''' </summary>
    Private Sub Form113_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim a2$, a$, st$
        Dim f%, p%, hh%
        Dim i As Integer

        ' RadioButton1 on Form111 selects the bold font set; otherwise the regular set is used.
        ' This runs first because every gyou2 call below reads these fields.
        If Form111.RadioButton1.Checked = True Then
            fonttype1 = fntb
            fonttype2 = fnttb
            fonttype3 = fntccb
            fonttype4 = fntTaitol2
        Else
            fonttype1 = fnt
            fonttype2 = fntt
            fonttype3 = fntcc
            fonttype4 = fntTaitol1
        End If

        ' Slots 0 to 19 are copied; the layout below draws slots 1 to 19.
        For i = 0 To 19
            mondai(i) = Form111.mondai(i)
            moniti(i) = Form111.moniti(i)
            monstkota0(i) = Form111.monstkota0(i)
            monstkota1(i) = Form111.monstkota1(i)
            monstkota2(i) = Form111.monstkota2(i)
            monkotas(i) = Form111.monkotas(i)
        Next

        ' Paint the sheet white first. A new bitmap starts transparent, and every later glyph is
        ' drawn over this background.
        g.FillRectangle(System.Drawing.Brushes.White, 0, 0, 1310, 1940)

        p = 0
        hh = 0

        ' First column: questions 1 to 7 at x offset hh = 0, each in a 200-pixel row whose top is
        ' 200 * (i - 1) + p. Question 1 therefore starts at y 0 and question 7 at y 1200.
        For i = 1 To 7
            st = mondai(i)
            ' mondai(i) holds two parts separated by a backslash: the first is drawn on the row's
            ' top line and the second 55 pixels lower. An entry without a backslash gives f = -1,
            ' and Substring(0, -1) throws.
            f = st.IndexOf("\")
            a = st.Substring(0, f)
            a2 = st.Substring(f + 1)
            ' Single-digit numbers get a leading space so " 1. " and "10. " take the same width.
            ' The label uses su = 30, far above its length, so it stays on one line.
            If i.ToString.Length = 1 Then
                gyou2(0, 200 * (i - 1) + p, " " & i.ToString & ". ", 30)
            Else
                gyou2(0, 200 * (i - 1) + p, i.ToString & ". ", 30)
            End If
            ' The stretched brace sits at x 70 + hh, between the number label and the text that
            ' starts 16 pixels further right.
            gkakko(70 + hh, 200 * (i - 1) + p + 10, 150)
            gyou2(70 + 16 + hh, 200 * (i - 1) + p, a, 20)
            gyou2(70 + 16 + hh, 200 * (i - 1) + p + 55, a2, 20)
            ' The explanation starts 30 pixels further in and 120 pixels down, with each backslash
            ' turned into a comma before rendering.
            gyou2(70 + 16 + hh + 30, 200 * (i - 1) + p + 120, monkotas(i).Replace("\", ","), 20)

        Next

        ' Second column: p = -1400 cancels 200 * 7, so question 8 starts back at y 0, and hh = 430
        ' shifts everything right.
        p = -1400
        hh = 430
        For i = 8 To 14
            st = mondai(i)
            f = st.IndexOf("\")
            a = st.Substring(0, f)
            a2 = st.Substring(f + 1)
            If i.ToString.Length = 1 Then
                gyou2(0 + hh, 200 * (i - 1) + p, " " & i.ToString & ". ", 30)
            Else
                gyou2(0 + hh, 200 * (i - 1) + p, i.ToString & ". ", 30)
            End If
            gkakko(70 + hh, 200 * (i - 1) + p + 10, 150)
            gyou2(70 + 16 + hh, 200 * (i - 1) + p, a, 20)
            gyou2(70 + 16 + hh, 200 * (i - 1) + p + 55, a2, 20)
            gyou2(70 + 16 + hh + 30, 200 * (i - 1) + p + 120, monkotas(i).Replace("\", ","), 20)

        Next

        ' Third column: p = -2800 cancels 200 * 14, so question 15 starts at y 0, with hh = 860.
        ' Only five questions, 15 to 19, go here.
        p = -2800
        hh = 860
        For i = 15 To 19
            st = mondai(i)
            f = st.IndexOf("\")
            a = st.Substring(0, f)
            a2 = st.Substring(f + 1)
            If i.ToString.Length = 1 Then
                gyou2(0 + hh, 200 * (i - 1) + p, " " & i.ToString & ". ", 30)
            Else
                gyou2(0 + hh, 200 * (i - 1) + p, i.ToString & ". ", 30)
            End If
            gkakko(70 + hh, 200 * (i - 1) + p + 10, 150)
            gyou2(70 + 16 + hh, 200 * (i - 1) + p, a, 20)
            gyou2(70 + 16 + hh, 200 * (i - 1) + p + 55, a2, 20)
            gyou2(70 + 16 + hh + 30, 200 * (i - 1) + p + 120, monkotas(i).Replace("\", ","), 20)

        Next

        'ここまでが問題作成の部分です。
        'あとは．．．
        'ピクチャーボックスに描くだけ
        PictureBox1.Image = img
    End Sub


    ''' <summary>
    ''' Asks in a Yes/No box whether to copy the sheet, then puts PictureBox1.Image on the
    ''' clipboard.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        Dim r As DialogResult

        r = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        If r = DialogResult.Yes Then
            With PictureBox1
                'クリップボードにコピー
                If .Image IsNot Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub
End Class
