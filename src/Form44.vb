' Builds a two-part sheet as one 1310 by 1940 bitmap and shows it in PictureBox1. The upper part
' holds a heading and four numbered entries, and the same entries are drawn again from y 1040
' under a heading ending in 解答, with extra answer text. Form44_Load picks the font set, copies the
' data arrays from Form41, then calls gyou2 for each piece of text. gyou2 draws on img through the
' shared Graphics g and treats marker characters as fractions, radicals, exponents and tall
' brackets. gyou23 and kakko draw the same kind of content on the smaller img3. Button1_Click and
' pd_PrintPage print the finished image scaled to the page margins, and PictureBox1_Click copies
' it to the clipboard.
Imports System.Drawing.Printing

Public Class Form44
    ''' <summary>
    ''' kakko, gkakko, gyou2 and gyou23 each declare a local memoryImage that shadows this field, so
    ''' their scratch bitmaps never go through it.
    ''' </summary>
    Private memoryImage As Bitmap
    ''' <summary>
    ''' Public bitmap and Graphics pair, the same 1310 by 1940 size as img; the drawing code in this
    ''' class writes to img instead.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the sheet itself. Form44_Load paints it white, gyou2 and gkakko draw on it through g,
    ''' and it then becomes PictureBox1.Image, which both printing and the clipboard copy read.
    ''' Content from y 1040 down belongs to the part drawn with the answer heading.
    ''' </summary>
    Private img As New Bitmap(1310, 1940)
    Private g As Graphics = Graphics.FromImage(img)
    Private img2 As New Bitmap(600, 600)
    Private g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is a separate 300 by 600 target that gyou23 and kakko draw on through g3 rather than on
    ''' img.
    ''' </summary>
    Private img3 As New Bitmap(300, 600)
    Private g3 As Graphics = Graphics.FromImage(img3)
    Private pic As New Bitmap(600, 600)
    Private pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' The plain and bold pairs below are copied into fonttype1 to fonttype4 by Form44_Load. fntc
    ''' is used directly by the brace helpers, fnti by $ runs, fnt by the root sign and fntt by the
    ''' small 2 under a root.
    ''' </summary>
    Private fntcm As New Font("Times New Roman", 23)
    Private fnts As New Font("ＭＳ Ｐ明朝", 16)
    Private fnt As New Font("ＭＳ 明朝", 20)
    Private fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Private fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Private fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Private fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fntc As New Font("Times New Roman", 26)
    Private fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Private fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Private fntg As New Font("ＭＳ 明朝", 16)
    Private fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Private fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Private fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Private fntt As New Font("ＭＳ Ｐゴシック", 12)
    Private fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Private fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b, one pixel black, draws every fraction bar, root overbar, arc, item line and name box
    ''' in this class.
    ''' </summary>
    Private pen1b As New Pen(Color.Black, 1)
    Private pen2b As New Pen(Color.Black, 2)
    Private pen3b As New Pen(Color.Black, 3)
    Private pen4b As New Pen(Color.Black, 4)
    Private hpen As New Pen(Color.Black, 1)
    Private npen As New Pen(Color.Black, 1)
    Private pen1r As New Pen(Color.Red, 1)
    Private rnd As New Random()
    ''' <summary>
    ''' Form44_Load fills these four arrays from Form41 for indices 0 to 100. moniti(1) selects the
    ''' layout, with 1 or 4 drawn, and moniti(10) = 3 lengthens the line under layout 4 entries by
    ''' 30 pixels.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    ''' <summary>
    ''' mondai has 121 slots, but only 0 to 100 are copied. Index 0 is the text at the top of each
    ''' half, and 7 to 10 are the four numbered entries.
    ''' </summary>
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Set by Form44_Load before any drawing: 1 is the body font, 2 the small font for exponents, 3
    ''' the italic Times face for letters, 4 the heading font. gyou2 and gyou23 pass them straight
    ''' to DrawString, so they must be assigned before either runs.
    ''' </summary>
    Private fonttype1 As Font
    Private fonttype2 As Font
    Private fonttype3 As Font
    Private fonttype4 As Font

    ''' <summary>
    ''' Counts bytes in the Shift_JIS encoding, so one character gives 1 if it is single-byte and 2
    ''' if it is double-byte. gyou2 and gyou23 compare this count with the string length to choose a
    ''' narrow or wide advance. Example: "A" gives 1, a kanji gives 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is larger than its
    ''' length. Example: sRight("abcdef", 2) is "ef" and sRight("abc", 5) is "abc". A negative
    ''' iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is larger than its
    ''' length. Example: sLeft("abcdef", 3) is "abc".
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Printing is driven by the PrintPage event, and pd_PrintPage draws the whole sheet on a
        ' single page.
        Dim pd As New System.Drawing.Printing.PrintDocument()
        '印刷するときに発生するイベントハンドラを追加
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        '印刷設定ダイアログの表示
        Dim dlg As New PrintDialog()
        ' Attaching the document lets the printer chosen in the dialog go into pd's settings
        ' before Print runs.
        dlg.Document = pd

        Dim setdlg As New PageSetupDialog()
        ' Once Document is set, the dialog's PageSettings are pd's default page settings, so the
        ' margins set next become the starting values shown in the dialog.
        setdlg.Document = pd
        ' Margins are in hundredths of an inch, so 150 is 1.5 inches on each side. pd_PrintPage
        ' fits the image inside the margin rectangle these produce.
        setdlg.PageSettings.Margins.Top = 150
        setdlg.PageSettings.Margins.Bottom = 150
        setdlg.PageSettings.Margins.Right = 150
        setdlg.PageSettings.Margins.Left = 150

        ' The printer dialog comes first and page setup second. Cancelling either one skips
        ' printing.
        If dlg.ShowDialog() = DialogResult.OK Then
            If setdlg.ShowDialog() = DialogResult.OK Then
                '印刷する
                pd.Print()
            End If

        End If

    End Sub

    Private Sub pd_PrintPage(ByVal sender As Object,
        ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' The page image is scaled to fit the margin rectangle, keeping its 1310:1940 shape.
        ' Example: Letter paper with 1.5 inch margins gives 550x800 hundredths of an inch, so
        ' the sheet prints 540 wide.
        Dim rect As Rectangle = e.MarginBounds
        ' Reads whatever PictureBox1 currently shows, which Form44_Load sets to img, so both
        ' halves of the sheet print together on one page.
        Dim pimg As Image = PictureBox1.Image
        ' VB's / returns a Double even for Integer operands, so the ratios keep their fractions.
        ' Math.Min picks the tighter axis so that both width and height fit.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        ' X and Y stay at the margin corner, so the image is anchored top-left inside the margins
        ' rather than centred; the rounded size keeps the 1310:1940 shape.
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        '倍率を設定して描画する
        e.Graphics.DrawImage(PictureBox1.Image, rect)
        '1ページだけ印刷する
        e.HasMorePages = False
    End Sub


    ''' <summary>
    ''' Draws a "{" in fntc into a 30 by 60 white scratch bitmap, then stretches it onto img3 at 30
    ''' pixels wide and bai pixels tall, so bai sets the brace height. The -10 and -13 shifts line
    ''' the glyph up with the text point. The opaque white fill is stretched too, so whatever img3
    ''' held there is covered. Example: kakko(100, 50, 120) covers x 90 to 120 and y 37 to 157.
    ''' </summary>
    Public Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim memoryImage As New Bitmap(30, 60) : 
        Dim mg As Graphics = Graphics.FromImage(memoryImage)
        mg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        mg.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(memoryImage, xx - 10, yy - 13, 30, bai)
        ' A new scratch bitmap is made on every call and released here.
        mg.Dispose()
        memoryImage.Dispose()
    End Sub

    ''' <summary>
    ''' Same brace as kakko, but drawn onto img through g so it lands on the printed sheet. The
    ''' stretched white rectangle likewise covers what lies beneath it.
    ''' </summary>
    Public Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim memoryImage As New Bitmap(30, 60) : 
        Dim mg As Graphics = Graphics.FromImage(memoryImage)
        mg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        mg.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(memoryImage, xx - 10, yy - 13, 30, bai)
        mg.Dispose()
        memoryImage.Dispose()
    End Sub


    ''' <summary>
    ''' Draws st on img from (xx, yy). It reads st one character at a time from the front and moves
    ''' a pen offset, xxend, to the right. su limits a line to su double-byte characters, with
    ''' mojicount counting narrow characters as 1 and wide ones as 2, or to 27 * su pixels. $,
    ''' &amp;, @, ¢ and # open delimited runs that are drawn as a unit and need a matching closer
    ''' later in st. The other markers draw exponents, stacked signs or tall brackets.
    ''' </summary>
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim xxend As Integer
        Dim mojicount As Integer
        Dim margin As Integer
        Dim yyend As Integer
        ' Scratch area for tall brackets. Each use refills it white, draws one glyph and stretches
        ' it to 50 by 200 on img, doubling its height.
        Dim memoryImage As New Bitmap(50, 100) : Dim mg As Graphics = Graphics.FromImage(memoryImage)
        ' kok lowers denominator characters by 4 pixels. Þ turns it on, Ý turns it off, and a ß or
        ' á in a denominator turns it on for the rest of the call, so later fractions keep the
        ' lower position.
        Dim kok As Boolean
        kok = False
        ' Vertical distance between wrapped lines.
        margin = 40
        ' yy moves down 12 once, so numerators and raised exponents drawn at yy - 12 sit at the
        ' caller's y, and denominators at yy + 11 sit 23 pixels lower.
        yy = 12 + yy
        xxend = 0 : mojicount = 0
        Dim Index, iword, oldend, iruui, xxpos, sqrt1, xx2, xx3, xx4, xxlast, rootx, rootlen, ten, iv, irui As Integer
        Dim words, word2, words2, roots, newbun As String
        ' The pass count is fixed from the starting length of st, and each pass removes the first
        ' character at its end. A run handled in one pass pads st with spaces so that later Remove
        ' calls still find characters, and the leftover passes move the pen over that padding.
        For Index = 1 To st.Length
            ' Þ and Ý draw nothing; they only switch kok and use up a pass.
            If Strings.Left(st, 1) = "Þ" Then
                kok = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                kok = False
            ElseIf (Strings.Left(st, 1) >= "a" And Strings.Left(st, Index) < "{") Then
                ' Characters passing this test are drawn in fonttype3, 4 pixels above plain text;
                ' m and w take 22 pixels and the others 15.
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + xxend, yy - 6 + 2)
                If (Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w") Then xxend = xxend + 22 Else xxend = xxend + 15
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' $...$ draws the enclosed text with fnti in one call. Example: for "$ab$rest", st
                ' becomes "ab$rest" plus three spaces and roots is "ab". The next Remove leaves
                ' "$rest" plus padding, and the closing $ goes at the end of the pass.
                st = st.Remove(0, 1) + "   "
                iword = st.IndexOf("$")
                roots = Strings.Left(st, iword)
                words2 = ""
                ' Pads with two more spaces than the run length, making up for the characters this
                ' single pass consumes.
                For irui = 1 To roots.Length + 2
                    words2 = words2 + " "
                Next
                st = st.Remove(0, iword) + words2
                g.DrawString(roots, fnti, Brushes.Black, xx + xxend + 3, yy)
                ' Charges 32 pixels and one count per enclosed character.
                xxend = xxend + roots.Length * 32
                mojicount = mojicount + roots.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó raise a small 2 or 3 in fonttype2 by 12 pixels as an exponent, taking 12
                ' pixels of width.
                g.DrawString("2", fonttype2, Brushes.Black, xx + xxend + 3, yy - 12)
                xxend = xxend + 12
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + xxend + 3, yy - 12)
                xxend = xxend + 12
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ' ~ and ¡ draw a small 3 or 4 on the baseline instead of raising it.
                g.DrawString("3", fonttype2, Brushes.Black, xx + xxend + 3, yy)
                xxend = xxend + 12
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + xxend + 3, yy)
                xxend = xxend + 12
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Í, Ì, Ú and Ù draw (, ), { and } at double height so they can span a fraction.
                ' The -7 and -4 offsets pull each glyph toward the left of the scratch area. The
                ' stretched white fill blanks a 50 by 200 area of img starting 12 pixels above yy,
                ' erasing anything already drawn there.
                mg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                mg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(memoryImage, xx + xxend + 5, yy - 12, 50, 200)
                xxend = xxend + 11
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                mg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                mg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(memoryImage, xx + xxend + 3, yy - 12, 50, 200)
                ' 14 - 5 + 3 is 12, so closing brackets advance one pixel more than opening ones,
                ' which take 11.
                xxend = xxend + 14 - 5 + 3
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                mg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                mg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(memoryImage, xx + xxend + 5, yy - 12, 50, 200)
                xxend = xxend + 11
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                mg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                mg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(memoryImage, xx + xxend + 3, yy - 12, 50, 200)
                xxend = xxend + 14 - 5 + 3
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' &...& draws a root. The √ always uses fnt, whatever font set was chosen, and
                ' then each enclosed character is placed by class. Letters take 18 pixels. ^
                ' becomes a small 2 taking 10. Characters from ' through 9, which include digits,
                ' parentheses, + and -, take 15. Everything else takes 23.
                st = st.Remove(0, 1) + "   "
                iword = st.IndexOf("&")
                roots = Strings.Left(st, iword)
                words2 = ""
                For iv = 1 To roots.Length + 2
                    words2 = words2 + " "
                Next
                st = st.Remove(0, iword) + words2
                g.DrawString("√", fnt, Brushes.Black, xx + xxend + 3, yy)
                xxend = xxend + 19
                mojicount = mojicount + 1
                newbun = roots
                For ten = 1 To roots.Length
                    If (Strings.Left(newbun, 1) >= "a" And Strings.Left(newbun, Index) < "{") Then
                        g.DrawString(Strings.Left(newbun, 1), fonttype3, Brushes.Black, xx + xxend, yy - 6 + 3)
                        If (Strings.Left(newbun, 1) = "m" Or Strings.Left(st, 1) = "w") Then xxend = xxend + 18 Else xxend = xxend + 18
                        mojicount = mojicount + 1
                    ElseIf Strings.Left(newbun, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + xxend, yy)
                        xxend = xxend + 10
                        mojicount = mojicount + 1
                    ElseIf (Strings.Left(newbun, 1) >= "'") And (Strings.Left(newbun, 1) < ":") Then
                        g.DrawString(Strings.Left(newbun, 1), fonttype1, Brushes.Black, xx + xxend, yy - 6 + 7)
                        xxend = xxend + 15
                        mojicount = mojicount + 1
                    Else
                        g.DrawString(Strings.Left(newbun, 1), fonttype1, Brushes.Black, xx + xxend, yy - 6 + 7)
                        xxend = xxend + 23
                        mojicount = mojicount + 1
                    End If
                    ' Shifts newbun so that the tests always look at the next enclosed character.
                    newbun = newbun.Remove(0, 1)
                Next
                ' The overbar starts 16 pixels per enclosed character back from the pen, plus 10,
                ' and ends 5 past the pen. Example: with xxend 0 before "&23&", the √ moves it to
                ' 19 and the digits move it to 49, so the bar spans xx + 27 to xx + 54 at yy + 1.
                g.DrawLine(pen1b, xx + xxend - roots.Length * 16 + 10, yy + 1, xx + xxend + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                ' @...@ draws the enclosed text as one string in fonttype1, charged 16 pixels and
                ' one count per character, with no decoration.
                st = st.Remove(0, 1) + "   "
                iword = st.IndexOf("@")
                roots = Strings.Left(st, iword)
                words2 = ""
                For iv = 1 To roots.Length + 2
                    words2 = words2 + " "
                Next
                st = st.Remove(0, iword) + words2
                g.DrawString(roots, fonttype1, Brushes.Black, xx + xxend + 3, yy)

                xxend = xxend + roots.Length * 16
                mojicount = mojicount + roots.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                ' ¢...¢ is like @ but adds an arc above the text. From 185 to 355 degrees,
                ' measured clockwise in GDI+, is the upper part of a 10-pixel-tall ellipse. The
                ' ellipse is 24 wide for exactly two characters and 36 for any other length.
                st = st.Remove(0, 1) + "   "
                iword = st.IndexOf("¢")
                roots = Strings.Left(st, iword)
                words2 = ""
                For iv = 1 To roots.Length + 2
                    words2 = words2 + " "
                Next
                st = st.Remove(0, iword) + words2
                g.DrawString(roots, fonttype1, Brushes.Black, xx + xxend + 3, yy)
                If roots.Length = 2 Then
                    g.DrawArc(pen1b, xx + xxend + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + xxend + 8, yy - 2, 36, 10, 185, 170)
                End If
                xxend = xxend + roots.Length * 16
                mojicount = mojicount + roots.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks + 2 pixels above and - 8 pixels below the baseline in one 17-pixel
                ' cell.
                g.DrawString("+", fonttype1, Brushes.Black, xx + xxend + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + xxend + 3, yy + 8)
                xxend = xxend + 17
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ' ^ draws a small 2 at the text's own height, whereas Ò raises it.
                g.DrawString("2", fonttype2, Brushes.Black, xx + xxend + 3, yy)
                xxend = xxend + 12
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + xxend + 3, yy - 12)
                xxend = xxend + 12
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + xxend + 3, yy - 12)
                xxend = xxend + 12
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' #top/bottom# is a fraction. word2 takes the text before /, and words takes the
                ' text up to the closing #. The long space runs, one of them containing a
                ' full-width space, pad st for the remaining passes. Example: "#1/12#" gives word2
                ' "1" and words "12", and the closing # is removed at the end of the pass.
                st = st.Remove(0, 1) + "  "
                iword = st.IndexOf("/")
                word2 = Strings.Left(st, iword)
                st = st.Remove(0, iword + 1) + "                   　  "

                iword = st.IndexOf("#")
                words = Strings.Left(st, iword)
                st = st.Remove(0, iword) + "                    　 "
                ' Two pixels of space before every fraction.
                xxend = xxend + 2
                ' A top of 0 prints just 0, and a bottom of 1 prints the top inline at 15 pixels
                ' per character. Neither case draws a bar.
                If word2 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + xxend, yy)
                    xxend = xxend + 15
                    mojicount = mojicount + 1
                ElseIf words = "1" Then
                    g.DrawString(word2, fonttype1, Brushes.Black, xx + xxend, yy)
                    xxend = xxend + word2.Length * 15
                    mojicount = mojicount + word2.ToString.Length

                ElseIf (word2.ToString.Length < words.ToString.Length) Then
                    oldend = 7 * (words.ToString.Length - word2.ToString.Length)

                    xxpos = xx + xxend + 5
                    ' The root trackers restart at zero for every fraction so that a root in an
                    ' earlier fraction does not affect this one.
                    sqrt1 = 0 : xx3 = 0 : xxlast = 0 : xx4 = 0 : xx2 = 0

                    For iv = 0 To word2.Length - 1
                        ' A √ in the top records rootx, where the overbar starts, and rootlen, the
                        ' number of characters from the √ to the end, which sets the bar length
                        ' after the loop.
                        If word2.Substring(iv, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xxpos + oldend, yy - 12)
                            xx3 = xxpos + 15 + 5
                            xxpos = xxpos + 15 + 2
                            sqrt1 = 6
                            xx4 = 2
                            rootx = xxpos
                            rootlen = word2.Length - word2.IndexOf("√")
                        ElseIf word2.Substring(iv, 1) = "Æ" Then
                            ' Æ in the top stacks + and - like the inline case, but raised into
                            ' the top row.
                            g.DrawString("+", fonttype1, Brushes.Black, xxpos + oldend, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, xxpos + oldend, yy - 4)
                            xxpos = xxpos + 14
                        ElseIf word2.Substring(iv, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xxpos + oldend + 4, yy - 12)
                            xxpos = xxpos + 10
                        Else
                            ' Top letters use fonttype3 lifted 3 pixels, and other characters use
                            ' fonttype1; each takes 14 pixels.
                            If (word2.Substring(iv, 1) >= "a") And (word2.Substring(iv, 1) <= "z") Then
                                g.DrawString(word2.Substring(iv, 1), fonttype3, Brushes.Black, xxpos + oldend, yy - 12 - 5 + 2)

                            Else
                                g.DrawString(word2.Substring(iv, 1), fonttype1, Brushes.Black, xxpos + oldend, yy - 12)
                            End If
                            xxpos = xxpos + 14
                        End If
                        If sqrt1 = 6 Then
                            ' After a root, each + or - sets xx2 to 5 pixels into that sign's
                            ' cell. A later sign overwrites an earlier one, and the longer-top
                            ' branch stops the overbar at xx2.
                            If word2.Substring(iv, 1) = "+" Or word2.Substring(iv, 1) = "-" Then xx2 = xxpos + 5 - 14
                        End If
                    Next
                    ' The overbar covers 15 pixels per character from the √ on, minus 7, just
                    ' right of the root sign.
                    If word2.IndexOf("√") >= 0 Then g.DrawLine(pen1b, rootx + oldend, yy - 11, rootx + oldend + 15 * rootlen - 7, yy - 11)
                    '分母
                    For iword = 0 To words.Length - 1
                        ' Bottom characters go 15 pixels apart at yy + 11, and letters use
                        ' fonttype3 lifted 3 pixels.
                        If (words.Substring(iword, 1) >= "a") And (words.Substring(iword, 1) <= "z") Then
                            g.DrawString(words.Substring(iword, 1), fonttype3, Brushes.Black, xx + xxend + 5 + 15 * iword, 23 + yy - 12 - 5 + 2)

                        Else
                            If (words.Substring(iword, 1)) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + xxend + 5 + 15 * iword, 23 + yy - 12 + 2)
                            ElseIf (words.Substring(iword, 1)) = "ß" Then
                                ' ß and á draw a root sign in the bottom row with an overbar 10 or
                                ' 25 pixels long at yy + 16, starting 25 pixels right of the
                                ' sign's left edge. They set kok so that the following characters
                                ' drop 4 pixels under the bar.
                                g.DrawString("√", fonttype1, Brushes.Black, xx + xxend + 5 + 15 * iword, 23 + yy - 8)
                                kok = True
                                g.DrawLine(pen1b, xx + xxend + 15 + 15 * (iword + 1), 25 + yy - 9, xx + xxend + 15 + 15 * (iword + 1) + 10, 25 + yy - 9)
                            ElseIf (words.Substring(iword, 1)) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + xxend + 5 + 15 * iword, 23 + yy - 8)
                                kok = True
                                g.DrawLine(pen1b, xx + xxend + 15 + 15 * (iword + 1), 25 + yy - 9, xx + xxend + 15 + 15 * (iword + 1) + 25, 25 + yy - 9)

                            Else
                                If kok = False Then
                                    g.DrawString(words.Substring(iword, 1), fonttype1, Brushes.Black, xx + xxend + 5 + 15 * iword, 23 + yy - 12)
                                Else
                                    g.DrawString(words.Substring(iword, 1), fonttype1, Brushes.Black, xx + xxend + 5 + 15 * iword, 23 + yy - 8)
                                End If


                            End If
                        End If
                    Next

                    ' The bar is 13 pixels per bottom character plus 5 and is drawn 8 pixels
                    ' longer. Example: "#1/12#" gives iruui 31, a bar from X + 5 to X + 44, the
                    ' pen moving 43 pixels, and the count growing by 3.
                    iruui = words.ToString.Length * 13 + 5


                    g.DrawLine(pen1b, xx + xxend + 5, 25 + yy - 12, xx + xxend + iruui + 5 + 8, 25 + yy - 12)
                    xxend = xxend + iruui + 7 + 5
                    mojicount = mojicount + words.ToString.Length + 1


                Else

                    ' When the top is at least as long, the top starts at the left edge and the
                    ' bottom moves right by oldend, plus xx4 = 2 when the top has a root. Example:
                    ' "#12/5#" puts the 5 at X + 12, draws the bar from X + 5 to X + 40, and moves
                    ' the pen 40 pixels.
                    oldend = 7 * (word2.ToString.Length - words.ToString.Length)

                    xxpos = xx + xxend + 5
                    sqrt1 = 0 : xx3 = 0 : xxlast = 0 : xx4 = 0 : xx2 = 0

                    For iv = 0 To word2.Length - 1
                        If word2.Substring(iv, 1) = "√" Then
                            ' In this branch the √ is drawn without oldend, since only the bottom
                            ' is shifted.
                            g.DrawString("√", fonttype1, Brushes.Black, xxpos, yy - 12)
                            xx3 = xxpos + 15 + 5
                            xxpos = xxpos + 15 + 2
                            sqrt1 = 6
                            xx4 = 2
                        ElseIf word2.Substring(iv, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, xxpos, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, xxpos, yy - 4)
                            xxpos = xxpos + 14

                        ElseIf word2.Substring(iv, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xxpos + 4, yy - 12)
                            xxpos = xxpos + 10
                        Else
                            If (word2.Substring(iv, 1) >= "a") And (word2.Substring(iv, 1) <= "z") Then
                                g.DrawString(word2.Substring(iv, 1), fonttype3, Brushes.Black, xxpos, yy - 12 - 5)

                            Else
                                g.DrawString(word2.Substring(iv, 1), fonttype1, Brushes.Black, xxpos, yy - 12)
                            End If
                            xxpos = xxpos + 14
                        End If
                        If sqrt1 = 6 Then
                            If word2.Substring(iv, 1) = "+" Or word2.Substring(iv, 1) = "-" Then xx2 = xxpos + 5 - 14
                        End If
                    Next

                    ' With a root, the overbar runs from xx3, just after the √, to the last + or -
                    ' seen after it if there was one, otherwise to 5 pixels past the last top
                    ' character.
                    If sqrt1 = 6 Then
                        xxlast = xxpos + 5
                        If xxlast > xx2 And xx2 > 0 Then
                            g.DrawLine(pen1b, xx3, yy - 11, xx2, yy - 11)
                        Else
                            g.DrawLine(pen1b, xx3, yy - 11, xxlast, yy - 11)
                        End If
                    End If


                    For iword = 0 To words.Length - 1
                        If (words.Substring(iword, 1) >= "a") And (words.Substring(iword, 1) <= "z") Then

                            g.DrawString(words.Substring(iword, 1), fonttype3, Brushes.Black, xx + xxend + 5 + oldend + (xx4) + 15 * iword, 23 + yy - 12 - 5 + 2)

                        Else
                            If (words.Substring(iword, 1)) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + xxend + 5 + oldend + (xx4) + 15 * iword, 23 + yy - 12 + 2)
                            ElseIf (words.Substring(iword, 1)) = "ß" Then

                                g.DrawString("√", fonttype1, Brushes.Black, xx + xxend + 5 + oldend + (xx4) + 15 * iword, 23 + yy - 8)
                                kok = True
                                g.DrawLine(pen1b, xx + xxend + 15 + oldend + (xx4) + 15 * (iword + 1), 25 + yy - 9, xx + xxend + 15 + oldend + (xx4) + 15 * (iword + 1) + 10, 25 + yy - 9)
                            ElseIf (words.Substring(iword, 1)) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + xxend + 5 + oldend + (xx4) + 15 * iword, 23 + yy - 8)
                                kok = True
                                g.DrawLine(pen1b, xx + xxend + 15 + oldend + (xx4) + 15 * (iword + 1), 25 + yy - 9, xx + xxend + 15 + oldend + (xx4) + 15 * (iword + 1) + 25, 25 + yy - 9)

                            Else
                                If kok = False Then
                                    g.DrawString(words.Substring(iword, 1), fonttype1, Brushes.Black, xx + xxend + 5 + oldend + (xx4) + 15 * iword, 23 + yy - 12)
                                Else
                                    g.DrawString(words.Substring(iword, 1), fonttype1, Brushes.Black, xx + xxend + 5 + oldend + (xx4) + 15 * iword, 23 + yy - 8)
                                End If
                            End If
                        End If
                    Next
                    ' The bar is 14 pixels per top character plus 5 and is widened by sqrt1, which
                    ' is 6 when a root was drawn.
                    iruui = word2.ToString.Length * 14 + 5

                    g.DrawLine(pen1b, xx + xxend + 5, 25 + yy - 12, xx + xxend + iruui + 7 + sqrt1, 25 + yy - 12)
                    ' The pen moves past the bar plus 7 pixels, and the fraction counts as one
                    ' more than its top length.
                    xxend = xxend + iruui + 7 + 5 + sqrt1 - 5
                    mojicount = mojicount + word2.ToString.Length + 1
                End If
            Else

                ' Any other character is drawn in fonttype1 on the baseline.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + xxend, yy)

                ' Characters that are single-byte in Shift_JIS advance 14 pixels and count 1.
                ' Double-byte ones advance 28 and count 2, except °, which advances only 12 but
                ' still counts 2.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    xxend = xxend + 14
                    mojicount = mojicount + 1
                Else
                    If Strings.Left(st, 1) = "°" Then

                        xxend = xxend + 12
                    Else
                        xxend = xxend + 28
                    End If
                    mojicount = mojicount + 2
                End If
            End If
            ' Wraps when mojicount reaches 2 * su or the pen passes 27 * su pixels. Example: su =
            ' 20 allows 20 double-byte characters (mojicount 40) or 540 pixels, whichever comes
            ' first.
            If mojicount >= su * 2 Or xxend > 27 * su Then
                ' Mid is 1-based, so this checks the character after the current one. A following
                ' 。, ，, , or ｡ is drawn at the end of this line and dropped from st, so these
                ' marks do not open the next line. The appended space keeps the fixed pass count
                ' covered.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xxend, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                yyend = xxend
                mojicount = 0
                ' The next line starts 40 pixels lower at the original xx.
                yy = yy + margin
                xxend = 0
            End If
            ' Removes the character handled in this pass, or the closing marker of a run.
            st = st.Remove(0, 1)
        Next
        mg.Dispose()
        memoryImage.Dispose()
    End Sub

    ''' <summary>
    ''' Same layout rules as gyou2, but drawn on img3 through g3, with these differences. There are
    ''' no Þ or Ý markers and no kok. The letter test is a through z inclusive. Letters under a
    ''' &amp; root use fntcc and other root characters use fnt instead of the chosen set. Bottom
    ''' rows have no ^, ß or á cases.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim xxend As Integer
        Dim mojicount As Integer
        Dim margin As Integer
        Dim yyend As Integer
        ' Per-call scratch bitmap for the double-height brackets, refilled white before each
        ' glyph.
        Dim memoryImage As New Bitmap(50, 100) : Dim mg As Graphics = Graphics.FromImage(memoryImage)
        margin = 40
        yy = 12 + yy
        xxend = 0 : mojicount = 0
        Dim Index, iword, oldend, iruui, xxpos, sqrt1, xx2, xx3, xx4, xxlast, rootx, rootlen, ten, iv, irui As Integer
        Dim words, word2, words2, roots, newbun As String
        ' The pass count is fixed from the starting length, so delimited runs pad st just as in
        ' gyou2.
        For Index = 1 To st.Length
            ' Letters from a to z are drawn in fonttype3, 4 pixels above the baseline; m and w
            ' take 22 pixels and the others 15.
            If (Strings.Left(st, 1) >= "a") And (Strings.Left(st, 1) <= "z") Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + xxend, yy - 6 + 2)
                If (Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w") Then xxend = xxend + 22 Else xxend = xxend + 15
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' Requires a closing $; without one, IndexOf returns -1 and Strings.Left throws.
                st = st.Remove(0, 1) + "   "
                iword = st.IndexOf("$")
                roots = Strings.Left(st, iword)
                words2 = ""
                For irui = 1 To roots.Length + 2
                    words2 = words2 + " "
                Next
                st = st.Remove(0, iword) + words2
                g3.DrawString(roots, fnti, Brushes.Black, xx + xxend + 3, yy)
                xxend = xxend + roots.Length * 32
                mojicount = mojicount + roots.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xxend + 3, yy - 12)
                xxend = xxend + 12
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xxend + 3, yy - 12)
                xxend = xxend + 12
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xxend + 3, yy)
                xxend = xxend + 12
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + xxend + 3, yy)
                xxend = xxend + 12
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                mg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                mg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(memoryImage, xx + xxend + 5, yy - 12, 50, 200)
                xxend = xxend + 11
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                mg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                mg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(memoryImage, xx + xxend + 3, yy - 12, 50, 200)
                xxend = xxend + 14 - 5 + 3
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                mg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                mg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(memoryImage, xx + xxend + 5, yy - 12, 50, 200)
                xxend = xxend + 11
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                mg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                mg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(memoryImage, xx + xxend + 3, yy - 12, 50, 200)
                xxend = xxend + 14 - 5 + 3
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' The root sign uses fnt, and the enclosed text is drawn character by character
                ' with the same widths as in gyou2.
                st = st.Remove(0, 1) + "   "
                iword = st.IndexOf("&")
                roots = Strings.Left(st, iword)
                words2 = ""
                For iv = 1 To roots.Length + 2
                    words2 = words2 + " "
                Next
                st = st.Remove(0, iword) + words2
                g3.DrawString("√", fnt, Brushes.Black, xx + xxend + 3, yy)
                xxend = xxend + 19
                mojicount = mojicount + 1
                newbun = roots
                For ten = 1 To roots.Length
                    If (Strings.Left(newbun, 1) >= "a" And Strings.Left(newbun, Index) < "{") Then
                        g3.DrawString(Strings.Left(newbun, 1), fntcc, Brushes.Black, xx + xxend, yy - 6 + 3)
                        If (Strings.Left(newbun, 1) = "m" Or Strings.Left(st, 1) = "w") Then xxend = xxend + 18 Else xxend = xxend + 18
                        mojicount = mojicount + 1
                    ElseIf Strings.Left(newbun, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + xxend, yy)
                        xxend = xxend + 10
                        mojicount = mojicount + 1
                    ElseIf (Strings.Left(newbun, 1) >= "'") And (Strings.Left(newbun, 1) < ":") Then
                        g3.DrawString(Strings.Left(newbun, 1), fnt, Brushes.Black, xx + xxend, yy - 6 + 7)
                        xxend = xxend + 15
                        mojicount = mojicount + 1
                    Else
                        g3.DrawString(Strings.Left(newbun, 1), fnt, Brushes.Black, xx + xxend, yy - 6 + 7)
                        xxend = xxend + 23
                        mojicount = mojicount + 1
                    End If
                    newbun = newbun.Remove(0, 1)
                Next
                ' The bar ends 5 pixels past the pen and starts 16 pixels per enclosed character
                ' before it, plus 10.
                g3.DrawLine(pen1b, xx + xxend - roots.Length * 16 + 10, yy + 1, xx + xxend + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                iword = st.IndexOf("@")
                roots = Strings.Left(st, iword)
                words2 = ""
                For iv = 1 To roots.Length + 2
                    words2 = words2 + " "
                Next
                st = st.Remove(0, iword) + words2
                g3.DrawString(roots, fonttype1, Brushes.Black, xx + xxend + 3, yy)

                xxend = xxend + roots.Length * 16
                mojicount = mojicount + roots.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                iword = st.IndexOf("¢")
                roots = Strings.Left(st, iword)
                words2 = ""
                For iv = 1 To roots.Length + 2
                    words2 = words2 + " "
                Next
                st = st.Remove(0, iword) + words2
                g3.DrawString(roots, fonttype1, Brushes.Black, xx + xxend + 3, yy)
                If roots.Length = 2 Then
                    g3.DrawArc(pen1b, xx + xxend + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + xxend + 8, yy - 2, 36, 10, 185, 170)
                End If
                xxend = xxend + roots.Length * 16
                mojicount = mojicount + roots.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + xxend + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + xxend + 3, yy + 8)
                xxend = xxend + 17
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xxend + 3, yy)
                xxend = xxend + 12
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xxend + 3, yy - 12)
                xxend = xxend + 12
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xxend + 3, yy - 12)
                xxend = xxend + 12
                mojicount = mojicount + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' Same #top/bottom# parsing as gyou2, with space padding for the remaining passes.
                st = st.Remove(0, 1) + "  "
                iword = st.IndexOf("/")
                word2 = Strings.Left(st, iword)
                st = st.Remove(0, iword + 1) + "                   　  "

                iword = st.IndexOf("#")
                words = Strings.Left(st, iword)
                st = st.Remove(0, iword) + "                    　 "
                xxend = xxend + 2
                If word2 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + xxend, yy)
                    xxend = xxend + 15
                    mojicount = mojicount + 1
                ElseIf words = "1" Then
                    g3.DrawString(word2, fonttype1, Brushes.Black, xx + xxend, yy)
                    xxend = xxend + word2.Length * 15
                    mojicount = mojicount + word2.ToString.Length

                ElseIf (word2.ToString.Length < words.ToString.Length) Then
                    ' Centres a shorter top at 7 pixels per missing character.
                    oldend = 7 * (words.ToString.Length - word2.ToString.Length)

                    xxpos = xx + xxend + 5
                    sqrt1 = 0 : xx3 = 0 : xxlast = 0 : xx4 = 0 : xx2 = 0

                    For iv = 0 To word2.Length - 1
                        If word2.Substring(iv, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, xxpos + oldend, yy - 12)
                            xx3 = xxpos + 15 + 5
                            xxpos = xxpos + 15 + 2
                            sqrt1 = 6
                            xx4 = 2
                            rootx = xxpos
                            rootlen = word2.Length - word2.IndexOf("√")
                        ElseIf word2.Substring(iv, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, xxpos + oldend, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, xxpos + oldend, yy - 4)
                            xxpos = xxpos + 14
                        ElseIf word2.Substring(iv, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, xxpos + oldend + 4, yy - 12)
                            xxpos = xxpos + 10
                        Else
                            If (word2.Substring(iv, 1) >= "a") And (word2.Substring(iv, 1) <= "z") Then
                                g3.DrawString(word2.Substring(iv, 1), fonttype3, Brushes.Black, xxpos + oldend, yy - 12 - 5 + 2)

                            Else
                                g3.DrawString(word2.Substring(iv, 1), fonttype1, Brushes.Black, xxpos + oldend, yy - 12)
                            End If
                            xxpos = xxpos + 14
                        End If
                        If sqrt1 = 6 Then
                            If word2.Substring(iv, 1) = "+" Or word2.Substring(iv, 1) = "-" Then xx2 = xxpos + 5 - 14
                        End If
                    Next
                    ' Overbar for a root in the top, 15 pixels per character from the √ on, minus
                    ' 7.
                    If word2.IndexOf("√") >= 0 Then g3.DrawLine(pen1b, rootx + oldend, yy - 11, rootx + oldend + 15 * rootlen - 7, yy - 11)
                    '分母
                    For iword = 0 To words.Length - 1
                        If (words.Substring(iword, 1) >= "a") And (words.Substring(iword, 1) <= "z") Then
                            g3.DrawString(words.Substring(iword, 1), fonttype3, Brushes.Black, xx + xxend + 5 + 15 * iword, 23 + yy - 12 - 5 + 2)

                        Else
                            g3.DrawString(words.Substring(iword, 1), fonttype1, Brushes.Black, xx + xxend + 5 + 15 * iword, 23 + yy - 12)
                        End If
                    Next
                    iruui = words.ToString.Length * 13 + 5
                    ' xx + xxend + iruui + 13 matches gyou2's bar end: 13 pixels per bottom
                    ' character plus 5, then 8 more.
                    g3.DrawLine(pen1b, xx + xxend + 5, 25 + yy - 12, xx + xxend + iruui + 13, 25 + yy - 12)
                    xxend = xxend + iruui + 7 + 5
                    mojicount = mojicount + words.ToString.Length + 1

                Else


                    ' When the top is at least as long, the bottom shifts right by oldend plus
                    ' xx4.
                    oldend = 7 * (word2.ToString.Length - words.ToString.Length)
                    xxpos = xx + xxend + 5
                    sqrt1 = 0 : xx3 = 0 : xxlast = 0 : xx4 = 0 : xx2 = 0

                    For iv = 0 To word2.Length - 1
                        If word2.Substring(iv, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, xxpos, yy - 12)
                            xx3 = xxpos + 15 + 5
                            xxpos = xxpos + 15 + 2
                            sqrt1 = 6
                            xx4 = 2
                        ElseIf word2.Substring(iv, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, xxpos, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, xxpos, yy - 4)
                            xxpos = xxpos + 14

                        ElseIf word2.Substring(iv, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, xxpos + 4, yy - 12)
                            xxpos = xxpos + 10
                        Else
                            If (word2.Substring(iv, 1) >= "a") And (word2.Substring(iv, 1) <= "z") Then
                                g3.DrawString(word2.Substring(iv, 1), fonttype3, Brushes.Black, xxpos, yy - 12 - 5 + 2)

                            Else
                                g3.DrawString(word2.Substring(iv, 1), fonttype1, Brushes.Black, xxpos, yy - 12)
                            End If
                            xxpos = xxpos + 14
                        End If
                        If sqrt1 = 6 Then
                            If word2.Substring(iv, 1) = "+" Or word2.Substring(iv, 1) = "-" Then xx2 = xxpos + 5 - 14
                        End If
                    Next

                    ' Stops the root overbar at the last sign after the root when one was seen.
                    If sqrt1 = 6 Then
                        xxlast = xxpos + 5
                        If xxlast > xx2 And xx2 > 0 Then
                            g3.DrawLine(pen1b, xx3, yy - 11, xx2, yy - 11)
                        Else
                            g3.DrawLine(pen1b, xx3, yy - 11, xxlast, yy - 11)
                        End If
                    End If

                    For iword = 0 To words.Length - 1
                        If (words.Substring(iword, 1) >= "a") And (words.Substring(iword, 1) <= "z") Then
                            g3.DrawString(words.Substring(iword, 1), fonttype3, Brushes.Black, xx + xxend + 5 + oldend + (xx4) + 15 * iword, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(words.Substring(iword, 1), fonttype1, Brushes.Black, xx + xxend + 5 + oldend + (xx4) + 15 * iword, 23 + yy - 12)
                        End If
                    Next
                    iruui = word2.ToString.Length * 14 + 5

                    ' The bar is widened by sqrt1 when a root was drawn in the top.
                    g3.DrawLine(pen1b, xx + xxend + 5, 25 + yy - 12, xx + xxend + iruui + 7 + sqrt1, 25 + yy - 12)
                    xxend = xxend + iruui + 7 + 5 + sqrt1 - 5
                    mojicount = mojicount + word2.ToString.Length + 1
                End If
            Else

                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + xxend, yy)

                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    xxend = xxend + 14
                    mojicount = mojicount + 1
                Else
                    If Strings.Left(st, 1) = "°" Then

                        xxend = xxend + 12
                    Else
                        xxend = xxend + 28
                    End If
                    mojicount = mojicount + 2
                End If
            End If
            ' Same wrap test and trailing-punctuation rule as gyou2.
            If mojicount >= su * 2 Or xxend > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xxend, yy)

                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                yyend = xxend
                mojicount = 0
                yy = yy + margin
                xxend = 0
            End If
            ' Consumes the handled character or closing marker.
            st = st.Remove(0, 1)
        Next
        mg.Dispose()
        memoryImage.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the sheet once when the form loads. It picks fonts, copies data from Form41, draws
    ''' both headings, draws the entries for layout 1 or 4 in each half, and then shows img. The
    ''' first pass draws from y 0 and the second from y 1040, adding answer text.
    ''' </summary>
    Private Sub Form44_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' RadioButton1 on Form41 selects the bold set. This must run before any gyou2 call because
        ' every drawing branch reads fonttype1 to fonttype4.
        If Form41.RadioButton1.Checked Then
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
        Dim ofy, ofx As Integer
        Dim bun1, bun3, bun2, bunt As String
        Dim ipos, wadd As Integer
        ' Copies indices 0 to 100 of each array, so mondai(101) to mondai(120) stay Nothing.
        For im As Integer = 0 To 100
            mondai(im) = Form41.mondai(im)
            moniti(im) = Form41.moniti(im)
            monstkota(im) = Form41.monstkota(im)
            monkotas(im) = Form41.monkotas(im)
        Next
        ' Layouts 2 and 22 are drawn exactly like layout 1.
        If moniti(1) = 2 Or moniti(1) = 22 Then moniti(1) = 1
        ' White background over the whole sheet; everything after draws on top of it.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' With RadioButton40 checked, the heading is 小テスト followed by TextBox1's text at x 190;
        ' otherwise it is TextBox2's text at x 100.
        If Form41.RadioButton40.Checked Then
            g.DrawString("小テスト" & Form41.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form41.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds the 年 組 番 氏名 label inside a 550 by 60 box at the top right.
        If Form41.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        ' ofy shifts the second pass into the lower part of the 1940-pixel image, and ofx indents
        ' its answer lines by 70 pixels.
        ofy = 1040
        ofx = 70
        If Form41.RadioButton40.Checked Then
            g.DrawString("小テスト" & Form41.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + ofy)
        Else
            g.DrawString(Form41.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + ofy)
        End If
        If Form41.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + ofy)
            g.DrawRectangle(pen1b, 740, 30 + ofy, 550, 60)
        End If
        If moniti(1) = 1 Then
            ' The top text wraps at 20 characters. Odd entries go in the left column at x 0 and
            ' even ones at x 650. The y formulas place entries 1 and 2 at y 180 and entries 3 and
            ' 4 at y 560, a two by two grid. Entry s reads mondai(s + 6) and is numbered with a
            ' full-width digit from StrConv.
            gyou2(0, 90, mondai(0), 20)
            For s As Integer = 1 To 4
                If s Mod 2 = 0 Then
                    gyou2(650, 190 * s - 200, "(" & StrConv(s.ToString, VbStrConv.Wide) & ")  " & mondai(s + 6), 30)
                Else
                    gyou2(0, 190 * s + 190 - 200, "(" & StrConv(s.ToString, VbStrConv.Wide) & ")  " & mondai(s + 6), 30)
                End If
            Next
        End If
        If moniti(1) = 1 Then
            ' The second pass wraps entries at 35 instead of 30, leaving more room per line.
            gyou2(0, 90 + ofy, mondai(0), 20)
            For v As Integer = 1 To 4
                If v Mod 2 = 0 Then
                    gyou2(650, 190 * v + ofy - 200, "(" & StrConv(v.ToString, VbStrConv.Wide) & ")  " & mondai(v + 6), 35)
                    ' Up to three answer lines from monstkota(v + 6), (v + 16) and (v + 26) go 50,
                    ' 100 and 150 pixels below the entry, each prefixed with =. Empty or Nothing
                    ' entries, which VB compares equal to "", are skipped but keep their slot.
                    ' Example: entry 1 sits at y 1220 and its lines at 1270, 1320 and 1370.
                    If monstkota(v + 6) <> "" Then gyou2(ofx + 650, 190 * v + ofy - 200 + 50, "=" & monstkota(v + 6), 35)
                    If monstkota(v + 10 + 6) <> "" Then gyou2(ofx + 650, 190 * v + ofy + 50 - 200 + 50, "=" & monstkota(v + 10 + 6), 35)
                    If monstkota(v + 20 + 6) <> "" Then gyou2(ofx + 650, 190 * v + ofy + 100 - 200 + 50, "=" & monstkota(v + 20 + 6), 35)
                Else
                    gyou2(0, 190 * v + 190 + ofy - 200, "(" & StrConv(v.ToString, VbStrConv.Wide) & ")  " & mondai(v + 6), 35)
                    If monstkota(v + 6) <> "" Then gyou2(ofx, 190 * v + 190 + ofy - 200 + 50, "=" & monstkota(v + 6), 35)
                    If monstkota(v + 10 + 6) <> "" Then gyou2(ofx, 190 * v + 190 + ofy + 50 - 200 + 50, "=" & monstkota(v + 10 + 6), 35)
                    If monstkota(v + 20 + 6) <> "" Then gyou2(ofx, 190 * v + 190 + ofy + 100 - 200 + 50, "=" & monstkota(v + 20 + 6), 35)
                End If
            Next
        End If
        ' Resets the offsets so that layout 4's first pass draws in the upper half.
        ofy = 0
        ofx = 0
        ' moniti(10) = 3 lengthens each layout 4 line from 180 to 210 pixels.
        If moniti(10) = 3 Then
            wadd = 30
        Else
            wadd = 0
        End If
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For af As Integer = 1 To 4
                bun1 = ""
                bun2 = ""
                bun3 = ""
                bunt = mondai(af + 6)
                ' Each of mondai(7) to mondai(10) must hold three parts separated by two
                ' backslashes; with fewer, IndexOf returns -1 and Substring throws. Example:
                ' "a\b\c" gives bun1 "a", bun2 "b" and bun3 "c".
                ipos = bunt.IndexOf("\")
                bun1 = bunt.Substring(0, ipos)
                bunt = bunt.Substring(ipos + 1)
                ipos = bunt.IndexOf("\")
                bun2 = bunt.Substring(0, ipos)
                bun3 = bunt.Substring(ipos + 1)
                If af Mod 2 = 0 Then
                    ' Only the number goes at the entry position. bun2 sits at x + 100, y + 30,
                    ' bun1 at x + 140, y, and bun3 at x + 140, y + 30, wrapping at 15. The line is
                    ' at y + 72 from x + 100.
                    gyou2(650 + ofx, 190 * af + ofy - 200, "(" & StrConv(af.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(650 + ofx + 100, 190 * af + ofy - 200 + 30, bun2, 15)
                    gyou2(650 + ofx + 100 + 40, 190 * af + ofy - 200, bun1, 15)
                    gyou2(650 + ofx + 100 + 40, 190 * af + ofy - 200 + 30, bun3, 15)
                    g.DrawLine(pen1b, 650 + ofx + 100, 190 * af + ofy - 200 + 72, 650 + ofx + 100 + 180 + wadd, 190 * af + ofy - 200 + 72)
                Else
                    ' Odd entries use the left column with the same 190 * n + 190 - 200 row
                    ' formula as layout 1, so entries 1 and 3 sit at y 180 and 560.
                    gyou2(0 + ofx, 190 * af + 190 + ofy - 200, "(" & StrConv(af.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(100 + ofx, 190 * af + 190 - 200 + ofy + 30, bun2, 15)
                    gyou2(100 + ofx + 40, 190 * af + 190 - 200 + ofy, bun1, 15)
                    gyou2(100 + ofx + 40, 190 * af + 190 - 200 + ofy + 30, bun3, 15)
                    g.DrawLine(pen1b, 100 + ofx, 190 * af + ofy + 190 - 200 + 72, 100 + ofx + 180 + wadd, 190 * af + ofy + 190 - 200 + 72)
                End If
            Next
        End If
        ' Second pass for layout 4, with ofy moving it into the lower half.
        ofy = 1040
        ofx = 0
        If moniti(1) = 4 Then
            gyou2(0, 90 + ofy, mondai(0), 20)
            For ai As Integer = 1 To 4
                bun1 = ""
                bun2 = ""
                bun3 = ""
                bunt = mondai(ai + 6)
                ipos = bunt.IndexOf("\")
                bun1 = bunt.Substring(0, ipos)
                bunt = bunt.Substring(ipos + 1)
                ipos = bunt.IndexOf("\")
                bun2 = bunt.Substring(0, ipos)
                bun3 = bunt.Substring(ipos + 1)
                If ai Mod 2 = 0 Then
                    gyou2(650 + ofx, 190 * ai + ofy - 200, "(" & StrConv(ai.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(650 + ofx + 100, 190 * ai + ofy - 200 + 30, bun2, 15)
                    gyou2(650 + ofx + 100 + 40, 190 * ai + ofy - 200, bun1, 15)
                    gyou2(650 + ofx + 100 + 40, 190 * ai + ofy - 200 + 30, bun3, 15)
                    g.DrawLine(pen1b, 650 + ofx + 100, 190 * ai + ofy - 200 + 72, 650 + ofx + 100 + 180 + wadd, 190 * ai + ofy - 200 + 72)
                    ' The second pass also writes monkotas(ai + 6) at x + 140, y + 60, below bun3
                    ' and near the line.
                    gyou2(650 + ofx + 100 + 40, 190 * ai + ofy - 200 + 60, monkotas(ai + 6), 15)
                Else
                    gyou2(0 + ofx, 190 * ai + 190 + ofy - 200, "(" & StrConv(ai.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(100 + ofx, 190 * ai + 190 - 200 + ofy + 30, bun2, 15)
                    gyou2(100 + ofx + 40, 190 * ai + 190 - 200 + ofy, bun1, 15)
                    gyou2(100 + ofx + 40, 190 * ai + 190 - 200 + ofy + 30, bun3, 15)
                    g.DrawLine(pen1b, 100 + ofx, 190 * ai + ofy + 190 - 200 + 72, 100 + ofx + 180 + wadd, 190 * ai + ofy + 190 - 200 + 72)
                    gyou2(100 + ofx + 40, 190 * ai + ofy + 190 - 200 + 60, monkotas(ai + 6), 15)
                End If
            Next
        End If
        ' Assigned after all drawing; printing and the clipboard copy both read PictureBox1.Image.
        PictureBox1.Image = img
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Asks before copying. Passing True to SetDataObject keeps the image on the clipboard
        ' after the application exits.
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
        If result = DialogResult.Yes Then
            With PictureBox1
                If .Image IsNot Nothing Then Clipboard.SetDataObject(.Image, True)
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

End Class
