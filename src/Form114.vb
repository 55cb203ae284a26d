Option Strict Off
Imports System.Drawing.Printing


''' <summary>
''' Lays out one page of problems and their answers. Load copies the problem arrays from Form111 and
''' paints a white 1310×1940 page into img through g. It then draws the question sheet in the upper
''' part and the answer sheet lower down, calling gyou2 for every text run, gkakko for braces and
''' GyouIti to line up = signs, and finally shows img in PictureBox1. Button1 prints that image
''' scaled to the page margins, and clicking the picture copies it to the clipboard. fonttype1 to
''' fonttype4 must be set before any gyou2 call, because gyou2 reads them on every character.
''' </summary>
Public Class Form114

    Dim memoryImage As Bitmap

    Public canvas As Bitmap = New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' This is the page bitmap, the same size as PictureBox1, so it shows at 1:1. The question
    ''' sheet is at the top and the answer sheet from y = 1040.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(1310, 1940)
    ''' <summary>
    ''' g is bound to img for the life of the form. gyou2, gkakko and Load all draw through it, so
    ''' everything they draw lands on the page image that PictureBox1 displays and Button1 prints.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)

    Dim img2 As Bitmap = New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Drawing target of kakko and gyou23.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(300, 600)
    ''' <summary>
    ''' Anything drawn through g3 outside img3's 300×600 area is clipped, so parts of a gyou23 or
    ''' kakko run that fall right of x = 300 or below y = 600 leave no mark.
    ''' </summary>
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' The fonts are created once per form and chosen per use. Load copies either the regular or
    ''' the bold members into fonttype1 to fonttype4. fnt, fnti, fntt and fntcc are also used
    ''' directly in a few places, so those parts keep one weight whichever set is picked.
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
    ''' pen1b, one pixel wide, draws every fraction bar, root bar, arc, rule and box that this form
    ''' puts on a bitmap.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)

    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New System.Random

    ''' <summary>
    ''' 121 slots (0 to 120), filled from Form111 in Load. Slot 0 is replaced by the section
    ''' heading, 1 to 4 are calculation problems, and 5 and 6 are simultaneous equations. moniti
    ''' holds each problem's type code.
    ''' </summary>
    Public moniti(120) As Integer
    ''' <summary>
    ''' monkotas holds each problem's answer. A type 4 answer is drawn whole, 60 px under its first
    ''' part. For types 5 to 9 it holds two values split at a backslash, which are drawn joined by a
    ''' comma, and a missing backslash makes the Substring call throw.
    ''' </summary>
    Public monkotas(120) As String
    ''' <summary>
    ''' mondai holds the problem text: one line for type 1, three backslash-separated parts for type
    ''' 4, and two equations separated by one backslash for slots 5 and 6.
    ''' </summary>
    Public mondai(120) As String
    Public monstkota(120) As String
    ''' <summary>
    ''' monstkota0 to monstkota2 hold the worked steps. For type 1 each is one line that the answer
    ''' sheet prefixes with = and skips when empty. For types 5 to 9 some of them pack several lines
    ''' separated by backslashes, and how many depends on the type.
    ''' </summary>
    Public monstkota0(120) As String
    Public monstkota1(120) As String
    Public monstkota2(120) As String

    Public monnum As Integer

    ''' <summary>
    ''' Set in Load from the regular or the bold set: 1 is body text, 2 small exponents, 3 italic
    ''' letters and 4 the title.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Returns the width in Shift_JIS bytes: 1 for ASCII and half-width kana, 2 for full-width
    ''' characters. The layout code uses it to tell narrow characters from wide ones.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' For a one-character string the result decides the advance in gyou2. LenB("x") = 1 gives
        ' 14 px and one column, and LenB("＋") = 2 gives 28 px and two columns. A longer string
        ' returns the sum over its characters.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the whole string when iLength exceeds its length, instead of throwing.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' sRight("abcde", 2) takes Substring(3) and returns "de". An iLength of 0 returns an empty
        ' string. A negative one passes the test, and Substring then throws because the start lies
        ' past the end.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        End If
        Return stTarget
    End Function

    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' sLeft("abcde", 3) returns "abc", and sLeft("ab", 5) returns "ab" unchanged. A negative
        ' iLength passes the test, and Substring(0, iLength) throws.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        End If
        Return stTarget
    End Function

    ''' <summary>
    ''' The printer is chosen first, then the page setup; cancelling either dialog prints nothing.
    ''' Margins are set to 150 hundredths of an inch (1.5 in) before the setup dialog opens, so they
    ''' appear as its starting values.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' A new PrintDocument is made on each click and wired to pd_PrintPage, so every print run
        ' starts from the default printer settings rather than those of an earlier run.
        Dim pd As New PrintDocument

        '印刷ページに描画を行うイベントハンドラを追加
        AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage

        Dim dlg As New PrintDialog()
        ' Giving the dialog pd lets the printer the user picks go straight into
        ' pd.PrinterSettings, which Print then uses.
        dlg.Document = pd


        Dim setupdlg As New PageSetupDialog()
        ' Setting Document makes PageSettings refer to pd's DefaultPageSettings, so the margins
        ' set on the next lines become pd's own margins. Before this assignment PageSettings is
        ' Nothing, so the margin lines must stay after it.
        setupdlg.Document = pd
        setupdlg.PageSettings.Margins.Top = 150
        setupdlg.PageSettings.Margins.Bottom = 150
        setupdlg.PageSettings.Margins.Right = 150
        setupdlg.PageSettings.Margins.Left = 150

        If dlg.ShowDialog() <> DialogResult.OK Then
            Return
        End If
        If setupdlg.ShowDialog() <> DialogResult.OK Then
            Return
        End If
        ' Print raises PrintPage through the handler added above, on the printer picked in dlg and
        ' with the margins from setupdlg.
        pd.Print()
    End Sub

    ''' <summary>
    ''' The page image is scaled to fit the margin rectangle, keeping its proportions. Load always
    ''' assigns PictureBox1.Image, so there is an image to draw.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' MarginBounds is the page minus the margins, in hundredths of an inch. With 150 on each
        ' side, a page 827 units wide leaves a margin area 527 units wide.
        Dim r As Rectangle = e.MarginBounds  'カスタムのものを使う
        Dim pimg As Image = PictureBox1.Image
        ' VB's / operator returns Double even for integer widths, so the ratios are not truncated.
        ' Example: a 527×869 margin area gives min(527/1310, 869/1940) = min(0.402, 0.448) =
        ' 0.402, so the width limits the scale. A margin area larger than the image gives a scale
        ' above 1, and the image is enlarged.
        Dim scale As Double = Math.Min(r.Width / pimg.Width, r.Height / pimg.Height)
        ' The rectangle keeps the margin corner as its top-left and changes only the size. With
        ' scale 0.402, the 1310×1940 image becomes 527×780, and the spare height stays at the
        ' bottom.
        r = New Rectangle(r.X, r.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        e.Graphics.DrawImage(PictureBox1.Image, r)
        ' Each print job is one sheet.
        e.HasMorePages = False

    End Sub

    ''' <summary>
    ''' Draws a { brace onto g3, stretching the 30×60 tile to bai px tall. The tile is white, so it
    ''' erases whatever lies under it.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        ' The brace is drawn into a small tile first so it can be stretched vertically. DrawImage
        ' with height bai scales the tile to that height while keeping it 30 px wide.
        Dim img As Bitmap = New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' With bai = 150 the tile is stretched 2.5 times. It is placed 10 px left of and 13 px
        ' above (xx, yy), so kakko(70, 100, 150) covers x 60 to 90 and y 87 to 237.
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        ' The tile's Graphics and Bitmap are released once DrawImage has copied the pixels, so no
        ' per-call GDI+ objects outlive the call.
        g.Dispose()
        img.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the same brace onto the page bitmap. Me.g is needed because the local g hides the
    ''' field.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img As Bitmap = New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Load calls gkakko(70, y + 10, 150) for an equation pair whose first line starts at y.
        ' The tile then spans y - 3 to y + 147, and the stretched brace reaches past the second
        ' equation at y + 55.
        Me.g.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()
    End Sub

    ''' <summary>
    ''' Draws st onto the page through g from (xx, yy), reading marker characters as layout commands
    ''' and wrapping by su. Each pass consumes the first character of st. $…$, &amp;…&amp;, @…@, ¢…¢
    ''' and #…/…# runs are consumed in a single pass.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' bbb receives the index of the closing delimiter inside each run.
        Dim bbb As Integer
        ' The 50×100 tile and its Graphics are reused for every bracket in this call and released
        ' at the end of the method.
        Dim img1 As Bitmap = New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)

        ' shyouhi is local, so every call starts with denominator characters on their normal line.
        ' Only Þ in st, or ß and á inside a denominator, switch it on.
        Dim shyouhi As Boolean
        Dim ren As Integer
        shyouhi = False
        ren = 40
        ' Callers pass the top of the line. Raised exponents are drawn 12 px above this adjusted
        ' yy.
        yy = 12 + yy

        ' ls is the x offset in px from xx, and lb is the number of columns on the current line.
        ' Every token adds to both, and the wrap test at the end of each pass resets them.
        Dim ls As Integer
        Dim lb As Integer
        ls = 0
        lb = 0


        Dim l As Integer
        ' st must not be Nothing, since st.Length would throw. An empty st makes no passes and
        ' draws nothing.
        l = st.Length
        ' ls2 carries the absolute x while a numerator is drawn character by character.
        Dim ls2 As Integer
        Dim lb2 As Integer
        ' The pass count is fixed at the original length, even though a token may consume several
        ' characters in one pass. The padding each token appends supplies the extra passes, and
        ' those passes only draw spaces.
        For i = 1 To l
            ' Þ and Ý draw nothing and only switch shyouhi, which drops plain denominator
            ' characters of a later fraction by 4 px. The state carries over from fraction to
            ' fraction until Ý.
            If Strings.Left(st, 1) = "Þ" Then
                shyouhi = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                shyouhi = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                ' Letters are drawn in fonttype3, 4 px above the body line. For "ab" the two
                ' letters advance 15 px each, so ls becomes 30 and lb 2.
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + ls, yy - 6 + 2)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    ' m and w get 22 px instead of 15, so "mx" advances 37 px in all.
                    ls = ls + 22
                Else
                    ls = ls + 15
                End If

                lb = lb + 1

            ElseIf Strings.Left(st, 1) = "$" Then
                ' A $ run is handled in one pass: the opening $ is dropped, the text up to the
                ' next $ becomes st3, and the closing $ is left at the front for the Remove at the
                ' end of the loop. The appended spaces (three here, then st3.Length + 2) keep st
                ' longer than the passes still to come, so that final Remove never meets an empty
                ' string. Without a closing $, IndexOf returns -1 and Strings.Left throws.
                st = st.Remove(0, 1) + "   "
                bbb = st.IndexOf("$")   '$ はどこですか
                Dim st3 As String = Strings.Left(st, bbb)
                Dim st4 As String = ""
                For a = 1 To st3.Length + 2
                    st4 &= " "
                Next
                st = st.Remove(0, bbb) + st4
                ' The run is drawn in a single call in fnti, italic whichever font set is chosen,
                ' and advances a fixed 32 px per character. $ab$ therefore moves ls by 64 px and
                ' lb by 2.
                g.DrawString(st3, fnti, Brushes.Black, xx + ls + 3, yy)
                ls = ls + st3.Length * 32
                lb = lb + st3.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó are exponents raised 12 px. ~, ¡ and ^ draw a small 3, 4 or 2 on the
                ' body line instead.
                g.DrawString("2", fonttype2, Brushes.Black, xx + ls + 3, yy - 12)
                ls = ls + 12
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + ls + 3, yy - 12)
                ls = ls + 12
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + ls + 3, yy)
                ls = ls + 12
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + ls + 3, yy)
                ls = ls + 12
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Brackets are drawn into the 50×100 tile and stretched to 50×200, twice the
                ' normal height, so they can enclose a stacked fraction. The tile is filled with
                ' white first, so it erases anything already drawn in that area. Text below or to
                ' the right of a bracket must therefore be drawn after it.
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ' The glyph is drawn at x -7 in the tile, so it sits at the tile's left edge. The
                ' tile goes at yy - 12, the caller's y before the 12 px shift, and covers x from
                ' ls+5 to ls+55, although the bracket advances only 11 px.
                g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img1, xx + ls + 5, yy - 12, 50, 200)
                ls = ls + 11

                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                ' The closing glyph is drawn at -4 and the tile placed at ls+3, 2 px further left
                ' than for an opening bracket.
                g.DrawImage(img1, xx + ls + 3, yy - 12, 50, 200)

                ' A closing bracket advances 14 - 5 + 3 = 12 px.
                ls = ls + 14 - 5 + 3
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ' { and } reuse the bracket tile with the same offsets and advances as ( and ).
                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img1, xx + ls + 5, yy - 12, 50, 200)

                ls = ls + 11
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img1, xx + ls + 3, yy - 12, 50, 200)

                ls = ls + 14 - 5 + 3

                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' A & run is the content of a root sign. As with $, the delimiters are consumed
                ' here, and the text between them becomes st3.
                st = st.Remove(0, 1) + "   "
                bbb = st.IndexOf("&")
                Dim st3 As String = Strings.Left(st, bbb)
                Dim st4 As String = ""
                For a = 1 To st3.Length + 2
                    st4 &= " "
                Next
                st = st.Remove(0, bbb) + st4
                ' The √ sign is drawn in fnt, so it stays regular weight even with the bold
                ' option.
                g.DrawString("√", fnt, Brushes.Black, xx + ls + 3, yy)
                ' The root sign itself advances 19 px and one column before its contents are laid
                ' out.
                ls = ls + 19
                lb = lb + 1
                Dim st5 As String
                st5 = st3

                For j = 1 To st3.Length
                    ' Inside a root, letters step 18 px and the small 2 for ^ steps 10 px.
                    ' Characters from ' to 9 step 15 px; under binary comparison that range holds
                    ' the digits and signs such as + and -. Anything else steps 23 px, and each
                    ' character adds one column.
                    If Strings.Left(st5, 1) >= "a" And Strings.Left(st5, i) < "{" Then
                        g.DrawString(Strings.Left(st5, 1), fonttype3, Brushes.Black, xx + ls, yy - 6 + 3)

                        If Strings.Left(st5, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            ls = ls + 18
                        Else
                            ls = ls + 18
                        End If

                        lb = lb + 1
                    ElseIf Strings.Left(st5, 1) = "^" Then
                        ' The small 2 uses fntt, which stays regular weight even with the bold
                        ' option.
                        g.DrawString("2", fntt, Brushes.Black, xx + ls, yy)
                        ls = ls + 10
                        lb = lb + 1
                    ElseIf Strings.Left(st5, 1) >= "'" And Strings.Left(st5, 1) < ":" Then
                        g.DrawString(Strings.Left(st5, 1), fonttype1, Brushes.Black, xx + ls, yy - 6 + 7)
                        ls = ls + 15
                        lb = lb + 1
                    Else

                        g.DrawString(Strings.Left(st5, 1), fonttype1, Brushes.Black, xx + ls, yy - 6 + 7)
                        ls = ls + 23

                        lb = lb + 1
                    End If
                    ' st5 loses its first character on each pass, and the loop runs st3.Length
                    ' times, so each character under the root is handled once.
                    st5 = st5.Remove(0, 1)
                Next

                ' The bar length assumes 16 px per character under the root. For content 12 (30 px
                ' of advance) the bar runs from ls-22 to ls+5.
                g.DrawLine(pen1b, xx + ls - st3.Length * 16 + 10, yy + 1, xx + ls + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                bbb = st.IndexOf("@")   '@はどこですか
                Dim st3 As String = Strings.Left(st, bbb)
                Dim st4 As String = ""
                For a = 1 To st3.Length + 2
                    st4 &= " "
                Next
                st = st.Remove(0, bbb) + st4

                ' An @ run is drawn as one string, and its advance assumes 16 px per character.
                g.DrawString(st3, fonttype1, Brushes.Black, xx + ls + 3, yy)
                ls = ls + st3.Length * 16
                lb = lb + st3.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                bbb = st.IndexOf("¢")    '¢はどこですか
                Dim st3 As String = Strings.Left(st, bbb)
                Dim st4 As String = ""
                For a = 1 To st3.Length + 2
                    st4 &= " "
                Next
                st = st.Remove(0, bbb) + st4

                ' The text is drawn first and the arc then over it, with the arc's left edge at
                ' ls+8, 5 px right of where the text starts.
                g.DrawString(st3, fonttype1, Brushes.Black, xx + ls + 3, yy)

                ' The arc is the top half of an ellipse 10 px tall: 185° sweeping 170°, with GDI+
                ' angles running clockwise from the x axis. It is 24 px wide over two characters
                ' and 36 px otherwise.
                If st3.Length = 2 Then
                    g.DrawArc(pen1b, xx + ls + 8, yy - 2, 2 * 12, 2 * 5, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + ls + 8, yy - 2, 3 * 12, 2 * 5, 185, 170)
                End If
                ' Two characters advance 32 px, so the 24 px arc starting 8 px in ends exactly at
                ' the new ls. Three characters advance 48 px under an arc that ends at ls+44.
                ls = ls + st3.Length * 16
                lb = lb + st3.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then

                ' Draws + over -, 10 px apart.
                g.DrawString("+", fonttype1, Brushes.Black, xx + ls + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + ls + 3, yy + 8)
                ' The stacked +/- sign advances 17 px and counts one column.
                ls = ls + 17
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + ls + 3, yy)
                ls = ls + 12
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + ls + 3, yy - 12)
                ls = ls + 12
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + ls + 3, yy - 12)
                ls = ls + 12
                lb = lb + 1


            ElseIf Strings.Left(st, 1) = "#" Then

                ' A fraction is written #numerator/denominator#. The / and the closing # must both
                ' be present, or Strings.Left gets -1 and throws. About 46 padding characters are
                ' added in total, which covers a numerator and denominator of up to 44 characters
                ' together.
                st = st.Remove(0, 1) + "  "
                bbb = st.IndexOf("/")  '分数'
                Dim fn0 As String
                fn0 = Strings.Left(st, bbb)


                st = st.Remove(0, bbb + 1) + "                   　  "
                bbb = st.IndexOf("#")  '分数'
                Dim fn As String
                fn = Strings.Left(st, bbb)

                st = st.Remove(0, bbb) + "                    　 "
                ' Every fraction form starts 2 px after the preceding text.
                ls = ls + 2
                ' A numerator of 0 prints just 0, and a denominator of 1 prints the numerator
                ' inline. Only other fractions are stacked.
                If fn0 = "0" Then
                    ' A numerator of exactly "0" prints a single 0 and ignores the denominator, so
                    ' #0/5# draws 0 and advances 15 px.
                    g.DrawString("0", fonttype1, Brushes.Black, xx + ls, yy)
                    ls = ls + 15
                    lb = lb + 1
                ElseIf fn = "1" Then
                    ' #3/1# prints 3 inline at the body line and advances 15 px per numerator
                    ' character.
                    g.DrawString(fn0, fonttype1, Brushes.Black, xx + ls, yy)
                    ls = ls + fn0.Length * 15
                    lb = lb + fn0.ToString.Length

                Else


                    ' A stacked fraction puts the numerator at yy-12, the denominator at yy+11 and
                    ' the bar at yy+13. This branch handles a numerator shorter than its
                    ' denominator. rs moves the numerator right 7 px per missing character, so 1
                    ' over 12 gives rs = 7.
                    If fn0.ToString.Length < fn.ToString.Length Then
                        Dim rs, rb As Integer
                        rs = (fn.ToString.Length - fn0.ToString.Length) * 7
                        ' ls2 starts at x0 = xx + ls + 5, the left end of the fraction bar, and rs
                        ' is added to every numerator x in this branch.
                        ls2 = xx + ls + 5

                        Dim shu, rei As Integer
                        Dim shu1 As Integer
                        shu = 0
                        rei = 0
                        shu1 = 0
                        Dim cls1 As Integer
                        Dim cls1a As Integer
                        Dim cls2 As Integer
                        Dim ls9 As Integer
                        cls1 = 0
                        cls1a = 0
                        cls2 = 0
                        ls9 = 0
                        ' The numerator pitch is 14 px, 17 after √ and 10 for ^. shu = 6 records
                        ' that a root appeared, and shu1 then keeps the x just before the last +
                        ' or - after it.
                        For a = 0 To fn0.Length - 1
                            If fn0.Substring(a, 1) = "√" Then
                                ' A root in the numerator advances 17 px. rei records where a bar
                                ' after it would start, cls1 the x just after the sign, and cls2
                                ' the number of characters from the root to the end of the
                                ' numerator; for "2√3", cls2 is 2.
                                g.DrawString("√", fonttype1, Brushes.Black, ls2 + rs, yy - 12)
                                rei = ls2 + 15 + 5
                                ls2 = ls2 + 15 + 2
                                shu = 6
                                ls9 = 2

                                cls1 = ls2
                                cls2 = fn0.Length - fn0.IndexOf("√")
                            ElseIf fn0.Substring(a, 1) = "Æ" Then

                                g.DrawString("+", fonttype1, Brushes.Black, ls2 + rs, yy - 12 - 2)
                                g.DrawString("-", fonttype1, Brushes.Black, ls2 + rs, yy - 12 + 8)
                                ls2 = ls2 + 14
                            ElseIf fn0.Substring(a, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, ls2 + rs + 4, yy - 12)
                                ls2 = ls2 + 10
                            Else
                                ' Numerator letters are italic and sit at yy - 15, 3 px higher
                                ' than digits.
                                If fn0.Substring(a, 1) >= "a" And fn0.Substring(a, 1) <= "z" Then
                                    g.DrawString(fn0.Substring(a, 1), fonttype3, Brushes.Black, ls2 + rs, 0 + yy - 12 + 0 - 5 + 2)
                                Else
                                    g.DrawString(fn0.Substring(a, 1), fonttype1, Brushes.Black, ls2 + rs, yy - 12)
                                End If
                                ' Plain numerator characters step 14 px, 1 px less than the
                                ' denominator pitch.
                                ls2 = ls2 + 14
                            End If
                            If shu = 6 Then
                                If fn0.Substring(a, 1) = "+" Or fn0.Substring(a, 1) = "-" Then
                                    shu1 = ls2 + 5 - 14
                                End If
                            End If
                        Next a
                        ' The bar starts at cls1 + rs. Example: numerator √3 over a
                        ' three-character denominator, with x0 = xx + ls + 5. Then rs = 7, cls1 =
                        ' x0 + 17 and cls2 = 2, and no sign follows, so the bar runs from x0 + 24
                        ' to x0 + 17 + 7 + 30 - 7 = x0 + 47.
                        If fn0.IndexOf("√") >= 0 Then

                            g.DrawLine(pen1b, cls1 + rs, yy - 12 + 1, If(shu1 > 0, shu1 + rs, cls1 + rs + 15 * cls2 - 7), yy - 12 + 1)
                        End If


                        ' Denominator characters sit at a fixed 15 px pitch. ß and á draw a root
                        ' with a 10 px or 25 px bar and set shyouhi, so the plain characters that
                        ' follow drop 4 px under that bar.
                        For a = 0 To fn.Length - 1

                            ' Denominator letters sit at yy + 8, 3 px above plain characters at yy
                            ' + 11, which lie just under the bar at yy + 13.
                            If fn.Substring(a, 1) >= "a" And fn.Substring(a, 1) <= "z" Then
                                g.DrawString(fn.Substring(a, 1), fonttype3, Brushes.Black, xx + ls + 5 + 15 * a, 0 + 23 + yy - 12 - 5 + 2)
                            ElseIf fn.Substring(a, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + ls + 5 + 15 * a, 0 + 23 + yy - 12 + 2)
                            ElseIf fn.Substring(a, 1) = "ß" Then
                                ' The root sign is lowered 4 px to yy + 15. Its bar, at yy + 16,
                                ' starts 25 px right of the sign's left edge.
                                g.DrawString("√", fonttype1, Brushes.Black, xx + ls + 5 + 15 * a, 0 + 23 + yy - 12 + 4)
                                shyouhi = True
                                g.DrawLine(pen1b, xx + ls + 15 + 15 * (a + 1), 0 + 25 + yy - 12 + 3, xx + ls + 15 + 15 * (a + 1) + 10, 0 + 25 + yy - 12 + 3)
                            ElseIf fn.Substring(a, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + ls + 5 + 15 * a, 0 + 23 + yy - 12 + 4)
                                shyouhi = True
                                g.DrawLine(pen1b, xx + ls + 15 + 15 * (a + 1), 0 + 25 + yy - 12 + 3, xx + ls + 15 + 15 * (a + 1) + 25, 0 + 25 + yy - 12 + 3)
                            Else
                                ' With shyouhi set, plain characters drop to yy + 15 so that they
                                ' sit under the root bar.
                                If shyouhi = False Then
                                    g.DrawString(fn.Substring(a, 1), fonttype1, Brushes.Black, xx + ls + 5 + 15 * a, 0 + 23 + yy - 12)
                                Else
                                    g.DrawString(fn.Substring(a, 1), fonttype1, Brushes.Black, xx + ls + 5 + 15 * a, 0 + 23 + yy - 12 + 4)
                                End If
                            End If
                        Next a

                        ' The bar and the advance follow the denominator length. Two characters
                        ' give rb = 31, a bar 39 px long, and ls + 43.
                        rb = fn.ToString.Length * 13 + 5

                        g.DrawLine(pen1b, xx + ls + 5, 0 + 25 + yy - 12, xx + ls + rb + 13, 0 + 25 + yy - 12)
                        ls = ls + rb + 7 + 5
                        ' lb grows by the denominator length plus one, so a stacked fraction
                        ' counts one column more than its longer part.
                        lb = lb + fn.ToString.Length + 1
                    Else
                        Dim rs, rb As Integer
                        ' When the numerator is at least as long, the denominator is centred
                        ' instead. ls9 adds 2 px when the numerator holds a root.
                        rs = (fn0.ToString.Length - fn.ToString.Length) * 7
                        ' ls2 is again x0. In this branch the numerator starts at x0 without rs,
                        ' and rs shifts the denominator instead.
                        ls2 = xx + ls + 5

                        Dim shu, rei As Integer
                        Dim shu1 As Integer
                        shu = 0
                        rei = 0
                        shu1 = 0
                        Dim cls1 As Integer
                        Dim cls1a As Integer
                        Dim cls2 As Integer
                        Dim ls9 As Integer
                        cls1 = 0
                        cls1a = 0
                        cls2 = 0
                        ls9 = 0
                        For a = 0 To fn0.Length - 1
                            If fn0.Substring(a, 1) = "√" Then
                                ' The root and every numerator character are drawn at ls2 itself
                                ' here, and rei = ls2 + 20 is where the root's bar begins.
                                g.DrawString("√", fonttype1, Brushes.Black, ls2, yy - 12)
                                rei = ls2 + 15 + 5
                                ls2 = ls2 + 15 + 2
                                shu = 6
                                ls9 = 2
                            ElseIf fn0.Substring(a, 1) = "Æ" Then

                                g.DrawString("+", fonttype1, Brushes.Black, ls2, yy - 12 - 2)
                                g.DrawString("-", fonttype1, Brushes.Black, ls2, yy - 12 + 8)
                                ls2 = ls2 + 14
                            ElseIf fn0.Substring(a, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, ls2 + 4, yy - 12)
                                ls2 = ls2 + 10
                            Else
                                If fn0.Substring(a, 1) >= "a" And fn0.Substring(a, 1) <= "z" Then
                                    ' Letters in this branch sit at yy - 17, 2 px higher than in
                                    ' the shorter-numerator branch.
                                    g.DrawString(fn0.Substring(a, 1), fonttype3, Brushes.Black, ls2, yy - 12 - 5)
                                Else
                                    g.DrawString(fn0.Substring(a, 1), fonttype1, Brushes.Black, ls2, yy - 12)
                                End If
                                ls2 = ls2 + 14
                            End If
                            If shu = 6 Then
                                If fn0.Substring(a, 1) = "+" Or fn0.Substring(a, 1) = "-" Then
                                    ' shu1 lies 5 px right of where the sign was drawn, because
                                    ' ls2 has already moved 14 px past it. In √3+1 the + is drawn
                                    ' at x0+31 and shu1 is x0+36.
                                    shu1 = ls2 + 5 - 14
                                End If
                            End If
                        Next a
                        ' The root bar starts just after the √ and stops before a later + or -, so
                        ' only the radicand is covered. Example, numerator √3+1 with x0 = xx+ls+5:
                        ' rei = x0+20, shu1 = x0+36, cls1 = x0+64, so the bar runs from x0+20 to
                        ' x0+36, over the 3 only.
                        If shu = 6 Then
                            cls1 = ls2 + 5  '分数の次の位置のxx+ls+5
                            If cls1 > shu1 And shu1 > 0 Then
                                g.DrawLine(pen1b, rei, yy - 12 + 1, shu1, yy - 12 + 1)
                            Else
                                g.DrawLine(pen1b, rei, yy - 12 + 1, cls1, yy - 12 + 1)
                            End If

                        End If

                        ' Each denominator character is shifted right by rs to centre it, plus ls9
                        ' = 2 when the numerator holds a root. For #123/4#, rs = (3 - 1) * 7 = 14.
                        For a = 0 To fn.Length - 1
                            If fn.Substring(a, 1) >= "a" And fn.Substring(a, 1) <= "z" Then
                                g.DrawString(fn.Substring(a, 1), fonttype3, Brushes.Black, xx + ls + 5 + rs + ls9 + 15 * a, 0 + 23 + yy - 12 - 5 + 2)
                            ElseIf fn.Substring(a, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + ls + 5 + rs + ls9 + 15 * a, 0 + 23 + yy - 12 + 2)
                            ElseIf fn.Substring(a, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + ls + 5 + rs + ls9 + 15 * a, 0 + 23 + yy - 12 + 4)
                                shyouhi = True
                                g.DrawLine(pen1b, xx + ls + 15 + rs + ls9 + 15 * (a + 1), 0 + 25 + yy - 12 + 3, xx + ls + 15 + rs + ls9 + 15 * (a + 1) + 10, 0 + 25 + yy - 12 + 3)
                            ElseIf fn.Substring(a, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + ls + 5 + rs + ls9 + 15 * a, 0 + 23 + yy - 12 + 4)
                                shyouhi = True
                                g.DrawLine(pen1b, xx + ls + 15 + rs + ls9 + 15 * (a + 1), 0 + 25 + yy - 12 + 3, xx + ls + 15 + rs + ls9 + 15 * (a + 1) + 25, 0 + 25 + yy - 12 + 3)
                            Else
                                If shyouhi = False Then
                                    g.DrawString(fn.Substring(a, 1), fonttype1, Brushes.Black, xx + ls + 5 + rs + ls9 + 15 * a, 0 + 23 + yy - 12)
                                Else
                                    g.DrawString(fn.Substring(a, 1), fonttype1, Brushes.Black, xx + ls + 5 + rs + ls9 + 15 * a, 0 + 23 + yy - 12 + 4)
                                End If
                            End If
                        Next a
                        ' Example, numerator √3+1: rb = 4*14+5 = 61. The bar ends at ls+74 (61 + 7
                        ' + shu 6) and ls advances 74.
                        rb = fn0.ToString.Length * 14 + 5

                        g.DrawLine(pen1b, xx + ls + 5, 0 + 25 + yy - 12, xx + ls + rb + 7 + shu, 0 + 25 + yy - 12)
                        ls = ls + rb + 7 + 5 + shu - 5
                        ' lb grows by the numerator length plus one here, since the numerator is
                        ' the longer part.
                        lb = lb + fn0.ToString.Length + 1
                    End If


                End If


            Else
                ' Any other character is drawn as body text, and its width is decided from its
                ' Shift_JIS byte count.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + ls, yy)

                ' A character of one Shift_JIS byte (ASCII, half-width kana) counts as one column
                ' and 14 px. Two bytes count as two columns and 28 px, except ° at 12 px.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then     '文字数で文字幅を決めてる
                    ls = ls + 14
                    lb = lb + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        ls = ls + 12

                    Else
                        ls = ls + 28
                    End If

                    lb = lb + 2
                End If


            End If

            ' The line wraps at su*2 columns or once past 27*su px. For example, su = 20 wraps at
            ' 40 columns or past 540 px. The next line starts back at xx, 40 px (ren) lower.
            If lb >= su * 2 Or ls > 27 * su Then
                ' A period or comma that would start the next line is drawn at the end of this
                ' line instead. Appending a space and removing the current character leaves the
                ' punctuation at the front, so the Remove below consumes it. The string keeps its
                ' length for the loop.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The mark is drawn at the current ls, right after the character that
                    ' triggered the wrap, before ls is reset to 0.
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + ls, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If
                bbb = ls
                lb = 0
                yy = yy + ren
                ls = 0
            End If
            ' Drops the character or closing delimiter handled in this pass.
            st = st.Remove(0, 1)

        Next

        ' Only the local tile is released. g stays open because it belongs to the form, and later
        ' calls keep drawing through it.
        g1.Dispose()
        img1.Dispose()
    End Sub


    ''' <summary>
    ''' Uses the same token grammar and wrap rules as gyou2, but the tokens draw onto g3 instead of
    ''' the page. It has no Þ/Ý handling, and denominators draw only letters and plain characters.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim bbb As Integer
        Dim img1 As Bitmap = New Bitmap(50, 100)
        ' As in gyou2, one tile serves every bracket in the call, but the stretched result is
        ' drawn onto g3.
        Dim g1 As Graphics = Graphics.FromImage(img1)

        Dim ren As Integer
        ren = 40
        ' The same 12 px shift as in gyou2 applies, so (xx, yy) is the top of the first line.
        yy = 12 + yy

        Dim ls As Integer
        Dim lb As Integer
        ls = 0
        lb = 0


        Dim l As Integer
        l = st.Length
        Dim ls2 As Integer
        Dim lb2 As Integer
        For i = 1 To l
            ' Here a letter is any single first character from a to z; it advances 22 px for m and
            ' w and 15 px otherwise.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + ls, yy - 6 + 2)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    ls = ls + 22
                Else
                    ls = ls + 15
                End If

                lb = lb + 1

            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                bbb = st.IndexOf("$")   '$ はどこですか
                Dim st3 As String = Strings.Left(st, bbb)
                Dim st4 As String = ""
                For a = 1 To st3.Length + 2
                    st4 &= " "
                Next
                st = st.Remove(0, bbb) + st4
                g3.DrawString(st3, fnti, Brushes.Black, xx + ls + 3, yy)
                ls = ls + st3.Length * 32
                lb = lb + st3.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ls + 3, yy - 12)
                ls = ls + 12
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ls + 3, yy - 12)
                ls = ls + 12
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ls + 3, yy)
                ls = ls + 12
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + ls + 3, yy)
                ls = ls + 12
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img1, xx + ls + 5, yy - 12, 50, 200)
                ls = ls + 11

                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img1, xx + ls + 3, yy - 12, 50, 200)

                ls = ls + 14 - 5 + 3
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img1, xx + ls + 5, yy - 12, 50, 200)

                ls = ls + 11
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img1, xx + ls + 3, yy - 12, 50, 200)

                ls = ls + 14 - 5 + 3

                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                bbb = st.IndexOf("&")
                Dim st3 As String = Strings.Left(st, bbb)
                Dim st4 As String = ""
                For a = 1 To st3.Length + 2
                    st4 &= " "
                Next
                st = st.Remove(0, bbb) + st4
                ' The root sign and the characters under it use fnt and fntcc rather than
                ' fonttype1 and fonttype3, so the bold option does not reach root contents drawn
                ' here.
                g3.DrawString("√", fnt, Brushes.Black, xx + ls + 3, yy)
                ls = ls + 19
                lb = lb + 1
                Dim st5 As String
                st5 = st3

                For j = 1 To st3.Length
                    If Strings.Left(st5, 1) >= "a" And Strings.Left(st5, i) < "{" Then
                        g3.DrawString(Strings.Left(st5, 1), fntcc, Brushes.Black, xx + ls, yy - 6 + 3)

                        If Strings.Left(st5, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            ls = ls + 18
                        Else
                            ls = ls + 18
                        End If

                        lb = lb + 1
                    ElseIf Strings.Left(st5, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + ls, yy)
                        ls = ls + 10
                        lb = lb + 1
                    ElseIf Strings.Left(st5, 1) >= "'" And Strings.Left(st5, 1) < ":" Then
                        g3.DrawString(Strings.Left(st5, 1), fnt, Brushes.Black, xx + ls, yy - 6 + 7)
                        ls = ls + 15
                        lb = lb + 1
                    Else

                        g3.DrawString(Strings.Left(st5, 1), fnt, Brushes.Black, xx + ls, yy - 6 + 7)
                        ls = ls + 23
                        lb = lb + 1
                    End If
                    st5 = st5.Remove(0, 1)
                Next

                ' The root bar follows the same length rule as in gyou2: it starts st3.Length × 16
                ' - 10 px left of ls and ends 5 px right of it.
                g3.DrawLine(pen1b, xx + ls - st3.Length * 16 + 10, yy + 1, xx + ls + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                bbb = st.IndexOf("@")   '@はどこですか
                Dim st3 As String = Strings.Left(st, bbb)
                Dim st4 As String = ""
                For a = 1 To st3.Length + 2
                    st4 &= " "
                Next
                st = st.Remove(0, bbb) + st4

                g3.DrawString(st3, fonttype1, Brushes.Black, xx + ls + 3, yy)
                ls = ls + st3.Length * 16
                lb = lb + st3.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                bbb = st.IndexOf("¢")    '¢はどこですか
                Dim st3 As String = Strings.Left(st, bbb)
                Dim st4 As String = ""
                For a = 1 To st3.Length + 2
                    st4 &= " "
                Next
                st = st.Remove(0, bbb) + st4

                g3.DrawString(st3, fonttype1, Brushes.Black, xx + ls + 3, yy)

                If st3.Length = 2 Then
                    g3.DrawArc(pen1b, xx + ls + 8, yy - 2, 2 * 12, 2 * 5, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + ls + 8, yy - 2, 3 * 12, 2 * 5, 185, 170)
                End If
                ls = ls + st3.Length * 16
                lb = lb + st3.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then

                g3.DrawString("+", fonttype1, Brushes.Black, xx + ls + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + ls + 3, yy + 8)
                ls = ls + 17
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ls + 3, yy)
                ls = ls + 12
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ls + 3, yy - 12)
                ls = ls + 12
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ls + 3, yy - 12)
                ls = ls + 12
                lb = lb + 1


            ElseIf Strings.Left(st, 1) = "#" Then

                st = st.Remove(0, 1) + "  "
                bbb = st.IndexOf("/")  '分数'
                Dim fn0 As String
                fn0 = Strings.Left(st, bbb)


                st = st.Remove(0, bbb + 1) + "                   　  "
                bbb = st.IndexOf("#")  '分数'
                Dim fn As String
                fn = Strings.Left(st, bbb)

                st = st.Remove(0, bbb) + "                    　 "
                ls = ls + 2
                ' Fractions follow gyou2's three cases: a bare 0, an inline numerator over 1, and
                ' a stacked form.
                If fn0 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + ls, yy)
                    ls = ls + 15
                    lb = lb + 1
                ElseIf fn = "1" Then
                    g3.DrawString(fn0, fonttype1, Brushes.Black, xx + ls, yy)
                    ls = ls + fn0.Length * 15
                    lb = lb + fn0.ToString.Length

                Else


                    If fn0.ToString.Length < fn.ToString.Length Then
                        Dim rs, rb As Integer
                        rs = (fn.ToString.Length - fn0.ToString.Length) * 7
                        ls2 = xx + ls + 5

                        Dim shu, rei As Integer
                        Dim shu1 As Integer
                        shu = 0
                        rei = 0
                        shu1 = 0
                        Dim cls1 As Integer
                        Dim cls1a As Integer
                        Dim cls2 As Integer
                        Dim ls9 As Integer
                        cls1 = 0
                        cls1a = 0
                        cls2 = 0
                        ls9 = 0
                        For a = 0 To fn0.Length - 1
                            If fn0.Substring(a, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, ls2 + rs, yy - 12)
                                rei = ls2 + 15 + 5
                                ls2 = ls2 + 15 + 2
                                shu = 6
                                ls9 = 2
                            ElseIf fn0.Substring(a, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, ls2 + rs, yy - 12 - 2)
                                g3.DrawString("-", fonttype1, Brushes.Black, ls2 + rs, yy - 12 + 8)
                                ls2 = ls2 + 14
                            ElseIf fn0.Substring(a, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, ls2 + rs + 4, yy - 12)
                                ls2 = ls2 + 10
                            Else

                                If fn0.Substring(a, 1) >= "a" And fn0.Substring(a, 1) <= "z" Then
                                    g3.DrawString(fn0.Substring(a, 1), fonttype3, Brushes.Black, ls2 + rs, 0 + yy - 12 + 0 - 5 + 2)
                                Else
                                    g3.DrawString(fn0.Substring(a, 1), fonttype1, Brushes.Black, ls2 + rs, yy - 12)
                                End If
                                ls2 = ls2 + 14
                            End If
                            If shu = 6 Then
                                If fn0.Substring(a, 1) = "+" Or fn0.Substring(a, 1) = "-" Then
                                    shu1 = ls2 + 5 - 14
                                End If
                            End If
                        Next a
                        ' In the shorter-numerator branch, the root bar runs from rei + rs to shu1
                        ' + rs when a + or - follows the root. Otherwise it runs to ls2 + 5 + rs,
                        ' just past the numerator.
                        If shu = 6 Then g3.DrawLine(pen1b, rei + rs, yy - 12 + 1, If(shu1 > 0, shu1, ls2 + 5) + rs, yy - 12 + 1)


                        For a = 0 To fn.Length - 1

                            ' Denominator characters here are split only into letters and
                            ' everything else. ß, á and ^ get no special form and are drawn as
                            ' they are.
                            If fn.Substring(a, 1) >= "a" And fn.Substring(a, 1) <= "z" Then
                                g3.DrawString(fn.Substring(a, 1), fonttype3, Brushes.Black, xx + ls + 5 + 15 * a, 0 + 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(fn.Substring(a, 1), fonttype1, Brushes.Black, xx + ls + 5 + 15 * a, 0 + 23 + yy - 12)
                            End If
                        Next a

                        rb = fn.ToString.Length * 13 + 5

                        g3.DrawLine(pen1b, xx + ls + 5, 0 + 25 + yy - 12, xx + ls + rb + 13, 0 + 25 + yy - 12)
                        ls = ls + rb + 7 + 5
                        lb = lb + fn.ToString.Length + 1
                    Else
                        Dim rs, rb As Integer
                        rs = (fn0.ToString.Length - fn.ToString.Length) * 7
                        ls2 = xx + ls + 5

                        Dim shu, rei As Integer
                        Dim shu1 As Integer
                        shu = 0
                        rei = 0
                        shu1 = 0
                        Dim cls1 As Integer
                        Dim cls1a As Integer
                        Dim cls2 As Integer
                        Dim ls9 As Integer
                        cls1 = 0
                        cls1a = 0
                        cls2 = 0
                        ls9 = 0
                        For a = 0 To fn0.Length - 1
                            If fn0.Substring(a, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, ls2, yy - 12)
                                rei = ls2 + 15 + 5
                                ls2 = ls2 + 15 + 2
                                shu = 6
                                ls9 = 2
                            ElseIf fn0.Substring(a, 1) = "Æ" Then

                                g3.DrawString("+", fonttype1, Brushes.Black, ls2, yy - 12 - 2)
                                g3.DrawString("-", fonttype1, Brushes.Black, ls2, yy - 12 + 8)
                                ls2 = ls2 + 14
                            ElseIf fn0.Substring(a, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, ls2 + 4, yy - 12)
                                ls2 = ls2 + 10
                            Else
                                If fn0.Substring(a, 1) >= "a" And fn0.Substring(a, 1) <= "z" Then
                                    g3.DrawString(fn0.Substring(a, 1), fonttype3, Brushes.Black, ls2, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(fn0.Substring(a, 1), fonttype1, Brushes.Black, ls2, yy - 12)
                                End If
                                ls2 = ls2 + 14
                            End If
                            If shu = 6 Then
                                If fn0.Substring(a, 1) = "+" Or fn0.Substring(a, 1) = "-" Then
                                    shu1 = ls2 + 5 - 14
                                End If
                            End If
                        Next a
                        If shu = 6 Then
                            cls1 = ls2 + 5  '分数の次の位置のxx+ls+5
                            If cls1 > shu1 And shu1 > 0 Then
                                g3.DrawLine(pen1b, rei, yy - 12 + 1, shu1, yy - 12 + 1)
                            Else
                                g3.DrawLine(pen1b, rei, yy - 12 + 1, cls1, yy - 12 + 1)
                            End If

                        End If

                        For a = 0 To fn.Length - 1
                            If fn.Substring(a, 1) >= "a" And fn.Substring(a, 1) <= "z" Then
                                g3.DrawString(fn.Substring(a, 1), fonttype3, Brushes.Black, xx + ls + 5 + rs + ls9 + 15 * a, 0 + 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(fn.Substring(a, 1), fonttype1, Brushes.Black, xx + ls + 5 + rs + ls9 + 15 * a, 0 + 23 + yy - 12)
                            End If
                        Next a
                        ' rb follows the numerator length, 14 px per character plus 5, and the
                        ' advance adds shu when a root appeared.
                        rb = fn0.ToString.Length * 14 + 5

                        g3.DrawLine(pen1b, xx + ls + 5, 0 + 25 + yy - 12, xx + ls + rb + 7 + shu, 0 + 25 + yy - 12)
                        ls = ls + rb + 7 + 5 + shu - 5
                        lb = lb + fn0.ToString.Length + 1
                    End If


                End If


            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + ls, yy)

                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then     '文字数で文字幅を決めてる
                    ls = ls + 14
                    lb = lb + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        ls = ls + 12

                    Else
                        ls = ls + 28
                    End If

                    lb = lb + 2
                End If


            End If

            ' Wrapping uses the same limits as gyou2, su*2 columns or 27*su px.
            If lb >= su * 2 Or ls > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + ls, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If
                bbb = ls
                lb = 0
                yy = yy + ren
                ls = 0
            End If
            st = st.Remove(0, 1)

        Next


        g1.Dispose()
        img1.Dispose()
    End Sub
    ''' <summary>
    ''' Applies gyou2's width rules without drawing on the page. Returns the offset in px from xx at
    ''' which the last = starts, or 0 when st has no =. xx and yy do not affect the result. The
    ''' offset is measured within the line where that = falls, under the wrap limit su given here.
    ''' </summary>
    Function GyouIti(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) As Integer
        ' ls11 starts at 0, so a string without any = returns 0, the same as an = at the very
        ' start.
        Dim bbb, ls11 As Integer
        Dim img1 As Bitmap = New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)

        Dim shyouhi As Boolean
        Dim ren As Integer
        shyouhi = False
        ren = 40
        yy = 12 + yy

        Dim ls As Integer
        Dim lb As Integer
        ls = 0
        lb = 0


        Dim l As Integer
        l = st.Length
        Dim ls2 As Integer
        Dim lb2 As Integer
        ' Each branch adds the same ls and lb as its counterpart in gyou2, so the wrapping and the
        ' returned offset match what gyou2 draws for the same st and su.
        For i = 1 To l
            If Strings.Left(st, 1) = "Þ" Then
                shyouhi = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                shyouhi = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then


                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    ls = ls + 22
                Else
                    ls = ls + 15
                End If

                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "=" Then
                ' The offset to the = is kept, and the = then advances 14 px as a half-width
                ' character, as in gyou2.
                ls11 = ls
                ls = ls + 14
                lb = lb + 1

            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                bbb = st.IndexOf("$")   '$ はどこですか
                Dim st3 As String = Strings.Left(st, bbb)
                Dim st4 As String = ""
                For a = 1 To st3.Length + 2
                    st4 &= " "
                Next
                st = st.Remove(0, bbb) + st4

                ls = ls + st3.Length * 32
                lb = lb + st3.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ls = ls + 12
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                ls = ls + 12
                lb = lb + 1


            ElseIf Strings.Left(st, 1) = "~" Then
                ls = ls + 12
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                ls = ls + 12
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Tile drawing here touches only the local bitmap; nothing reaches the page.
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)

                ls = ls + 11

                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)

                ls = ls + 14 - 5 + 3
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                ls = ls + 11
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)

                ls = ls + 14 - 5 + 3

                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                bbb = st.IndexOf("&")
                Dim st3 As String = Strings.Left(st, bbb)
                Dim st4 As String = ""
                For a = 1 To st3.Length + 2
                    st4 &= " "
                Next
                st = st.Remove(0, bbb) + st4
                ls = ls + 19
                lb = lb + 1
                Dim st5 As String
                st5 = st3

                For j = 1 To st3.Length
                    If Strings.Left(st5, 1) >= "a" And Strings.Left(st5, i) < "{" Then

                        If Strings.Left(st5, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            ls = ls + 18
                        Else
                            ls = ls + 18
                        End If

                        lb = lb + 1
                    ElseIf Strings.Left(st5, 1) = "^" Then
                        ls = ls + 10
                        lb = lb + 1
                    ElseIf Strings.Left(st5, 1) >= "'" And Strings.Left(st5, 1) < ":" Then
                        ls = ls + 15
                        lb = lb + 1
                    Else

                        ls = ls + 23

                        lb = lb + 1
                    End If
                    st5 = st5.Remove(0, 1)
                Next

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                bbb = st.IndexOf("@")   '@はどこですか
                Dim st3 As String = Strings.Left(st, bbb)
                Dim st4 As String = ""
                For a = 1 To st3.Length + 2
                    st4 &= " "
                Next
                st = st.Remove(0, bbb) + st4

                ls = ls + st3.Length * 16
                lb = lb + st3.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                bbb = st.IndexOf("¢")    '¢はどこですか
                Dim st3 As String = Strings.Left(st, bbb)
                Dim st4 As String = ""
                For a = 1 To st3.Length + 2
                    st4 &= " "
                Next
                st = st.Remove(0, bbb) + st4


                If st3.Length = 2 Then

                Else

                End If
                ls = ls + st3.Length * 16
                lb = lb + st3.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then
                ls = ls + 17
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ls = ls + 12
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ls = ls + 12
                lb = lb + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                ls = ls + 12
                lb = lb + 1


            ElseIf Strings.Left(st, 1) = "#" Then

                st = st.Remove(0, 1) + "  "
                bbb = st.IndexOf("/")  '分数'
                Dim fn0 As String
                fn0 = Strings.Left(st, bbb)


                st = st.Remove(0, bbb + 1) + "                   　  "
                bbb = st.IndexOf("#")  '分数'
                Dim fn As String
                fn = Strings.Left(st, bbb)

                st = st.Remove(0, bbb) + "                    　 "
                ls = ls + 2
                If fn0 = "0" Then

                    ls = ls + 15
                    lb = lb + 1
                ElseIf fn = "1" Then
                    ls = ls + fn0.Length * 15
                    lb = lb + fn0.ToString.Length

                Else


                    If fn0.ToString.Length < fn.ToString.Length Then
                        Dim rs, rb As Integer
                        rs = (fn.ToString.Length - fn0.ToString.Length) * 7
                        ls2 = xx + ls + 5

                        Dim shu, rei As Integer
                        Dim shu1 As Integer
                        shu = 0
                        rei = 0
                        shu1 = 0
                        Dim cls1 As Integer
                        Dim cls1a As Integer
                        Dim cls2 As Integer
                        Dim ls9 As Integer
                        cls1 = 0
                        cls1a = 0
                        cls2 = 0
                        ls9 = 0
                        For a = 0 To fn0.Length - 1
                            If fn0.Substring(a, 1) = "√" Then
                                rei = ls2 + 15 + 5
                                ls2 = ls2 + 15 + 2
                                shu = 6
                                ls9 = 2
                            ElseIf fn0.Substring(a, 1) = "Æ" Then
                                ls2 = ls2 + 14
                            ElseIf fn0.Substring(a, 1) = "^" Then
                                ls2 = ls2 + 10
                            Else
                                If fn0.Substring(a, 1) >= "a" And fn0.Substring(a, 1) <= "z" Then
                                Else
                                End If
                                ls2 = ls2 + 14
                            End If
                            If shu = 6 Then
                                If fn0.Substring(a, 1) = "+" Or fn0.Substring(a, 1) = "-" Then
                                    shu1 = ls2 + 5 - 14
                                End If
                            End If
                        Next a


                        For a = 0 To fn.Length - 1
                            If fn.Substring(a, 1) >= "a" And fn.Substring(a, 1) <= "z" Then
                            ElseIf fn.Substring(a, 1) = "^" Then
                            ElseIf fn.Substring(a, 1) = "ß" Then        '√
                                shyouhi = True
                            ElseIf fn.Substring(a, 1) = "á" Then
                                shyouhi = True
                            Else
                                If shyouhi = False Then
                                Else
                                End If
                            End If
                        Next a

                        rb = fn.ToString.Length * 13 + 5

                        ls = ls + rb + 7 + 5
                        lb = lb + fn.ToString.Length + 1
                    Else
                        Dim rs, rb As Integer
                        rs = (fn0.ToString.Length - fn.ToString.Length) * 7
                        ls2 = xx + ls + 5

                        Dim shu, rei As Integer
                        Dim shu1 As Integer
                        shu = 0
                        rei = 0
                        shu1 = 0
                        Dim cls1 As Integer
                        Dim cls1a As Integer
                        Dim cls2 As Integer
                        Dim ls9 As Integer
                        cls1 = 0
                        cls1a = 0
                        cls2 = 0
                        ls9 = 0
                        For a = 0 To fn0.Length - 1
                            If fn0.Substring(a, 1) = "√" Then
                                rei = ls2 + 15 + 5
                                ls2 = ls2 + 15 + 2
                                shu = 6
                                ls9 = 2
                            ElseIf fn0.Substring(a, 1) = "Æ" Then
                                ls2 = ls2 + 14
                            ElseIf fn0.Substring(a, 1) = "^" Then
                                ls2 = ls2 + 10
                            Else
                                If fn0.Substring(a, 1) >= "a" And fn0.Substring(a, 1) <= "z" Then
                                Else
                                End If
                                ls2 = ls2 + 14
                            End If
                            If shu = 6 Then
                                If fn0.Substring(a, 1) = "+" Or fn0.Substring(a, 1) = "-" Then
                                    shu1 = ls2 + 5 - 14
                                End If
                            End If
                        Next a
                        If shu = 6 Then
                            cls1 = ls2 + 5  '分数の次の位置のxx+ls+5
                            If cls1 > shu1 And shu1 > 0 Then
                            Else
                            End If
                        End If

                        For a = 0 To fn.Length - 1
                            If fn.Substring(a, 1) >= "a" And fn.Substring(a, 1) <= "z" Then
                            ElseIf fn.Substring(a, 1) = "^" Then
                            ElseIf fn.Substring(a, 1) = "ß" Then    '√
                                shyouhi = True
                            ElseIf fn.Substring(a, 1) = "á" Then
                                shyouhi = True
                            Else
                                If shyouhi = False Then
                                Else
                                End If
                            End If
                        Next a
                        rb = fn0.ToString.Length * 14 + 5

                        ls = ls + rb + 7 + 5 + shu - 5
                        lb = lb + fn0.ToString.Length + 1
                    End If


                End If


            Else
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then     '文字数で文字幅を決めてる
                    ls = ls + 14
                    lb = lb + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        ls = ls + 12

                    Else
                        ls = ls + 28
                    End If

                    lb = lb + 2
                End If


            End If

            If lb >= su * 2 Or ls > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st += " "
                    st = st.Remove(0, 1)
                End If
                bbb = ls
                lb = 0
                yy = yy + ren
                ls = 0
            End If
            st = st.Remove(0, 1)

        Next
        g1.Dispose()
        img1.Dispose()
        Return ls11
    End Function

    ''' <summary>
    ''' Builds the whole page once, then shows it: the question sheet at the top and the answer
    ''' sheet from y = 1040, both into img. Everything is read from Form111's default instance, so
    ''' its controls and arrays must already be filled in when this form loads.
    ''' </summary>
    Private Sub Form114_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ''''''''''''''''''''''''''' font の設定       ''''''''''''''''''''''''''''''''''''''''''''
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

        ' na1, na2 and na3 receive the three backslash-separated parts of a type 4 problem, and
        ' the two equations of a simultaneous problem reuse na1 and na2.
        Dim na1 As String  '分子
        Dim na2 As String  '分母
        Dim na3 As String  '整数

        ' ichi is the x indent of the answer working lines, and shu later receives GyouIti results
        ' for types 6 and 9.
        Dim i, ichi, shu, i2 As Integer
        Dim ls11 As Integer

        Dim bbb As Integer


        Dim st As String
        Dim st1 As String
        Dim st2 As String
        Dim st3 As String
        Dim st4 As String
        Dim st5 As String
        Dim st6 As String
        Dim st7 As String
        Dim st8 As String
        Dim st9 As String
        Dim st10 As String
        Dim st11 As String
        Dim st12 As String
        Dim st13 As String
        Dim st14 As String
        ' Copies indices 0 to 120, so each Form111 array needs at least 121 elements. The arrays
        ' are separate, so overwriting mondai(0) below leaves Form111.mondai as it is.
        For k = 0 To 120
            mondai(k) = Form111.mondai(k)
            moniti(k) = Form111.moniti(k)
            monstkota0(k) = Form111.monstkota0(k)
            monstkota1(k) = Form111.monstkota1(k)
            monstkota2(k) = Form111.monstkota2(k)
            monkotas(k) = Form111.monkotas(k)
        Next
        Dim box As Integer
        ' iti1 is a vertical shift added to each problem's y. It is -20 on the question sheet and
        ' 1020 on the answer sheet, then -30 and 1010 in the equation section.
        Dim iti1 As Integer 'iti1 = m * 番号 - n
        Dim m As Integer
        Dim n As Integer
        ' box is the last problem index in the simultaneous-equation loop: 6 draws problems 5 and
        ' 6, and 5 draws problem 5 only. m is the vertical pitch per problem index and n a fixed
        ' upward shift. Both options use 125 and 100.
        box = 6
        m = 125
        n = 100
        ' If neither option is checked, the defaults above stand and both problems are drawn. If
        ' both were checked, RadioButton6 wins because it is tested last.
        If Form111.RadioButton5.Checked = True Then
            box = 6
            m = 125
            n = 100
        End If
        If Form111.RadioButton6.Checked = True Then
            box = 5
            m = 125
            n = 100
        End If

        ''''''''''''''''''''''''''' font の設定   終わり    ''''''''''''''''''''''''''''''''''''''''''''
        mondai(0) = "次の計算をしなさい。"
        'RadioButton5  6行  125  100
        'RadioButton6　5行　125  100

        Dim iti As Integer
        Dim dan As Integer
        ' A new Bitmap starts fully transparent, so the page is painted white before anything is
        ' drawn.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 selects a title made of a fixed prefix and TextBox8's text at x 190.
        ' Otherwise TextBox7's text alone is the title, at x 100. Both are drawn at y 10 in
        ' fonttype4.
        If Form111.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form111.TextBox8.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form111.TextBox7.Text, fonttype4, Brushes.Black, 100, 10)
        End If


        ' The name box is drawn only when RadioButton3 is checked.
        If Form111.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            ' The box spans x 740 to 1290 and y 30 to 90, with the name line inside it at (800,
            ' 50).
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        Else

        End If
        ' iti1 = -20 lifts the question sheet, and dan lifts the second row (problems 3 and 4) a
        ' further 50 px.
        iti1 = -20
        dan = 0
        ' The heading goes at y 90 and wraps at 40 columns or past 540 px.
        gyou2(0, 90, mondai(0), 20)
        ' Only slots 1 to 4 are drawn here, and only types 1 and 4. Any other code leaves that
        ' slot empty on both sheets.
        For iti = 1 To 4
            If iti > 2 Then
                dan = -50
            Else
                dan = 0
            End If

            ' Odd problems go in the left column at y = m*iti + m - n, even ones at x 650 with y =
            ' m*iti - n, so pairs share a row. Problems 1 and 2 sit at 150 and problems 3 and 4 at
            ' 400, becoming 130 and 330 after iti1 and dan.
            If moniti(iti) = 1 Then

                If iti Mod 2 = 0 Then
                    ' Question text wraps at 60 columns or past 810 px.
                    gyou2(650, m * iti - n + iti1 + dan, "(" + StrConv(iti.ToString, vbWide) + ")" + "  " + mondai(iti), 30)
                Else
                    ' StrConv with vbWide turns the number into full-width digits, so "(1)"
                    ' advances 14 + 28 + 14 = 56 px in gyou2.
                    gyou2(0, m * iti + m - n + iti1 + dan, "(" + StrConv(iti.ToString, vbWide) + ")" + "  " + mondai(iti), 30)
                End If
            End If
            ' A type 4 problem holds three parts separated by two backslashes. A missing separator
            ' makes IndexOf return -1, and Substring throws.
            If moniti(iti) = 4 Then
                ' A type 4 problem is laid out with the number at the top, na1 to its right at x +
                ' 90, and na2 at x + 50 and na3 at x + 90, both 30 px lower. A rule goes 72 px
                ' below the top. Problem 1 gives a top y of 130, the lower pair at 160 and the
                ' rule at 202, from x 50 to 260.
                na1 = ""
                na2 = ""
                na3 = ""
                st = mondai(iti)
                bbb = st.IndexOf("\")
                na1 = st.Substring(0, bbb)   '分子
                st = st.Substring(bbb + 1)
                bbb = st.IndexOf("\")
                na2 = st.Substring(0, bbb)   '分母
                na3 = st.Substring(bbb + 1)  '整数
                If iti Mod 2 = 0 Then
                    gyou2(650, m * iti - n + iti1 + dan, "(" + StrConv(iti.ToString, vbWide) + ")", 30)
                    ' Each part wraps at 30 columns or past 405 px.
                    gyou2(650 + 50, m * iti - n + iti1 + dan + 30, na2, 15)
                    gyou2(650 + 90, m * iti - n + iti1 + dan, na1, 15)
                    gyou2(650 + 90, m * iti - n + iti1 + dan + 30, na3, 15)
                    ' shu has not been assigned at this point in Load, so it is 0 and the bar ends
                    ' at 910 (260 in the left column). Cases 6 and 9 set it only later.
                    g.DrawLine(pen1b, 650 + 50, m * iti - n + iti1 + dan + 72, 910 + shu, m * iti - n + iti1 + dan + 72)
                Else
                    gyou2(0, m * iti + m - n + iti1 + dan, "(" + StrConv(iti.ToString, vbWide) + ")", 30)
                    gyou2(50, m * iti + m - n + iti1 + dan + 30, na2, 15)
                    gyou2(90, m * iti + m - n + iti1 + dan, na1, 15)
                    gyou2(90, m * iti + m - n + iti1 + dan + 30, na3, 15)
                    g.DrawLine(pen1b, 50, m * iti + m - n + iti1 + dan + 72, 260 + shu, m * iti + m - n + iti1 + dan + 72)
                End If
            End If
        Next
        ' The answer sheet repeats the layout 1040 px lower, with ichi indenting the working lines
        ' by 70 px.
        iti1 = 1040
        ichi = 70
        dan = 0
        If Form111.RadioButton40.Checked = True Then
            ' The answer title adds a fixed suffix to the same text and sits 1040 px lower, at y
            ' 1050.
            g.DrawString("小テスト" + Form111.TextBox8.Text + "解答", fonttype4, Brushes.Black, 190, 10 + iti1 + dan)
        Else
            g.DrawString(Form111.TextBox7.Text + "解答", fonttype4, Brushes.Black, 100, 10 + iti1 + dan)
        End If

        If Form111.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + iti1 + dan)
            g.DrawRectangle(pen1b, 740, 30 + iti1 + dan, 550, 60)
        Else

        End If
        ' The heading lands at y 1130.
        gyou2(0, 90 + iti1 + dan, mondai(0), 20)
        ' iti1 becomes 1020, so the answer problems sit at the question positions plus 1040.
        iti1 = iti1 - 20
        Dim iti2 As Integer
        ' The answer loop repeats the question positions and adds the working under each problem.
        For iti = 1 To 4
            If iti > 2 Then
                dan = -50
            Else
                dan = 0
            End If
            If moniti(iti) = 1 Then
                If iti Mod 2 = 0 Then

                    ' Answer text wraps at 70 columns or past 945 px.
                    gyou2(650, m * iti + iti1 + dan - n, "(" + StrConv(iti.ToString, vbWide) + ")" + " " + mondai(iti), 35)
                    ' Up to three working lines are drawn, each prefixed with = and 50 px apart,
                    ' and empty entries are skipped. VB's <> treats Nothing as an empty string, so
                    ' unset entries are skipped as well.
                    If monstkota0(iti) <> "" Then
                        ' For problem 2 the problem line is at y 1170, and its working lines are
                        ' at 1220, 1270 and 1320, indented to x 720. An empty monstkota0 leaves a
                        ' gap rather than moving the later lines up.
                        gyou2(ichi + 650, m * iti + iti1 + dan - n + 50, "=" + monstkota0(iti), 35)
                    End If
                    If monstkota1(iti) <> "" Then
                        gyou2(ichi + 650, m * iti + iti1 + dan + 50 - n + 50, "=" + monstkota1(iti), 35)
                    End If
                    If monstkota2(iti) <> "" Then
                        gyou2(ichi + 650, m * iti + iti1 + dan + 100 - n + 50, "=" + monstkota2(iti), 35)
                    End If
                Else
                    ' Problem 3 sits at y 375 + 125 + 1020 - 50 - 100 = 1370, the same row as
                    ' problem 4, with its working at 1420, 1470 and 1520.
                    gyou2(0, m * iti + m + iti1 + dan - n, "(" + StrConv(iti.ToString, vbWide) + ")" + "  " + mondai(iti), 35)
                    If monstkota0(iti) <> "" Then
                        gyou2(ichi, m * iti + m + iti1 + dan - n + 50, "=" + monstkota0(iti), 35)
                    End If
                    If monstkota1(iti) <> "" Then
                        gyou2(ichi, m * iti + m + iti1 + dan + 50 - n + 50, "=" + monstkota1(iti), 35)
                    End If
                    If monstkota2(iti) <> "" Then
                        gyou2(ichi, m * iti + m + iti1 + dan + 100 - n + 50, "=" + monstkota2(iti), 35)
                    End If
                End If
            End If
            If moniti(iti) = 4 Then
                If iti > 2 Then
                    dan = -50
                Else
                    dan = 0
                End If
                If moniti(iti) = 4 Then
                    ' The answer sheet repeats the question layout for type 4 and then adds
                    ' monkotas under it.
                    na1 = ""
                    na2 = ""
                    na3 = ""
                    st = mondai(iti)
                    bbb = st.IndexOf("\")
                    na1 = st.Substring(0, bbb)   '分子
                    st = st.Substring(bbb + 1)
                    bbb = st.IndexOf("\")
                    na2 = st.Substring(0, bbb)   '分母
                    na3 = st.Substring(bbb + 1)  '整数
                    If iti Mod 2 = 0 Then
                        gyou2(650, m * iti - n + iti1 + dan, "(" + StrConv(iti.ToString, vbWide) + ")", 30)
                        gyou2(650 + 50, m * iti - n + iti1 + dan + 30, na2, 15)
                        gyou2(650 + 90, m * iti - n + iti1 + dan, na1, 15)
                        gyou2(650 + 90, m * iti - n + iti1 + dan + 30, na3, 15)
                        ' shu is still 0 here as well.
                        g.DrawLine(pen1b, 650 + 50, m * iti - n + iti1 + dan + 72, 910 + shu, m * iti - n + iti1 + dan + 72)
                        ' The answer is placed 60 px below the first part.
                        gyou2(650 + 90, m * iti - n + iti1 + dan + 60, monkotas(iti), 15)
                    Else
                        gyou2(0, m * iti + m - n + iti1 + dan, "(" + StrConv(iti.ToString, vbWide) + ")", 30)
                        gyou2(50, m * iti + m - n + iti1 + dan + 30, na2, 15)
                        gyou2(90, m * iti + m - n + iti1 + dan, na1, 15)
                        gyou2(90, m * iti + m - n + iti1 + dan + 30, na3, 15)
                        g.DrawLine(pen1b, 50, m * iti + m - n + iti1 + dan + 72, 260 + shu, m * iti + m - n + iti1 + dan + 72)
                        ' For problem 1 the answer line is at y 1230, 60 px below the top at 1170.
                        gyou2(90, m * iti + m - n + iti1 + dan + 60, monkotas(iti), 15)
                    End If
                End If
            End If

        Next

        ' Reuses slot 0 for the equation-section heading. Its y is 580 on the question sheet and
        ' 600 + iti1 = 1620 on the answer sheet.
        mondai(0) = "次の連立方程式を解きなさい。"
        ' The question heading is at y 580 and wraps at 60 columns or past 810 px.
        gyou2(0, 580, mondai(0), 30)
        gyou2(0, 600 + iti1, mondai(0), 30)
        ' Problem 5 sits on the left and 6 on the right. Both rows come to 650 (m*5 + m - n and
        ' m*6 - n) before iti1 is added.
        For iti = 5 To box
            ' iti1 is reset on each pass because the second half of the pass moves it to 1010 for
            ' the answer sheet.
            iti1 = -30
            ' iti2 is added to every x in the equation section. At 0, the equations start at x 86
            ' on the left and 736 on the right.
            iti2 = 0
            st = mondai(iti)
            ' Each simultaneous problem is two equations separated by one backslash; without it,
            ' Substring throws.
            bbb = st.IndexOf("\")
            ' na1 is the first equation and na2 the second, drawn 55 px apart.
            na1 = st.Substring(0, bbb)
            na2 = st.Substring(bbb + 1)
            ' With iti1 = -30, both rows come to y 620, 40 px under the heading.
            If iti Mod 2 = 0 Then
                ' The numbers (1) and (2) are drawn only when both problems are shown.
                If box = 6 Then
                    ' The number is computed as iti - 4, so problem 5 shows (1) and problem 6
                    ' shows (2), in full-width digits.
                    gyou2(650, m * iti + iti1 - n, "(" + StrConv((iti - 4).ToString, vbWide) + ")", 35)
                End If
                ' The brace is drawn before the equations because its white tile would erase text
                ' already underneath it. At 150 px tall it covers both equations, which are 55 px
                ' apart.
                gkakko(650 + 70, m * iti + iti1 - n + 10, 150)
                gyou2(650 + 30 + 56 + iti2, m * iti + iti1 - n, na1, 20)
                gyou2(650 + 30 + 56 + iti2, m * iti + iti1 - n + 55, na2, 20)
            Else
                If box = 6 Then
                    gyou2(0, m * iti + m + iti1 - n, "(" + StrConv((iti - 4).ToString, vbWide) + ")", 35)
                End If
                gkakko(0 + 70, m * iti + m + iti1 - n + 10, 150)
                gyou2(30 + 56 + iti2, m * iti + m + iti1 - n, na1, 20)
                gyou2(30 + 56 + iti2, m * iti + m + iti1 - n + 55, na2, 20)
            End If

            ' From here the same problem is drawn on the answer sheet, where both rows come to 650
            ' + 1010 = 1660, 40 px under the answer heading at 1620.
            iti1 = 1010
            If iti Mod 2 = 0 Then
                If box = 6 Then
                    gyou2(650, m * iti + iti1 - n, "(" + StrConv((iti - 4).ToString, vbWide) + ")", 35)
                End If
            Else
                If box = 6 Then
                    gyou2(0, m * iti + m + iti1 - n, "(" + StrConv((iti - 4).ToString, vbWide) + ")", 35)
                End If
            End If

            ' Only types 5 to 9 get equations and working on the answer sheet. Any other value
            ' leaves that area with just the number.
            Select Case moniti(iti)
                Case 5
                    ' Type 5 reads the two equations again, the answer pair from monkotas, and
                    ' five fields from monstkota0. Each Substring throws if a backslash it expects
                    ' is missing.
                    st = mondai(iti)
                    bbb = st.IndexOf("\")
                    na1 = st.Substring(0, bbb)
                    na2 = st.Substring(bbb + 1)

                    st = monkotas(iti)
                    bbb = st.IndexOf("\")
                    st1 = st.Substring(0, bbb)
                    st2 = st.Substring(bbb + 1)

                    st = monstkota0(iti)
                    bbb = st.IndexOf("\")
                    st3 = st.Substring(0, bbb)         '1行目
                    st = st.Substring(bbb + 1)
                    bbb = st.IndexOf("\")
                    st4 = st.Substring(0, bbb)         '符号
                    st = st.Substring(bbb + 1)
                    bbb = st.IndexOf("\")
                    st5 = st.Substring(0, bbb)         '2行目
                    st = st.Substring(bbb + 1)
                    bbb = st.IndexOf("\")
                    st6 = st.Substring(0, bbb)         '3行目
                    st7 = st.Substring(bbb + 1)        '約分した答え
                    If iti Mod 2 = 0 Then
                        gkakko(650 + 70, m * iti + iti1 - n + 10, 150)
                        gyou2(650 + 30 + 56 + iti2, m * iti + iti1 - n, na1, 20)  '式1
                        gyou2(650 + 30 + 56 + iti2, m * iti + iti1 - n + 55, na2, 20) '式2
                        gyou2(650 + 30 + 56 + iti2 + 400, m * iti + iti1 - n + 210, st1 + "," + st2, 20)
                        ' The working starts 220 px right of the equations. Its second row carries
                        ' st4 20 px further left, and the rule under that row, at +70, runs from
                        ' +200 to +400, so st6 sits directly under it.
                        gyou2(650 + 30 + 56 + iti2 + 220, m * iti + iti1 - n, st3, 20)        '1行目
                        gyou2(650 + 30 + 56 + iti2 + 220, m * iti + iti1 - n + 30, st5, 20) '2行目
                        gyou2(650 + 30 + 56 + iti2 + 200, m * iti + iti1 - n + 30, st4, 20)
                        gyou2(650 + 30 + 56 + iti2 + 220, m * iti + iti1 - n + 60, st6, 20)    '3行目
                        ' The row at +90 is filled only when st7 differs from st6 with its outer
                        ' spaces trimmed. Otherwise it stays empty, and monstkota1 still goes at
                        ' +120.
                        If st6.Trim <> st7 Then
                            gyou2(650 + 30 + 56 + iti2 + 250 + 70, m * iti + iti1 - n + 90, st7, 20)    '約分する
                        End If
                        ' monstkota1 and monstkota2 are drawn as single lines at +120 and +150,
                        ' and the answer pair at x + 400, +210, below all of them.
                        gyou2(650 + 30 + 56 + iti2 + 250, m * iti + iti1 - n + 120, monstkota1(iti), 20)
                        gyou2(650 + 30 + 56 + iti2 + 250 + 70, m * iti + iti1 - n + 150, monstkota2(iti), 20)
                        g.DrawLine(pen1b, 650 + 30 + 56 + iti2 + 200, m * iti + iti1 - n + 70, 650 + 30 + 56 + iti2 + 400, m * iti + iti1 - n + 70)
                    Else
                        gkakko(70, m * iti + m + iti1 - n + 10, 150)
                        gyou2(30 + 56 + iti2, m * iti + m + iti1 - n, na1, 20)
                        gyou2(30 + 56 + iti2, m * iti + m + iti1 - n + 55, na2, 20)
                        ' In the left column x is 86, so the working starts at 306 and the sign at
                        ' 286. The rule runs from 286 to 486 at y 1730, and the answer pair is at
                        ' (486, 1870).
                        gyou2(30 + 56 + iti2 + 400, m * iti + m + iti1 - n + 210, st1 + "," + st2, 20)
                        gyou2(30 + 56 + iti2 + 220, m * iti + m + iti1 - n, st3, 20)        '1行目
                        gyou2(30 + 56 + iti2 + 220, m * iti + m + iti1 - n + 30, st5, 20) '2行目
                        gyou2(30 + 56 + iti2 + 200, m * iti + m + iti1 - n + 30, st4, 20)
                        gyou2(30 + 56 + iti2 + 220, m * iti + m + iti1 - n + 60, st6, 20)    '3行目
                        If st6.Trim <> st7 Then
                            gyou2(30 + 56 + iti2 + 250 + 70, m * iti + m + iti1 - n + 90, st7, 20)    '約分する
                        End If
                        gyou2(30 + 56 + iti2 + 250, m * iti + m + iti1 - n + 120, monstkota1(iti), 20)
                        gyou2(30 + 56 + iti2 + 250 + 70, m * iti + m + iti1 - n + 150, monstkota2(iti), 20)
                        g.DrawLine(pen1b, 30 + 56 + iti2 + 200, m * iti + m + iti1 - n + 70, 30 + 56 + iti2 + 400, m * iti + m + iti1 - n + 70)


                    End If

                Case 6
                    st = mondai(iti)
                    bbb = st.IndexOf("\")
                    na1 = st.Substring(0, bbb)
                    na2 = st.Substring(bbb + 1)

                    st = monkotas(iti)
                    bbb = st.IndexOf("\")
                    st1 = st.Substring(0, bbb)
                    st2 = st.Substring(bbb + 1)

                    ' Type 6 packs three lines in monstkota0. monstkota1 adds one more line at
                    ' +90, and the answer pair goes at +130.
                    st = monstkota0(iti)
                    bbb = st.IndexOf("\")
                    st3 = st.Substring(0, bbb)         '1行目
                    st = st.Substring(bbb + 1)
                    bbb = st.IndexOf("\")
                    st4 = st.Substring(0, bbb)         '2行目
                    st5 = st.Substring(bbb + 1)        '3行目
                    If iti Mod 2 = 0 Then

                        gkakko(650 + 70, m * iti + iti1 - n + 10, 150)
                        gyou2(650 + 30 + 56 + iti2, m * iti + iti1 - n, na1, 20)
                        gyou2(650 + 30 + 56 + iti2, m * iti + iti1 - n + 55, na2, 20)
                        gyou2(650 + 30 + 56 + iti2 + 400, m * iti + iti1 - n + 130, st1 + "," + st2, 20)
                        gyou2(650 + 30 + 56 + iti2 + 220, m * iti + iti1 - n, st3, 20)        '1行目
                        ' shu holds the offset of the last = in the first line, and ls11 that of
                        ' the line being placed. Starting that line shu - ls11 px further right
                        ' puts both = signs in one column. Example: "2x+y=7" gives 58 and "x=3"
                        ' gives 15, so the second line starts 43 px right.
                        shu = GyouIti(650 + 30 + 56 + iti2 + 220, m * iti + iti1 - n, st3, 20)
                        ls11 = GyouIti(650 + 30 + 56 + iti2 + 220, m * iti + iti1 - n, st4, 20)
                        gyou2(650 + 30 + 56 + iti2 + 220 + shu - ls11, m * iti + iti1 - n + 30, st4, 20)        '2行目

                        ls11 = GyouIti(650 + 30 + 56 + iti2 + 220, m * iti + iti1 - n + 60, st5, 20)
                        gyou2(650 + 30 + 56 + iti2 + 220 + shu - ls11, m * iti + iti1 - n + 60, st5, 20)        '3行目
                        ' monstkota1 is not aligned; it starts at x + 220 like the first line.
                        gyou2(650 + 30 + 56 + iti2 + 220, m * iti + iti1 - n + 90, monstkota1(iti), 20)

                    Else
                        gkakko(70, m * iti + m + iti1 - n + 10, 150)
                        gyou2(30 + 56 + iti2, m * iti + m + iti1 - n, na1, 20)
                        gyou2(30 + 56 + iti2, m * iti + m + iti1 - n + 55, na2, 20)
                        gyou2(30 + 56 + iti2 + 400, m * iti + m + iti1 - n + 130, st1 + "," + st2, 20)


                        gyou2(30 + 56 + iti2 + 220, m * iti + m + iti1 - n, st3, 20)        '1行目
                        shu = GyouIti(30 + 56 + iti2 + 220, m * iti - n + iti1, st3, 20)
                        ls11 = GyouIti(30 + 56 + iti2 + 220, m * iti - n + iti1 + m + 30, st4, 20)
                        gyou2(30 + 56 + iti2 + 220 + shu - ls11, m * iti + m + iti1 - n + 30, st4, 20)        '2行目

                        ls11 = GyouIti(30 + 56 + iti2 + 220, m * iti - n + iti1 + m + 60, st5, 20)
                        gyou2(30 + 56 + iti2 + 220 + shu - ls11, m * iti + m + iti1 - n + 60, st5, 20)        '3行目

                        gyou2(30 + 56 + iti2 + 220, m * iti + m + iti1 - n + 90, monstkota1(iti), 20)

                    End If

                Case 7
                    st = mondai(iti)
                    bbb = st.IndexOf("\")
                    na1 = st.Substring(0, bbb)
                    na2 = st.Substring(bbb + 1)

                    st = monkotas(iti)
                    bbb = st.IndexOf("\")
                    st1 = st.Substring(0, bbb)
                    st2 = st.Substring(bbb + 1)

                    ' Type 7 has two blocks of five fields, in monstkota0 and monstkota1.
                    ' monstkota2 may add two more lines.
                    st = monstkota0(iti)
                    bbb = st.IndexOf("\")
                    st3 = st.Substring(0, bbb)
                    st = st.Substring(bbb + 1)
                    bbb = st.IndexOf("\")
                    st4 = st.Substring(0, bbb)
                    st = st.Substring(bbb + 1)
                    bbb = st.IndexOf("\")
                    st5 = st.Substring(0, bbb)
                    st = st.Substring(bbb + 1)
                    bbb = st.IndexOf("\")
                    st6 = st.Substring(0, bbb)
                    st7 = st.Substring(bbb + 1)

                    st = monstkota1(iti)
                    bbb = st.IndexOf("\")
                    st8 = st.Substring(0, bbb)
                    st = st.Substring(bbb + 1)
                    bbb = st.IndexOf("\")
                    st9 = st.Substring(0, bbb)
                    st = st.Substring(bbb + 1)
                    bbb = st.IndexOf("\")
                    st10 = st.Substring(0, bbb)
                    st = st.Substring(bbb + 1)
                    bbb = st.IndexOf("\")
                    st11 = st.Substring(0, bbb)
                    st12 = st.Substring(bbb + 1)

                    ' monstkota2 is optional. When it is empty, st13 and st14 become empty
                    ' strings, and gyou2 draws nothing for them.
                    If monstkota2(iti) <> "" Then
                        st = monstkota2(iti)
                        bbb = st.IndexOf("\")
                        st13 = st.Substring(0, bbb)
                        st14 = st.Substring(bbb + 1)

                    Else
                        st13 = ""
                        st14 = ""
                    End If

                    If iti Mod 2 = 0 Then


                        gkakko(650 + 70, m * iti + iti1 - n + 10, 150)
                        gyou2(650 + 30 + 56 + iti2, m * iti + iti1 - n, na1, 20)
                        gyou2(650 + 30 + 56 + iti2, m * iti + iti1 - n + 55, na2, 20)
                        gyou2(650 + 30 + 56 + iti2 + 350, m * iti + iti1 - n + 200, st1 + "," + st2, 20)
                        gyou2(650 + 30 + 56 + iti2 + 220, m * iti + iti1 - n, st3, 20)
                        gyou2(650 + 30 + 56 + iti2 + 220, m * iti + iti1 - n + 30, st4, 20)
                        gyou2(650 + 30 + 56 + iti2 + 200, m * iti + iti1 - n + 30, st5, 20)
                        gyou2(650 + 30 + 56 + iti2 + 220, m * iti + iti1 - n + 60, st6, 20)
                        ' st7 and st12 go 250 px right of their blocks and 20 px above the third
                        ' row of each, at +40 and +140. The rules under the two blocks are at +70
                        ' and +170, from x + 200 to x + 450.
                        gyou2(650 + 30 + 56 + iti2 + 220 + 250, m * iti + iti1 - n + 60 - 20, st7, 20)
                        g.DrawLine(pen1b, 650 + 30 + 56 + iti2 + 200, m * iti + iti1 - n + 70, 650 + 30 + 56 + iti2 + 450, m * iti + iti1 - n + 70)
                        gyou2(650 + 30 + 56 + iti2 + 220, m * iti + iti1 - n + 100, st8, 20)
                        gyou2(650 + 30 + 56 + iti2 + 220, m * iti + iti1 - n + 130, st9, 20)
                        gyou2(650 + 30 + 56 + iti2 + 200, m * iti + iti1 - n + 130, st10, 20)
                        gyou2(650 + 30 + 56 + iti2 + 220, m * iti + iti1 - n + 160, st11, 20)
                        gyou2(650 + 30 + 56 + iti2 + 220 + 250, m * iti + iti1 - n + 160 - 20, st12, 20)
                        g.DrawLine(pen1b, 650 + 30 + 56 + iti2 + 200, m * iti + iti1 - n + 170, 650 + 30 + 56 + iti2 + 450, m * iti + iti1 - n + 170)

                        ' st13 and st14 sit under the equations at rows +130 and +160, to the left
                        ' of the second block.
                        gyou2(650 + 30 + 56 + iti2, m * iti + iti1 - n + 130, st13, 20)
                        gyou2(650 + 30 + 56 + iti2, m * iti + iti1 - n + 160, st14, 20)

                    Else
                        ' In the left column x is 86. The rules run from 286 to 536 at y 1730 and
                        ' 1830, and the answer pair is at (436, 1860).
                        gkakko(70, m * iti + m + iti1 - n + 10, 150)
                        gyou2(30 + 56 + iti2, m * iti + m + iti1 - n, na1, 20)
                        gyou2(30 + 56 + iti2, m * iti + m + iti1 - n + 55, na2, 20)
                        gyou2(30 + 56 + iti2 + 350, m * iti + m + iti1 - n + 200, st1 + "," + st2, 20)
                        gyou2(30 + 56 + iti2 + 220, m * iti + m + iti1 - n, st3, 20)
                        gyou2(30 + 56 + iti2 + 220, m * iti + m + iti1 - n + 30, st4, 20)
                        gyou2(30 + 56 + iti2 + 200, m * iti + m + iti1 - n + 30, st5, 20)
                        gyou2(30 + 56 + iti2 + 220, m * iti + m + iti1 - n + 60, st6, 20)
                        gyou2(30 + 56 + iti2 + 220 + 250, m * iti + m + iti1 - n + 60 - 20, st7, 20)

                        g.DrawLine(pen1b, 30 + 56 + iti2 + 200, m * iti + m + iti1 - n + 70, 30 + 56 + iti2 + 450, m * iti + m + iti1 - n + 70)
                        gyou2(30 + 56 + iti2 + 220, m * iti + m + iti1 - n + 100, st8, 20)
                        gyou2(30 + 56 + iti2 + 220, m * iti + m + iti1 - n + 130, st9, 20)
                        gyou2(30 + 56 + iti2 + 200, m * iti + m + iti1 - n + 130, st10, 20)
                        gyou2(30 + 56 + iti2 + 220, m * iti + m + iti1 - n + 160, st11, 20)
                        gyou2(30 + 56 + iti2 + 220 + 250, m * iti + m + iti1 - n + 160 - 20, st12, 20)
                        g.DrawLine(pen1b, 30 + 56 + iti2 + 200, m * iti + m + iti1 - n + 170, 30 + 56 + iti2 + 450, m * iti + m + iti1 - n + 170)

                        gyou2(30 + 56 + iti2, m * iti + m + iti1 - n + 130, st13, 20)
                        gyou2(30 + 56 + iti2, m * iti + m + iti1 - n + 160, st14, 20)


                    End If
                ' Type 8 parses the same fields as type 7, with the working 100 px further right
                ' and rules reaching 550.
                Case 8
                    st = mondai(iti)
                    bbb = st.IndexOf("\")
                    na1 = st.Substring(0, bbb)
                    na2 = st.Substring(bbb + 1)

                    st = monkotas(iti)
                    bbb = st.IndexOf("\")
                    st1 = st.Substring(0, bbb)
                    st2 = st.Substring(bbb + 1)

                    st = monstkota0(iti)
                    bbb = st.IndexOf("\")
                    st3 = st.Substring(0, bbb)
                    st = st.Substring(bbb + 1)
                    bbb = st.IndexOf("\")
                    st4 = st.Substring(0, bbb)
                    st = st.Substring(bbb + 1)
                    bbb = st.IndexOf("\")
                    st5 = st.Substring(0, bbb)
                    st = st.Substring(bbb + 1)
                    bbb = st.IndexOf("\")
                    st6 = st.Substring(0, bbb)
                    st7 = st.Substring(bbb + 1)

                    st = monstkota1(iti)
                    bbb = st.IndexOf("\")
                    st8 = st.Substring(0, bbb)
                    st = st.Substring(bbb + 1)
                    bbb = st.IndexOf("\")
                    st9 = st.Substring(0, bbb)
                    st = st.Substring(bbb + 1)
                    bbb = st.IndexOf("\")
                    st10 = st.Substring(0, bbb)
                    st = st.Substring(bbb + 1)
                    bbb = st.IndexOf("\")
                    st11 = st.Substring(0, bbb)
                    st12 = st.Substring(bbb + 1)

                    If monstkota2(iti) <> "" Then
                        st = monstkota2(iti)
                        bbb = st.IndexOf("\")
                        st13 = st.Substring(0, bbb)
                        st14 = st.Substring(bbb + 1)
                    Else
                        st13 = ""
                        st14 = ""
                    End If

                    If iti Mod 2 = 0 Then
                        gkakko(650 + 70, m * iti + iti1 - n + 10, 150)
                        gyou2(650 + 30 + 56 + iti2, m * iti + iti1 - n, na1, 20)
                        gyou2(650 + 30 + 56 + iti2, m * iti + iti1 - n + 55, na2, 20)
                        gyou2(650 + 30 + 56 + iti2 + 350, m * iti + iti1 - n + 200, st1 + "," + st2, 20)
                        gyou2(650 + 30 + 56 + iti2 + 320, m * iti + iti1 - n, st3, 20)
                        gyou2(650 + 30 + 56 + iti2 + 320, m * iti + iti1 - n + 30, st4, 20)
                        gyou2(650 + 30 + 56 + iti2 + 300, m * iti + iti1 - n + 30, st5, 20)
                        gyou2(650 + 30 + 56 + iti2 + 320, m * iti + iti1 - n + 60, st6, 20)
                        g.DrawLine(pen1b, 650 + 30 + 56 + iti2 + 300, m * iti + iti1 - n + 70, 650 + 30 + 56 + iti2 + 550, m * iti + iti1 - n + 70)
                        gyou2(650 + 30 + 56 + iti2 + 320, m * iti + iti1 - n + 100, st8, 20)
                        gyou2(650 + 30 + 56 + iti2 + 320, m * iti + iti1 - n + 130, st9, 20)
                        gyou2(650 + 30 + 56 + iti2 + 300, m * iti + iti1 - n + 130, st10, 20)
                        gyou2(650 + 30 + 56 + iti2 + 320, m * iti + iti1 - n + 160, st11, 20)
                        g.DrawLine(pen1b, 650 + 30 + 56 + iti2 + 300, m * iti + iti1 - n + 170, 650 + 30 + 56 + iti2 + 550, m * iti + iti1 - n + 170)
                        gyou2(650 + 30 + 56 + iti2, m * iti + iti1 - n + 130, st13, 20)
                        gyou2(650 + 30 + 56 + iti2, m * iti + iti1 - n + 160, st14, 20)
                    Else
                        ' In the left column the working starts at 406 and the signs at 386. The
                        ' rules run from 386 to 636 at y 1730 and 1830.
                        gkakko(70, m * iti + m + iti1 - n + 10, 150)
                        gyou2(30 + 56 + iti2, m * iti + m + iti1 - n, na1, 20)
                        gyou2(30 + 56 + iti2, m * iti + m + iti1 - n + 55, na2, 20)
                        gyou2(30 + 56 + iti2 + 350, m * iti + m + iti1 - n + 200, st1 + "," + st2, 20)
                        gyou2(30 + 56 + iti2 + 320, m * iti + m + iti1 - n, st3, 20)
                        gyou2(30 + 56 + iti2 + 320, m * iti + m + iti1 - n + 30, st4, 20)
                        gyou2(30 + 56 + iti2 + 300, m * iti + m + iti1 - n + 30, st5, 20)
                        gyou2(30 + 56 + iti2 + 320, m * iti + m + iti1 - n + 60, st6, 20)
                        g.DrawLine(pen1b, 30 + 56 + iti2 + 300, m * iti + m + iti1 - n + 70, 30 + 56 + iti2 + 550, m * iti + m + iti1 - n + 70)
                        gyou2(30 + 56 + iti2 + 320, m * iti + m + iti1 - n + 100, st8, 20)
                        gyou2(30 + 56 + iti2 + 320, m * iti + m + iti1 - n + 130, st9, 20)
                        gyou2(30 + 56 + iti2 + 300, m * iti + m + iti1 - n + 130, st10, 20)
                        gyou2(30 + 56 + iti2 + 320, m * iti + m + iti1 - n + 160, st11, 20)
                        g.DrawLine(pen1b, 30 + 56 + iti2 + 300, m * iti + m + iti1 - n + 170, 30 + 56 + iti2 + 550, m * iti + m + iti1 - n + 170)
                        gyou2(30 + 56 + iti2, m * iti + m + iti1 - n + 130, st13, 20)
                        gyou2(30 + 56 + iti2, m * iti + m + iti1 - n + 160, st14, 20)

                    End If
                Case 9
                    st = mondai(iti)
                    bbb = st.IndexOf("\")
                    na1 = st.Substring(0, bbb)
                    na2 = st.Substring(bbb + 1)

                    st = monkotas(iti)
                    bbb = st.IndexOf("\")
                    st1 = st.Substring(0, bbb)
                    st2 = st.Substring(bbb + 1)

                    ' For type 9, monstkota0 holds three lines. monstkota1 and monstkota2 are
                    ' single lines drawn 350 px to the right.
                    st = monstkota0(iti)
                    bbb = st.IndexOf("\")
                    st3 = st.Substring(0, bbb)   '1行目
                    st = st.Substring(bbb + 1)
                    bbb = st.IndexOf("\")
                    st4 = st.Substring(0, bbb)   '2行目
                    st8 = st.Substring(bbb + 1)  '3行目

                    st6 = monstkota1(iti)
                    st7 = monstkota2(iti)

                    If iti Mod 2 = 0 Then
                        gkakko(650 + 70, m * iti + iti1 - n + 10, 150)
                        gyou2(650 + 30 + 56 + iti2, m * iti + iti1 - n, na1, 20)
                        gyou2(650 + 30 + 56 + iti2, m * iti + iti1 - n + 55, na2, 20)
                        gyou2(650 + 30 + 56 + iti2 + 160, m * iti + iti1 - n, st3, 20)
                        ' The first line uses su 20 and the next two su 35, all aligned on the
                        ' first line's last =, as in type 6. The rows here are 50 px apart instead
                        ' of 30.
                        shu = GyouIti(650 + 30 + 56 + iti2 + 160, m * iti + iti1 - n, st3, 20)
                        ls11 = GyouIti(650 + 30 + 56 + iti2 + 160, m * iti + iti1 - n + 50, st4, 35)
                        gyou2(650 + 30 + 56 + iti2 + shu - ls11 + 160, m * iti + iti1 - n + 50, st4, 35)
                        ls11 = GyouIti(650 + 30 + 56 + iti2 + 160, m * iti + iti1 - n + 100, st8, 35)

                        gyou2(650 + 30 + 56 + iti2 + shu - ls11 + 160, m * iti + iti1 - n + 100, st8, 35)

                        ' st6 and st7 go 350 px right, at rows +50 and +100, without alignment,
                        ' and the answer pair goes at +150 below them.
                        gyou2(650 + 30 + 56 + iti2 + 350, m * iti + iti1 - n + 50, st6, 35)
                        gyou2(650 + 30 + 56 + iti2 + 350, m * iti + iti1 - n + 100, st7, 35)

                        gyou2(650 + 30 + 56 + iti2 + 350, m * iti + iti1 - n + 150, st1 + "," + st2, 35)  'ここの座標は答えと約分した整数

                    Else
                        gkakko(70, m * iti + m + iti1 - n + 10, 150)
                        gyou2(30 + 56 + iti2, m * iti + m + iti1 - n, na1, 20)
                        gyou2(30 + 56 + iti2, m * iti + m + iti1 - n + 55, na2, 20)
                        gyou2(30 + 56 + iti2 + 160, m * iti + m + iti1 - n, st3, 20)
                        ' In the left column the first working line starts at x 86 + 160 = 246 and
                        ' y 1660.
                        shu = GyouIti(30 + 56 + iti2 + 160, m * iti + m + iti1 - n, st3, 20)
                        ls11 = GyouIti(30 + 56 + iti2 + 160, m * iti + m + iti1 - n + 50, st4, 35)
                        gyou2(30 + 56 + iti2 + shu - ls11 + 160, m * iti + m + iti1 - n + 50, st4, 35)
                        ls11 = GyouIti(30 + 56 + iti2 + 160, m * iti + m + iti1 - n + 100, st8, 35)
                        gyou2(30 + 56 + iti2 + shu - ls11 + 160, m * iti + m + iti1 - n + 100, st8, 35)
                        gyou2(30 + 56 + iti2 + 350, m * iti + m + iti1 - n + 50, st6, 35)
                        gyou2(30 + 56 + iti2 + 350, m * iti + m + iti1 - n + 100, st7, 35)
                        gyou2(30 + 56 + iti2 + 350, m * iti + m + iti1 - n + 150, st1 + "," + st2, 35)  'ここの座標は答えと約分した整数

                    End If
            End Select

        Next
        ' The PictureBox shows img itself, and printing and the clipboard copy read it from here,
        ' so all drawing must be finished first.
        PictureBox1.Image = img
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        ' The picture is copied only after the user confirms with Yes; No leaves the clipboard
        ' untouched.
        Dim dr As DialogResult = MessageBox.Show( _
            "クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, _
            MessageBoxIcon.Information)


        If dr = DialogResult.Yes Then
            With PictureBox1
                'クリップボードに画像をコピーする
                If Not (.Image Is Nothing) Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
