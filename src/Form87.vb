Imports System.Drawing.Printing
''' <summary>
''' Builds a two-part worksheet image. Form87_Load reads the questions and options from Form81,
''' draws the question half at the top of img and the answer half 1040 px lower through gyou2, then
''' gives img to PictureBox1. gyou2 renders the markup and GyouIti repeats its advances to find
''' where a "=" falls. gkakko adds tall braces. The print button and the picture click both use
''' PictureBox1.Image, so they act only on what Load produced.
''' </summary>
Public Class Form87
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the 1310 by 1940 sheet that Form87_Load draws on through g and finally puts into
    ''' PictureBox1. The question half starts at y 0 and the answer half at y 1040. The lowest row
    ''' Load draws, the layout-5 answer pair at y 1810 for questions 3 and 4, still fits inside the
    ''' 1940 px height.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' The form-level img3 is a 300 by 600 bitmap that kakko and gyou23 draw on through g3. A
    ''' Graphics made from a bitmap paints only inside that bitmap, so anything those routines place
    ''' beyond 300 by 600 is clipped. gyou2 and GyouIti declare locals with the same names, so they
    ''' never reach this pair.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)

    ''' <summary>
    ''' Regular body font of the plain set. Whichever set is chosen, gyou2 draws the radical sign of
    ''' an &amp;..&amp; run with it and gyou23 draws radicand digits and other radicand characters
    ''' with it.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    ''' <summary>
    ''' Bold counterpart of fnt. Form87_Load makes it fonttype1 when Form81.RadioButton1 is checked.
    ''' </summary>
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    ''' <summary>
    ''' 40 pt title fonts: fntTaitol1 for the plain set and the bold fntTaitol2 for the bold set.
    ''' The chosen one becomes fonttype4 and draws only the two sheet titles.
    ''' </summary>
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' Italic font for $..$ runs in gyou2 and gyou23. It is used directly rather than through
    ''' fonttype1 to fonttype4, so italic runs stay regular weight when the bold set is chosen.
    ''' </summary>
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)

    ''' <summary>
    ''' 26 pt font for the single "{" that kakko and gkakko draw into their scratch bitmap before
    ''' stretching it.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' Italic letter font of the plain set, used as fonttype3. gyou23 also draws radicand letters
    ''' with it in either set.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    ''' <summary>
    ''' Bold italic letter font, used as fonttype3 when the bold set is chosen.
    ''' </summary>
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)

    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)

    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' 12 pt small font for raised and lowered digits in the plain set, used as fonttype2. The ^
    ''' inside an &amp;..&amp; radicand always draws its 2 with fntt, so that digit never turns
    ''' bold.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    ''' <summary>
    ''' Bold 12 pt small-digit font, used as fonttype2 in the bold set.
    ''' </summary>
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)

    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)


    ''' <summary>
    ''' One-pixel black pen used for every line this form draws: fraction bars, radical overbars,
    ''' arcs over ¢ runs, answer lines and the name box.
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
    ''' Layout codes copied from Form81 at load. moniti(1) picks the sheet layout (1, 3, 4, 5, 6 or
    ''' 7, with 2 and 22 treated as 1). moniti(2) can widen the working-column offset, and
    ''' moniti(10) = 3 lengthens the layout-4 answer line.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Answer text for each question number. Layout 4 draws monkotas(n) above its answer line.
    ''' Layouts 5 to 7 split it at one backslash and draw the two parts joined by a comma.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' Question texts. mondai(0) is the instruction line drawn at the top of each half, and
    ''' mondai(n) is question number n. Layouts 4 to 7 pack several parts into one entry, separated
    ''' by backslashes.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Working steps for question n, held at n, n + 10 and n + 20. Layouts 1 and 3 draw each entry
    ''' as one line. Layouts 5 to 7 split entries into backslash-separated parts.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' fonttype1 to fonttype4 are the body, small-digit, italic-letter and title fonts that
    ''' Form87_Load picks from the plain or bold set. Until Load assigns them they are Nothing, and
    ''' DrawString with a Nothing font throws ArgumentNullException, so gyou2 and gyou23 can only
    ''' run after that point.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Shift_JIS byte count: 1 for ASCII and half-width katakana, 2 for full-width characters. The
    ''' drawing routines use it to tell narrow characters from wide ones.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' GetByteCount counts the bytes of the whole string, so a one-character string gives 1 or
        ' 2. For example, "A" and the half-width "｡" give 1, while "あ" and the full-width "。" give
        ' 2. The encoding is looked up again on every call.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters of stTarget, or the whole string when iLength is larger
    ''' than its length. sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab". A negative
    ''' iLength puts the start index past the end, so Substring throws ArgumentOutOfRangeException.
    ''' A Nothing stTarget throws NullReferenceException at .Length.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String,
                                  ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    ' Left関数に対応するメソッド
    Public Shared Function sLeft(ByVal stTarget As String,
                                 ByVal iLength As Integer) As String

        ' Returns the first iLength characters, or all of stTarget when it is shorter.
        ' sLeft("abcde", 2) gives "ab" and sLeft("ab", 5) gives "ab". iLength = 0 gives an empty
        ' string, and a negative iLength makes Substring throw ArgumentOutOfRangeException.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' The print dialog comes first and the page setup dialog second. Printing happens only when
    ''' both return OK.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Each click builds a new PrintDocument and attaches pd_PrintPage to it, so handlers never
        ' pile up on one shared document. The page content is read from PictureBox1.Image only
        ' when printing runs.
        Dim pd As New PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        ' プリントダイアログの作成
        Dim printDlg As New PrintDialog()
        ' Linking the document lets the printer chosen in the dialog be stored in
        ' pd.PrinterSettings before pd.Print runs.
        printDlg.Document = pd

        ' ページ設定ダイアログの作成
        Dim pageSetDlg As New PageSetupDialog()
        ' With Document set, pageSetDlg.PageSettings is pd.DefaultPageSettings. The margins set
        ' next, and any the user changes in the dialog, are the ones e.MarginBounds reports in
        ' pd_PrintPage.
        pageSetDlg.Document = pd

        ' 余白を設定
        pageSetDlg.PageSettings.Margins.Top = 150
        ' Margins are in hundredths of an inch, so 150 on each side is 1.5 in. On an 8.5 by 11 in
        ' page this leaves the 550 by 800 area used in pd_PrintPage's example.
        pageSetDlg.PageSettings.Margins.Bottom = 150
        pageSetDlg.PageSettings.Margins.Right = 150
        pageSetDlg.PageSettings.Margins.Left = 150

        ' ダイアログを表示
        If printDlg.ShowDialog() = DialogResult.OK Then
            ' The page setup dialog opens only after the print dialog returns OK. Cancelling
            ' either one ends the click without printing.
            If pageSetDlg.ShowDialog() = DialogResult.OK Then
                ' 印刷
                pd.Print()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The whole image is scaled to fit the margin rectangle. Width and height are scaled by the
    ''' same factor, so the aspect ratio is kept. For an 850 by 1100 page the area is 550 by 800,
    ''' which scales the 1310 by 1940 image by about 0.41 both ways.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' 余白を含まない印刷領域の座標などを取得する
        Dim rect As Rectangle = e.MarginBounds
        ' pd_PrintPage needs PictureBox1.Image to be set, which Form87_Load does as its last step.
        ' With no image, pimg.Width throws NullReferenceException.
        Dim pimg As Image = PictureBox1.Image
        ' VB's / on two Integers gives a Double, so both ratios keep their fractions. Math.Min
        ' takes the smaller ratio, so the scaled image fits in both directions.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        ' For the 550 by 800 area, 800 / 1940 ≈ 0.412 is smaller than 550 / 1310 ≈ 0.420. The
        ' image therefore becomes 540 by 800 and leaves about 10 px of the width empty. CInt
        ' rounds to the nearest integer.
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        ' DrawImage with a destination rectangle stretches the whole image into it, anchored at
        ' the top-left corner of the margin area.
        e.Graphics.DrawImage(PictureBox1.Image, rect)
        ' The sheet always prints as exactly one page.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws the same stretched brace as gkakko, but the opaque 30 by bai box lands on the shared
    ''' 300 by 600 img3 through g3, not on the sheet. It covers whatever already lies under it, and
    ''' any part beyond img3's edges is clipped.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        ' A new 30 by 60 scratch bitmap is made on each call. It and its Graphics are disposed
        ' before the method returns.
        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        ' A new bitmap starts transparent. The white fill makes the scratch image opaque, so the
        ' stretched box covers whatever it lands on.
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)

        ' The 60 px tall scratch image is stretched to bai px while its width stays 30, so the
        ' brace grows only vertically. bai = 150 stretches it 2.5 times.
        g3.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a "{" in fntc into a 30 by 60 white bitmap and stretches it to 30 by bai on g at (xx -
    ''' 10, yy - 13). The whole 30 by bai box is opaque white, so it overwrites whatever is already
    ''' there.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)

        ' Form87_Load passes bai = 150 and a y 10 px below the question row. The box therefore
        ' runs from 3 px above that row to 147 px below it, which covers both equation rows at 0
        ' and +55. With xx = 70 the box spans x 60 to 90.
        g.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a marked-up string onto g starting at (xx, yy) and wraps it as described at the wrap
    ''' check. Plain characters use fonttype1, and lowercase a to z use the italic fonttype3. Single
    ''' markers draw special glyphs: Ò and Ó a small 2 or 3 raised 12 px; ^, ~ and ¡ a small 2, 3 or
    ''' 4 at the row top; Æ a plus over a minus; Í, Ì, Ú and Ù a tall parenthesis or brace. Paired
    ''' delimiters enclose runs: $..$ italic, &amp;..&amp; radical with overbar, @..@ plain run,
    ''' ¢..¢ run under an arc, and #a/b# a fraction. Advances are fixed per character class, and
    ''' GyouIti repeats them.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, ByVal st As String, su As Integer)
        ' This local img3 and g3 hide the form fields of the same names, so the bracket scratch
        ' work never touches the shared 300 by 600 img3.
        Dim img3 As New Bitmap(50, 100)
        Dim g3 As Graphics = Graphics.FromImage(img3)

        ' matubar starts False on every call, so a lowered denominator never carries over from one
        ' gyou2 call to the next. Within one call, Þ, ß and á set it and only Ý clears it.
        Dim matubar As Boolean = False

        Dim KZ As Integer
        ' nisi is the index of the closing delimiter within st after the opening one has been
        ' removed. For fractions it is first the index of "/" and then of the closing "#".
        Dim nisi As Integer
        ' sssssa is a working copy of an &..& radicand that loses one character on each inner
        ' pass.
        Dim sssssa As String
        ' sssss holds the body of a delimited run or the numerator of a fraction, and sssss2 holds
        ' the denominator.
        Dim sssss As String
        Dim sssss2 As String
        ' sssss3 is the padding built for each token: the body length plus 2 spaces.
        Dim sssss3 As String
        ' haba is the centring offset for the shorter part of a stacked fraction, and sssssz is
        ' the base width of its bar.
        Dim haba As Integer
        Dim sssssz As Integer
        ' Fraction layout state. xxx is the numerator pen. Once √ appears in the numerator, yyy
        ' becomes 6 and nnn becomes 2. Lxxx2 and Lxxx are the start and end of the radicand
        ' overbar, and nnnA is the stop point at a sign after the root. All of them are reset at
        ' the start of each stacked fraction.
        Dim xxx, yyy, Lxxx, Lxxx2, nnn, nnnA As Integer
        Dim ssz As Integer
        Dim zzs As Integer
        ' cbai is the row pitch after a wrap: each new row starts 40 px below the previous one.
        Dim cbai As Integer = 40
        ' Every row is drawn 12 px below the y the caller passes. Fraction parts are placed
        ' relative to the shifted yy: the numerator at yy - 12 lands exactly on the caller's y,
        ' the denominator 23 px below it, and the bar 25 px below it.
        yy = 12 + yy
        ' a is the pen offset from xx, and KK is the running width in half-width units. Both start
        ' at 0 on every call and restart after every wrap. An empty st skips the loop and draws
        ' nothing, while a Nothing st throws NullReferenceException at st.Length.
        Dim a As Integer
        a = 0
        Dim KK As Integer
        KK = 0
        ' The pass count is fixed at the starting length of st, and each pass removes exactly one
        ' character at the bottom of the loop. Tokens that span several characters ($, &, @, ¢ and
        ' #) use up their whole body in a single pass. They then append spaces so the later passes
        ' still have a character to remove. Without that padding, Remove(0, 1) would eventually
        ' run on an empty string and throw ArgumentOutOfRangeException. The padding is drawn as
        ' blank space: it only moves the pen and can trigger an invisible wrap.
        For i As Integer = 1 To st.Length
            ' Þ and Ý set and clear matubar and draw nothing. They still count as a pass, so they
            ' run through the wrap check with no advance. matubar is only read when placing plain
            ' denominator characters.
            If Strings.Left(st, 1) = "Þ" Then
                matubar = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    matubar = False
                Else
                    ' Lowercase letters are drawn in the italic fonttype3, 4 px higher than plain
                    ' text. m and w take 22 px; the other letters take 15.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            a = a + 22
                        Else
                            a = a + 15
                        End If
                        ' Every lowercase letter counts 1 toward the wrap, including the 22 px m
                        ' and w. A row of m's therefore ends on the pixel limit first: with su =
                        ' 35, 43 m's reach 946 px, past 945, while KK is only 43.
                        KK += 1
                    Else
                        If Strings.Left(st, 1) = "$" Then
                            ' An italic run. The opening $ is dropped and nisi finds the closing
                            ' one. If there is none, IndexOf returns -1 and Strings.Left throws
                            ' ArgumentException. The run advances 32 px per character and counts 1
                            ' unit per character toward the wrap.
                            st = st.Remove(0, 1) + "   "
                            ' Example: for "$ab$c", dropping the opening $ and adding three spaces
                            ' gives "ab$c   ", so nisi = 2. A closing $ right after the opening
                            ' one gives nisi = 0 and an empty body, which draws nothing and
                            ' advances nothing.
                            nisi = st.IndexOf("$")

                            sssss = Strings.Left(st, nisi)
                            sssss3 = ""
                            For i3 As Integer = 1 To sssss.Length + 2
                                sssss3 = sssss3 + " "
                            Next

                            ' After this line st begins with the closing delimiter, which the
                            ' Remove at the bottom of the loop takes off. The token uses up its
                            ' body length plus 2 characters in one pass, and the body length plus
                            ' 5 spaces are appended in all, so the pass count never outruns the
                            ' string.
                            st = st.Remove(0, nisi) + sssss3
                            ' The whole run is drawn in one call, 3 px right of the pen, with fnti
                            ' whichever font set is chosen.
                            g.DrawString(sssss, fnti, Brushes.Black, xx + a + 3, yy)

                            ' For "ab" the pen moves 64 px and KK rises by 2, one unit per
                            ' character.
                            a = a + sssss.Length * 32
                            KK += sssss.Length
                        Else
                            If Strings.Left(st, 1) = "Ò" Then
                                ' Ò and Ó draw their digit 12 px above the row as a raised index.
                                ' ^, ~ and ¡ draw theirs at the row's own y in the smaller
                                ' fonttype2.
                                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                                a = a + 12
                                KK += 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                                    a = a + 12
                                    KK += 1
                                Else
                                    If Strings.Left(st, 1) = "~" Then
                                        g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy)
                                        a = a + 12
                                        KK += 1
                                    Else

                                        If Strings.Left(st, 1) = "¡" Then
                                            g.DrawString("4", fonttype2, Brushes.Black, xx + a + 3, yy)
                                            a = a + 12
                                            KK += 1
                                        Else
                                            If Strings.Left(st, 1) = "Í" Then
                                                ' The bracket is drawn into a 50 by 100 white
                                                ' scratch bitmap and stretched to 50 by 200, twice
                                                ' its height, starting 12 px above the row, so it
                                                ' spans a stacked fraction. The stretched image is
                                                ' an opaque white box 50 px wide and 200 px tall. It
                                                ' erases anything already drawn inside that box, so
                                                ' content under or beside it has to be drawn
                                                ' afterwards. The pen moves only 11 px, so the next
                                                ' glyphs are drawn over the box.
                                                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g3.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                                ' The tall opening bracket is placed 5 px right of
                                                ' the pen, and its glyph starts at x -7 in the
                                                ' scratch bitmap. The closing ) and } in the
                                                ' branches below use 3 px and -4 instead.
                                                g.DrawImage(img3, xx + a + 5, yy - 12, 50, 200)
                                                ' 14 - 3 gives an 11 px advance for an opening
                                                ' bracket. The closing ones below take 14 - 3 - 2 +
                                                ' 3 = 12 px.
                                                a = a + 14 - 3
                                                KK += 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then
                                                    g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g3.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                    g.DrawImage(img3, xx + a + 3, yy - 12, 50, 200)
                                                    a = a + 14 - 3 - 2 + 3
                                                    KK += 1
                                                Else
                                                    If Strings.Left(st, 1) = "Ú" Then
                                                        g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                        ' Ú draws a tall { with the same offsets and advance
                                                        ' as Í.
                                                        g3.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                        g.DrawImage(img3, xx + a + 5, yy - 12, 50, 200)
                                                        a = a + 14 - 3
                                                        KK += 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then
                                                            g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                            ' Ù draws a tall } with the same offsets and advance
                                                            ' as Ì.
                                                            g3.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                            g.DrawImage(img3, xx + a + 3, yy - 12, 50, 200)
                                                            a = a + 14 - 3 - 2 + 3
                                                            KK += 1
                                                        Else

                                                            If Strings.Left(st, 1) = "&" Then
                                                                ' &..& is parsed and padded like $..$. A missing
                                                                ' closing & makes nisi -1, and Strings.Left throws
                                                                ' ArgumentException.
                                                                st = st.Remove(0, 1) + "   "
                                                                nisi = st.IndexOf("&")
                                                                sssss = Strings.Left(st, nisi)
                                                                sssss3 = ""
                                                                For i3 As Integer = 1 To sssss.Length + 2
                                                                    sssss3 = sssss3 + " "
                                                                Next

                                                                st = st.Remove(0, nisi) + sssss3
                                                                ' The radical sign is drawn with fnt, not fonttype1,
                                                                ' so it stays regular weight when the bold set is
                                                                ' chosen. The radicand is then laid out character by
                                                                ' character after a 19 px advance.
                                                                g.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)

                                                                ' The radical sign takes 19 px and 1 unit before the
                                                                ' radicand starts.
                                                                a = a + 19
                                                                KK += 1
                                                                sssssa = sssss
                                                                ' The radicand is placed one character per pass of
                                                                ' this inner loop. Its width is therefore the sum of
                                                                ' the per-character advances, not a fixed multiple
                                                                ' of its length.
                                                                For i2 As Integer = 1 To sssss.Length
                                                                    If Strings.Left(sssssa, 1) >= "a" And Strings.Left(sssssa, i) < "{" Then
                                                                        ' Radicand letters are drawn 3 px above the row in
                                                                        ' fonttype3 and advance 18 px each. Both branches
                                                                        ' add 18, so m and w are no wider here.
                                                                        g.DrawString(Strings.Left(sssssa, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 3)
                                                                        If Strings.Left(sssssa, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                            a = a + 18
                                                                        Else
                                                                            a = a + 18
                                                                        End If
                                                                        KK += 1
                                                                    Else
                                                                        If Strings.Left(sssssa, 1) = "^" Then
                                                                            ' This small 2 always uses fntt, so it stays regular
                                                                            ' weight in the bold set, and it sits at the row's
                                                                            ' own y.
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + a, yy)
                                                                            a = a + 10
                                                                            KK += 1
                                                                        Else
                                                                            ' The range ' to 9 covers the digits and the ASCII
                                                                            ' punctuation between them, which take 15 px. Other
                                                                            ' characters in the radicand take 23 px, and ^ draws
                                                                            ' a small 2 taking 10 px.
                                                                            If Strings.Left(sssssa, 1) >= "'" And Strings.Left(sssssa, 1) < ":" Then
                                                                                ' Radicand digits and other characters are drawn 1
                                                                                ' px below the row, at yy - 6 + 7.
                                                                                g.DrawString(Strings.Left(sssssa, 1), fonttype1, Brushes.Black, xx + a, yy - 6 + 7)
                                                                                a = a + 15
                                                                                KK += 1
                                                                            Else
                                                                                g.DrawString(Strings.Left(sssssa, 1), fonttype1, Brushes.Black, xx + a, yy - 6 + 7)
                                                                                a = a + 23
                                                                                KK += 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    ' Dropping the first character brings the next
                                                                    ' radicand character to the front for the following
                                                                    ' pass.
                                                                    sssssa = sssssa.Remove(0, 1)
                                                                Next
                                                                ' The overbar starts len * 16 - 10 px before the
                                                                ' pen's end position and runs 5 px past it. For
                                                                ' radicand "12", the pen ends 49 px past its start,
                                                                ' so the bar runs from 27 to 54 px past the start.
                                                                g.DrawLine(pen1b, xx + a - sssss.Length * 16 + 10, yy + 1, xx + a + 5, yy + 1)

                                                            Else
                                                                If Strings.Left(st, 1) = "@" Then
                                                                    ' @..@ is parsed and padded exactly like $..$.
                                                                    st = st.Remove(0, 1) + "   "
                                                                    nisi = st.IndexOf("@")
                                                                    sssss = Strings.Left(st, nisi)
                                                                    sssss3 = ""
                                                                    For i3 As Integer = 1 To sssss.Length + 2
                                                                        sssss3 = sssss3 + " "
                                                                    Next

                                                                    st = st.Remove(0, nisi) + sssss3
                                                                    ' A plain run drawn in one call with fonttype1,
                                                                    ' advancing 16 px per character. The closing @ is
                                                                    ' required for the same reason as with $.
                                                                    g.DrawString(sssss, fonttype1, Brushes.Black, xx + a + 3, yy)

                                                                    ' The wrap check runs only after the whole run, so a
                                                                    ' run is always drawn whole on the current row. With
                                                                    ' su = 35, a 60-character run adds 960 px, past the
                                                                    ' 945 px limit, and the wrap happens only after it.
                                                                    a = a + sssss.Length * 16 + 0
                                                                    KK += sssss.Length
                                                                Else
                                                                    If Strings.Left(st, 1) = "¢" Then
                                                                        ' ¢..¢ is parsed and padded like $..$, and its body
                                                                        ' is drawn in one call with fonttype1.
                                                                        st = st.Remove(0, 1) + "   "
                                                                        nisi = st.IndexOf("¢")
                                                                        sssss = Strings.Left(st, nisi)
                                                                        sssss3 = ""
                                                                        For i3 As Integer = 1 To sssss.Length + 2
                                                                            sssss3 = sssss3 + " "
                                                                        Next

                                                                        st = st.Remove(0, nisi) + sssss3
                                                                        ' An arc 10 px tall is drawn over the run. It covers
                                                                        ' 24 px for a two-character run and 36 px for any
                                                                        ' other length. The angles 185 to 355 give the upper
                                                                        ' half of the ellipse, because GDI+ measures angles
                                                                        ' clockwise from the x axis. The pen advances 16 px
                                                                        ' per character.
                                                                        g.DrawString(sssss, fonttype1, Brushes.Black, xx + a + 3, yy)
                                                                        If sssss.Length = 2 Then
                                                                            ' For a two-character run the arc starts 8 px right
                                                                            ' of the pen and spans 24 px, ending 32 px in, which
                                                                            ' is the width of the two characters at 16 px each.
                                                                            g.DrawArc(pen1b, xx + a + 8, yy - 2, 20 + 4, 10, 180 + 5, 180 - 10)
                                                                        Else
                                                                            ' Any other length gets the same 36 px arc, from 8
                                                                            ' to 44 px right of the pen, whatever the run's
                                                                            ' length.
                                                                            g.DrawArc(pen1b, xx + a + 8, yy - 2, 20 + 12 + 4, 10, 180 + 5, 180 - 10)

                                                                        End If
                                                                        a = a + sssss.Length * 16
                                                                        KK += sssss.Length
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Æ" Then
                                                                            ' The plus is drawn 2 px above the row and the minus
                                                                            ' 10 px lower, so they overlap into a single sign 17
                                                                            ' px wide.
                                                                            g.DrawString("+", fonttype1, Brushes.Black, xx + a + 3, yy - 2)
                                                                            g.DrawString("-", fonttype1, Brushes.Black, xx + a + 3, yy + 8)
                                                                            ' Æ takes 17 px and 1 unit.
                                                                            a = a + 17
                                                                            KK += 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "^" Then
                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy)

                                                                                a = a + 12
                                                                                KK += 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then
                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                                                                                    a = a + 12
                                                                                    KK += 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then
                                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                                                                                        a = a + 12
                                                                                        KK += 1
                                                                                    Else
                                                                                        ' A fraction is written as #numerator/denominator#.
                                                                                        ' If the "/" or the closing "#" is missing, IndexOf
                                                                                        ' returns -1 and Strings.Left throws
                                                                                        ' ArgumentException. A numerator of exactly "0" is
                                                                                        ' drawn as a bare 0. A denominator of exactly "1"
                                                                                        ' draws the numerator inline with no bar. Anything
                                                                                        ' else is drawn stacked.
                                                                                        If Strings.Left(st, 1) = "#" Then
                                                                                            ' Example: for st = "#1/12#x", dropping the # and
                                                                                            ' adding two spaces gives "1/12#x  ". Then nisi = 1
                                                                                            ' and the numerator is "1".
                                                                                            st = st.Remove(0, 1) + "  "
                                                                                            nisi = st.IndexOf("/")
                                                                                            sssss = Strings.Left(st, nisi)
                                                                                            ' Removing through the "/" leaves "12#x" plus
                                                                                            ' padding, so the closing # is found at index 2 and
                                                                                            ' the denominator is "12".
                                                                                            st = st.Remove(0, nisi + 1) + "                   　  "
                                                                                            nisi = st.IndexOf("#")
                                                                                            sssss2 = Strings.Left(st, nisi)
                                                                                            ' st now starts at the closing #, which the Remove
                                                                                            ' at the bottom of the loop takes off. The padding
                                                                                            ' has a fixed length and includes a full-width
                                                                                            ' space. When that space is later drawn as padding
                                                                                            ' it is double-byte, so it advances 28 px and counts
                                                                                            ' 2 units.
                                                                                            st = st.Remove(0, nisi) + "                    　 "
                                                                                            ' Every fraction starts 2 px right of the pen,
                                                                                            ' including the bare 0 and the inline case.
                                                                                            a = a + 2
                                                                                            If sssss = "0" Then
                                                                                                ' A 0 numerator ignores the denominator entirely:
                                                                                                ' "#0/5#" draws only "0", 15 px wide and counting 1
                                                                                                ' unit.
                                                                                                g.DrawString("0", fonttype1, Brushes.Black, xx + a, yy)
                                                                                                a = a + 15
                                                                                                KK += 1
                                                                                            Else
                                                                                                If sssss2 = "1" Then

                                                                                                    g.DrawString(sssss, fonttype1, Brushes.Black, xx + a, yy)
                                                                                                    ' For "#12/1#" the pen moves 30 px, 15 px per
                                                                                                    ' numerator character, and KK rises by 2.
                                                                                                    a = a + sssss.Length * 15 + 0
                                                                                                    KK += sssss.ToString().Length

                                                                                                Else
                                                                                                    ' Equal lengths, such as "#1/2#", take the second
                                                                                                    ' branch, where the numerator sets the bar width.
                                                                                                    If sssss.ToString().Length < sssss2.ToString().Length Then

                                                                                                        ' haba is half the length difference in 14 px
                                                                                                        ' character cells, so the shorter part is centred
                                                                                                        ' over or under the longer one. For example,
                                                                                                        ' numerator "1" over denominator "12" gives haba =
                                                                                                        ' 7, so the 1 is drawn 7 px in.
                                                                                                        haba = (sssss2.ToString().Length - sssss.ToString().Length) * 7
                                                                                                        ' The numerator pen starts 5 px right of the current
                                                                                                        ' pen, the same x where the fraction bar begins.
                                                                                                        xxx = xx + a + 5
                                                                                                        yyy = 0
                                                                                                        Lxxx2 = 0
                                                                                                        Lxxx = 0
                                                                                                        nnn = 0
                                                                                                        nnnA = 0

                                                                                                        For i5 As Integer = 0 To sssss.Length - 1
                                                                                                            If sssss.Substring(i5, 1) = "√" Then
                                                                                                                ' In this branch every numerator glyph is shifted
                                                                                                                ' right by haba, while the denominator below starts
                                                                                                                ' unshifted.
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, xxx + haba, yy - 12)
                                                                                                                Lxxx2 = xxx + 15 + 5
                                                                                                                xxx = xxx + 15 + 2
                                                                                                                yyy = 1 * 6
                                                                                                                nnn = 1 * 2
                                                                                                                ' ssz is the x where the radicand starts and zzs is
                                                                                                                ' the number of characters from √ to the end of the
                                                                                                                ' numerator. The overbar below spans 15 * zzs - 7 px
                                                                                                                ' from ssz; for "2√3", zzs = 2 gives a 23 px bar.
                                                                                                                ssz = xxx
                                                                                                                zzs = sssss.Length - sssss.IndexOf("√")
                                                                                                            Else
                                                                                                                If sssss.Substring(i5, 1) = "Æ" Then
                                                                                                                    ' Æ in a numerator is the plus-over-minus sign
                                                                                                                    ' raised to the numerator row, 12 px higher than the
                                                                                                                    ' inline version, and it takes 14 px.
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, xxx + haba, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, xxx + haba, yy - 4)
                                                                                                                    xxx = xxx + 14
                                                                                                                Else
                                                                                                                    If sssss.Substring(i5, 1) = "^" Then
                                                                                                                        ' A small 2 or 3 in the numerator sits 4 px right of
                                                                                                                        ' the pen at the numerator row and takes 10 px.
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, xxx + haba + 4, yy - 12)
                                                                                                                        xxx = xxx + 10
                                                                                                                    Else
                                                                                                                        If sssss.Substring(i5, 1) = "~" Then
                                                                                                                            g.DrawString("3", fonttype2, Brushes.Black, xxx + haba + 4, yy - 12)
                                                                                                                            xxx = xxx + 10
                                                                                                                        Else
                                                                                                                            If sssss.Substring(i5, 1) >= "a" And sssss.Substring(i5, 1) <= "z" Then
                                                                                                                                ' Numerator letters are drawn 3 px above the
                                                                                                                                ' numerator row.
                                                                                                                                g.DrawString(sssss.Substring(i5, 1), fonttype3, Brushes.Black, xxx + haba, (yy - 12) - 5 + 2)

                                                                                                                            Else
                                                                                                                                g.DrawString(sssss.Substring(i5, 1), fonttype1, Brushes.Black, xxx + haba, (yy - 12))

                                                                                                                            End If
                                                                                                                            ' Letters and other numerator characters take 14 px
                                                                                                                            ' each. √ took 17 px above, and ^ and ~ take 10 px.
                                                                                                                            xxx = xxx + 14

                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            ' After √, each + or - sets nnnA. The pen has
                                                                                                            ' already moved 14 px past the sign, so nnnA is 5 px
                                                                                                            ' right of where that sign began.
                                                                                                            If yyy = 6 Then
                                                                                                                If sssss.Substring(i5, 1) = "+" Or sssss.Substring(i5, 1) = "-" Then
                                                                                                                    nnnA = xxx + 5 - 14
                                                                                                                End If
                                                                                                            End If

                                                                                                        Next

                                                                                                        ' Unlike the other branch, this overbar is sized
                                                                                                        ' from zzs, the number of characters from √ to the
                                                                                                        ' end of the numerator, and it does not stop at a
                                                                                                        ' sign after the root.
                                                                                                        If sssss.IndexOf("√") >= 0 Then
                                                                                                            g.DrawLine(pen1b, ssz + haba, yy - 12 + 1, ssz + haba + 15 * zzs - 7, yy - 12 + 1)
                                                                                                        End If


                                                                                                        ' Denominator characters sit in fixed 15 px cells
                                                                                                        ' starting at xx + a + 5, with no haba shift,
                                                                                                        ' because the denominator is the longer part. The
                                                                                                        ' denominator row is 23 px below the caller's y.
                                                                                                        For i4 As Integer = 0 To sssss2.Length - 1

                                                                                                            If sssss2.Substring(i4, 1) >= "a" And sssss2.Substring(i4, 1) <= "z" Then
                                                                                                                ' Denominator letters sit 3 px above the denominator
                                                                                                                ' row.
                                                                                                                g.DrawString(sssss2.Substring(i4, 1), fonttype3, Brushes.Black, xx + a + 5 + 15 * i4, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If sssss2.Substring(i4, 1) = "^" Then
                                                                                                                    ' A small 2 or 3 sits 5 px into its cell and 2 px
                                                                                                                    ' below the denominator row.
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + a + 5 + 5 + 15 * i4, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If sssss2.Substring(i4, 1) = "~" Then
                                                                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + a + 5 + 5 + 15 * i4, 23 + yy - 12 + 2)
                                                                                                                    Else
                                                                                                                        ' ß and á in a denominator draw a radical with a
                                                                                                                        ' short overbar, 10 px for ß and 25 px for á. They
                                                                                                                        ' also set matubar, so the plain denominator
                                                                                                                        ' characters after them drop 4 px under that bar.
                                                                                                                        ' matubar stays set for the rest of the string,
                                                                                                                        ' including later fractions, unless a Ý marker
                                                                                                                        ' clears it.
                                                                                                                        If sssss2.Substring(i4, 1) = "ß" Then
                                                                                                                            ' The √ is drawn 4 px below the denominator row.
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + 15 * i4, 23 + yy - 8)
                                                                                                                            matubar = True

                                                                                                                            ' The short overbar starts 10 px into the cell after
                                                                                                                            ' the √ and lies 3 px below the fraction bar.
                                                                                                                            g.DrawLine(pen1b, xx + a + 15 + 15 * (i4 + 1), 25 + yy - 12 + 3, xx + a + 15 + 15 * (i4 + 1) + 10, 25 + yy - 12 + 3)
                                                                                                                        Else
                                                                                                                            If sssss2.Substring(i4, 1) = "á" Then
                                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + 15 * i4, 23 + yy - 8)
                                                                                                                                matubar = True
                                                                                                                                g.DrawLine(pen1b, xx + a + 15 + 15 * (i4 + 1), 25 + yy - 12 + 3, xx + a + 15 + 15 * (i4 + 1) + 25, 25 + yy - 12 + 3)
                                                                                                                            Else
                                                                                                                                If matubar = False Then
                                                                                                                                    g.DrawString(sssss2.Substring(i4, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * i4, 23 + yy - 12)

                                                                                                                                Else
                                                                                                                                    g.DrawString(sssss2.Substring(i4, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * i4, 23 + yy - 12 + 4)

                                                                                                                                End If

                                                                                                                            End If


                                                                                                                        End If

                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' When the denominator is longer, the bar width
                                                                                                        ' follows it at 13 px per character plus 5. For "12"
                                                                                                        ' that is 31 px: the bar runs from xx + a + 5 to xx
                                                                                                        ' + a + 44, and the pen then advances 43 px.
                                                                                                        sssssz = sssss2.ToString().Length * 13 + 5

                                                                                                        g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + sssssz + 13, 25 + yy - 12)
                                                                                                        ' The pen moves sssssz + 12 px, and KK rises by the
                                                                                                        ' denominator length plus 1.
                                                                                                        a = a + sssssz + 7 + 5
                                                                                                        KK += sssss2.ToString().Length + 1
                                                                                                    Else
                                                                                                        ' haba now centres the denominator under the longer
                                                                                                        ' or equal numerator. For "12" over "5", haba = 7,
                                                                                                        ' so the 5 starts 7 px in.
                                                                                                        haba = (sssss.ToString().Length - sssss2.ToString().Length) * 7
                                                                                                        xxx = xx + a + 5
                                                                                                        yyy = 0
                                                                                                        Lxxx2 = 0
                                                                                                        Lxxx = 0
                                                                                                        nnn = 0
                                                                                                        nnnA = 0

                                                                                                        For i5 As Integer = 0 To sssss.Length - 1
                                                                                                            If sssss.Substring(i5, 1) = "√" Then
                                                                                                                ' In this branch the numerator is not shifted by
                                                                                                                ' haba; it starts at the bar's left end.
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, xxx, yy - 12)
                                                                                                                ' The overbar starts 20 px right of the √, while the
                                                                                                                ' radicand itself continues from 17 px.
                                                                                                                Lxxx2 = xxx + 15 + 5
                                                                                                                xxx = xxx + 15 + 2
                                                                                                                yyy = 1 * 6
                                                                                                                nnn = 1 * 2
                                                                                                            Else
                                                                                                                If sssss.Substring(i5, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, xxx, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, xxx, yy - 4)
                                                                                                                    xxx = xxx + 14
                                                                                                                Else
                                                                                                                    If sssss.Substring(i5, 1) = "^" Then
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, xxx + 4, yy - 12)
                                                                                                                        xxx = xxx + 10
                                                                                                                    Else
                                                                                                                        If sssss.Substring(i5, 1) = "~" Then
                                                                                                                            g.DrawString("3", fonttype2, Brushes.Black, xxx + 4, yy - 12)
                                                                                                                            xxx = xxx + 10

                                                                                                                        Else
                                                                                                                            If sssss.Substring(i5, 1) >= "a" And sssss.Substring(i5, 1) <= "z" Then
                                                                                                                                ' Numerator letters here are drawn 5 px above the
                                                                                                                                ' numerator row, 2 px higher than in the other
                                                                                                                                ' branch.
                                                                                                                                g.DrawString(sssss.Substring(i5, 1), fonttype3, Brushes.Black, xxx, (yy - 12) - 5)

                                                                                                                            Else
                                                                                                                                g.DrawString(sssss.Substring(i5, 1), fonttype1, Brushes.Black, xxx, (yy - 12))

                                                                                                                            End If
                                                                                                                            xxx = xxx + 14

                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            If yyy = 6 Then
                                                                                                                If sssss.Substring(i5, 1) = "+" Or sssss.Substring(i5, 1) = "-" Then
                                                                                                                    nnnA = xxx + 5 - 14
                                                                                                                End If
                                                                                                            End If

                                                                                                        Next
                                                                                                        ' When the numerator holds √, the radicand overbar
                                                                                                        ' stops at nnnA, the position of the last + or -
                                                                                                        ' after the root, so a term following the root is
                                                                                                        ' not covered. With no sign after the root, the bar
                                                                                                        ' runs to the end of the numerator. nnn = 2 also
                                                                                                        ' moves the denominator 2 px right in this case.
                                                                                                        If yyy = 6 Then
                                                                                                            ' Lxxx is 5 px past the end of the numerator.
                                                                                                            Lxxx = xxx + 5
                                                                                                            If Lxxx > nnnA And nnnA > 0 Then
                                                                                                                g.DrawLine(pen1b, Lxxx2, yy - 12 + 1, nnnA, yy - 12 + 1)
                                                                                                            Else
                                                                                                                g.DrawLine(pen1b, Lxxx2, yy - 12 + 1, Lxxx, yy - 12 + 1)
                                                                                                            End If
                                                                                                        End If

                                                                                                        For i4 As Integer = 0 To sssss2.Length - 1

                                                                                                            If sssss2.Substring(i4, 1) >= "a" And sssss2.Substring(i4, 1) <= "z" Then
                                                                                                                ' Denominator positions add haba for centring and
                                                                                                                ' nnn, which is 2 once the numerator holds √.
                                                                                                                g.DrawString(sssss2.Substring(i4, 1), fonttype3, Brushes.Black, xx + a + 5 + haba + nnn + 15 * i4, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If sssss2.Substring(i4, 1) = "^" Then
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + a + 5 + 5 + haba + nnn + 15 * i4, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If sssss2.Substring(i4, 1) = "~" Then
                                                                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + a + 5 + 5 + haba + nnn + 15 * i4, 23 + yy - 12 + 2)
                                                                                                                    Else
                                                                                                                        If sssss2.Substring(i4, 1) = "ß" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + haba + nnn + 15 * i4, 23 + yy - 8)
                                                                                                                            matubar = True
                                                                                                                            ' Same ß overbar as in the other branch, shifted by
                                                                                                                            ' haba + nnn.
                                                                                                                            g.DrawLine(pen1b, xx + a + 15 + haba + nnn + 15 * (i4 + 1), 25 + yy - 12 + 3, xx + a + 15 + haba + nnn + 15 * (i4 + 1) + 10, 25 + yy - 12 + 3)

                                                                                                                        Else
                                                                                                                            If sssss2.Substring(i4, 1) = "á" Then
                                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + haba + nnn + 15 * i4, 23 + yy - 8)
                                                                                                                                matubar = True
                                                                                                                                g.DrawLine(pen1b, xx + a + 15 + haba + nnn + 15 * (i4 + 1), 25 + yy - 12 + 3, xx + a + 15 + haba + nnn + 15 * (i4 + 1) + 25, 25 + yy - 12 + 3)


                                                                                                                            Else
                                                                                                                                If matubar = False Then
                                                                                                                                    g.DrawString(sssss2.Substring(i4, 1), fonttype1, Brushes.Black, xx + a + 5 + haba + nnn + 15 * i4, 23 + yy - 12)

                                                                                                                                Else
                                                                                                                                    g.DrawString(sssss2.Substring(i4, 1), fonttype1, Brushes.Black, xx + a + 5 + haba + nnn + 15 * i4, 23 + yy - 12 + 4)
                                                                                                                                End If

                                                                                                                            End If

                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' When the numerator is at least as long, the bar
                                                                                                        ' uses 14 px per numerator character plus 5, and yyy
                                                                                                        ' adds 6 px when the numerator holds √. For "12"
                                                                                                        ' over "5": sssssz = 33, the bar ends at xx + a +
                                                                                                        ' 40, and the pen advances 40 px.
                                                                                                        sssssz = sssss.ToString().Length * 14 + 5

                                                                                                        g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + sssssz + 7 + yyy, 25 + yy - 12)
                                                                                                        a = a + sssssz + 7 + 5 + yyy - 5
                                                                                                        ' KK rises by the numerator length plus 1. The other
                                                                                                        ' branch uses the denominator length instead, so the
                                                                                                        ' longer part always sets the count.
                                                                                                        KK += sssss.ToString().Length + 1
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        Else
                                                                                            ' LenB equals the character count only for
                                                                                            ' characters that take a single byte in Shift_JIS.
                                                                                            ' These advance 14 px and count 1 toward the wrap.
                                                                                            ' Double-byte characters advance 28 px and count 2.
                                                                                            ' ° is double-byte in Shift_JIS but narrow, so it
                                                                                            ' advances only 12 px while still counting 2.
                                                                                            g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + a, yy)
                                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                a = a + 14
                                                                                                KK += 1
                                                                                            Else
                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    a = a + 12

                                                                                                Else
                                                                                                    a = a + 28
                                                                                                End If

                                                                                                KK += 2
                                                                                            End If
                                                                                        End If


                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' This is the wrap rule. KK counts half-width units: 1 for a single-byte character or
            ' marker glyph, 2 for a double-byte character. a is the pen offset in pixels from xx.
            ' A row ends when KK reaches 2 * su or the pen passes 27 * su pixels, whichever comes
            ' first. With su = 35 that is 70 units or 945 px. After a break the next row starts
            ' cbai = 40 px lower at xx. The check runs after every pass, including passes over
            ' padding.
            If KK >= su * 2 Or a > 27 * su Then
                ' A comma or full stop, full-width or half-width, that would otherwise open the
                ' next row is drawn at the end of this one instead. Remove(0, 1) drops the
                ' character already drawn, so the punctuation moves to the front and the Remove at
                ' the bottom of the loop takes it off as well. The appended space keeps the string
                ' long enough for the fixed pass count.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The punctuation is drawn right after the last glyph, on the row that has
                    ' just reached its limit.
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + a, yy)
                    ' Example: st = "x。y" when the wrap fires on x. The 。 is drawn, st becomes
                    ' "x。y ", the next Remove gives "。y ", and the Remove at the bottom of the
                    ' loop leaves "y ", so the next row starts with y.
                    st = st + " "

                    st = st.Remove(0, 1)
                End If
                KZ = a
                KK = 0
                yy = yy + cbai
                a = 0
            End If
            ' Each pass removes exactly one character. The token branches above leave st beginning
            ' with the character this Remove should drop.
            st = st.Remove(0, 1)
        Next
        ' Only the local scratch pair is disposed here. The sheet's g and img stay open for later
        ' calls.
        g3.Dispose()
        img3.Dispose()
    End Sub

    ''' <summary>
    ''' Lays out the same markup as gyou2, with the same widths and wrap rule, but draws on the
    ''' shared 300 by 600 img3 through g3 instead of the sheet, and anything past its edges is
    ''' clipped. It has no Þ or Ý markers and no matubar. The numerator recognises only √, Æ and ^,
    ''' and the denominator draws every character plainly, with letters in italic. Radicand
    ''' characters use fntcc and fnt whichever set is chosen.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, ByVal st As String, su As Integer)
        Dim ssz As Integer
        Dim zzs As Integer
        ' img4 is this routine's scratch bitmap for tall brackets, which leaves the name img3 for
        ' the shared drawing target.
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)

        Dim KZ As Integer
        Dim nisi As Integer
        Dim sssssa As String
        Dim sssss As String
        Dim sssss2 As String
        Dim sssss3 As String
        Dim haba As Integer
        Dim sssssz As Integer
        Dim xxx, yyy, Lxxx, Lxxx2, nnn, nnnA As Integer
        Dim cbai As Integer = 40
        yy = 12 + yy
        Dim a As Integer
        a = 0
        Dim KK As Integer
        KK = 0
        For i As Integer = 1 To st.Length
            ' Lowercase a to z are italic, drawn 4 px above the row, and advance 22 px for m and w
            ' and 15 px for the rest, as in gyou2.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    a = a + 22
                Else
                    a = a + 15
                End If
                KK += 1
            Else
                If Strings.Left(st, 1) = "$" Then
                    ' $..$ is parsed, padded and sized as in gyou2: 32 px and 1 unit per
                    ' character. A missing closing $ makes Strings.Left throw ArgumentException.
                    st = st.Remove(0, 1) + "   "
                    nisi = st.IndexOf("$")

                    sssss = Strings.Left(st, nisi)
                    sssss3 = ""
                    For i3 As Integer = 1 To sssss.Length + 2
                        sssss3 = sssss3 + " "
                    Next

                    st = st.Remove(0, nisi) + sssss3
                    g3.DrawString(sssss, fnti, Brushes.Black, xx + a + 3, yy)

                    a = a + sssss.Length * 32
                    KK += sssss.Length
                Else
                    If Strings.Left(st, 1) = "Ò" Then
                        g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                        a = a + 12
                        KK += 1
                    Else
                        If Strings.Left(st, 1) = "Ó" Then
                            g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                            a = a + 12
                            KK += 1
                        Else
                            If Strings.Left(st, 1) = "~" Then
                                g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy)
                                a = a + 12
                                KK += 1
                            Else

                                If Strings.Left(st, 1) = "¡" Then
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + a + 3, yy)
                                    a = a + 12
                                    KK += 1
                                Else
                                    If Strings.Left(st, 1) = "Í" Then
                                        ' The bracket is stretched from img4 onto g3 at twice its
                                        ' height, 50 by 200, as an opaque white box. On the 600 px
                                        ' tall img3, the box is cut off once yy - 12 passes 400.
                                        g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                        g3.DrawImage(img4, xx + a + 5, yy - 12, 50, 200)
                                        a = a + 14 - 3
                                        KK += 1
                                    Else
                                        If Strings.Left(st, 1) = "Ì" Then
                                            g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                            g3.DrawImage(img4, xx + a + 3, yy - 12, 50, 200)
                                            a = a + 14 - 3 - 2 + 3
                                            KK += 1
                                        Else
                                            If Strings.Left(st, 1) = "Ú" Then
                                                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                g3.DrawImage(img4, xx + a + 5, yy - 12, 50, 200)
                                                a = a + 14 - 3
                                                KK += 1
                                            Else
                                                If Strings.Left(st, 1) = "Ù" Then
                                                    g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                    g3.DrawImage(img4, xx + a + 3, yy - 12, 50, 200)
                                                    a = a + 14 - 3 - 2 + 3
                                                    KK += 1
                                                Else

                                                    If Strings.Left(st, 1) = "&" Then
                                                        ' &..& draws a radical: 19 px for the sign, then
                                                        ' radicand characters at 18, 10, 15 or 23 px as in
                                                        ' gyou2.
                                                        st = st.Remove(0, 1) + "   "
                                                        nisi = st.IndexOf("&")
                                                        sssss = Strings.Left(st, nisi)
                                                        sssss3 = ""
                                                        For i3 As Integer = 1 To sssss.Length + 2
                                                            sssss3 = sssss3 + " "
                                                        Next

                                                        st = st.Remove(0, nisi) + sssss3
                                                        g3.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)

                                                        a = a + 19
                                                        KK += 1
                                                        sssssa = sssss
                                                        For i2 As Integer = 1 To sssss.Length
                                                            If Strings.Left(sssssa, 1) >= "a" And Strings.Left(sssssa, i) < "{" Then
                                                                g3.DrawString(Strings.Left(sssssa, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 3)
                                                                If Strings.Left(sssssa, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                    a = a + 18
                                                                Else
                                                                    a = a + 18
                                                                End If
                                                                KK += 1
                                                            Else
                                                                If Strings.Left(sssssa, 1) = "^" Then
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + a, yy)
                                                                    a = a + 10
                                                                    KK += 1
                                                                Else
                                                                    If Strings.Left(sssssa, 1) >= "'" And Strings.Left(sssssa, 1) < ":" Then
                                                                        g3.DrawString(Strings.Left(sssssa, 1), fnt, Brushes.Black, xx + a, yy - 6 + 7)
                                                                        a = a + 15
                                                                        KK += 1
                                                                    Else
                                                                        g3.DrawString(Strings.Left(sssssa, 1), fnt, Brushes.Black, xx + a, yy - 6 + 7)
                                                                        a = a + 23
                                                                        KK += 1
                                                                    End If
                                                                End If
                                                            End If
                                                            sssssa = sssssa.Remove(0, 1)
                                                        Next
                                                        ' Same overbar formula as gyou2: it starts
                                                        ' sssss.Length * 16 - 10 px before the pen's end
                                                        ' position and runs to 5 px past it.
                                                        g3.DrawLine(pen1b, xx + a - sssss.Length * 16 + 10, yy + 1, xx + a + 5, yy + 1)

                                                    Else
                                                        If Strings.Left(st, 1) = "@" Then
                                                            ' @..@ is a plain run at 16 px per character, as in
                                                            ' gyou2.
                                                            st = st.Remove(0, 1) + "   "
                                                            nisi = st.IndexOf("@")
                                                            sssss = Strings.Left(st, nisi)
                                                            sssss3 = ""
                                                            For i3 As Integer = 1 To sssss.Length + 2
                                                                sssss3 = sssss3 + " "
                                                            Next

                                                            st = st.Remove(0, nisi) + sssss3
                                                            g3.DrawString(sssss, fonttype1, Brushes.Black, xx + a + 3, yy)

                                                            a = a + sssss.Length * 16 + 0
                                                            KK += sssss.Length
                                                        Else
                                                            If Strings.Left(st, 1) = "¢" Then
                                                                ' ¢..¢ draws its run under the same 24 or 36 px arc
                                                                ' as gyou2.
                                                                st = st.Remove(0, 1) + "   "
                                                                nisi = st.IndexOf("¢")
                                                                sssss = Strings.Left(st, nisi)
                                                                sssss3 = ""
                                                                For i3 As Integer = 1 To sssss.Length + 2
                                                                    sssss3 = sssss3 + " "
                                                                Next

                                                                st = st.Remove(0, nisi) + sssss3
                                                                g3.DrawString(sssss, fonttype1, Brushes.Black, xx + a + 3, yy)
                                                                If sssss.Length = 2 Then
                                                                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 20 + 4, 10, 180 + 5, 180 - 10)
                                                                Else
                                                                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 20 + 12 + 4, 10, 180 + 5, 180 - 10)

                                                                End If
                                                                a = a + sssss.Length * 16
                                                                KK += sssss.Length
                                                            Else
                                                                If Strings.Left(st, 1) = "Æ" Then
                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + a + 3, yy - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + a + 3, yy + 8)
                                                                    a = a + 17
                                                                    KK += 1
                                                                Else
                                                                    If Strings.Left(st, 1) = "^" Then
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy)

                                                                        a = a + 12
                                                                        KK += 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Ò" Then
                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                                                                            a = a + 12
                                                                            KK += 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "Ó" Then
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                                                                                a = a + 12
                                                                                KK += 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "#" Then
                                                                                    ' Fractions are parsed exactly as in gyou2, with the
                                                                                    ' same fixed padding after the closing #.
                                                                                    st = st.Remove(0, 1) + "  "
                                                                                    nisi = st.IndexOf("/")
                                                                                    sssss = Strings.Left(st, nisi)
                                                                                    st = st.Remove(0, nisi + 1) + "                   　  "
                                                                                    nisi = st.IndexOf("#")
                                                                                    sssss2 = Strings.Left(st, nisi)
                                                                                    st = st.Remove(0, nisi) + "                    　 "
                                                                                    a = a + 2
                                                                                    ' The bare 0 case and the denominator-of-1 case
                                                                                    ' match gyou2 in drawing and advance.
                                                                                    If sssss = "0" Then
                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + a, yy)
                                                                                        a = a + 15
                                                                                        KK += 1
                                                                                    Else
                                                                                        If sssss2 = "1" Then

                                                                                            g3.DrawString(sssss, fonttype1, Brushes.Black, xx + a, yy)
                                                                                            a = a + sssss.Length * 15 + 0
                                                                                            KK += sssss.ToString().Length

                                                                                        Else
                                                                                            ' Stacked fraction with the longer denominator: the
                                                                                            ' numerator is centred by haba.
                                                                                            If sssss.ToString().Length < sssss2.ToString().Length Then

                                                                                                haba = (sssss2.ToString().Length - sssss.ToString().Length) * 7
                                                                                                xxx = xx + a + 5
                                                                                                yyy = 0
                                                                                                Lxxx2 = 0
                                                                                                Lxxx = 0
                                                                                                nnn = 0
                                                                                                nnnA = 0

                                                                                                For i5 As Integer = 0 To sssss.Length - 1
                                                                                                    If sssss.Substring(i5, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, xxx + haba, yy - 12)
                                                                                                        Lxxx2 = xxx + 15 + 5
                                                                                                        xxx = xxx + 15 + 2
                                                                                                        yyy = 1 * 6
                                                                                                        nnn = 1 * 2
                                                                                                        ssz = xxx
                                                                                                        zzs = sssss.Length - sssss.IndexOf("√")
                                                                                                    Else
                                                                                                        If sssss.Substring(i5, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, xxx + haba, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, xxx + haba, yy - 4)
                                                                                                            xxx = xxx + 14
                                                                                                        Else
                                                                                                            ' Only ^ gets a small 2 in this numerator. ~ falls
                                                                                                            ' through and is drawn as itself, 14 px wide.
                                                                                                            If sssss.Substring(i5, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, xxx + haba + 4, yy - 12)
                                                                                                                xxx = xxx + 10
                                                                                                            Else
                                                                                                                If sssss.Substring(i5, 1) >= "a" And sssss.Substring(i5, 1) <= "z" Then
                                                                                                                    g3.DrawString(sssss.Substring(i5, 1), fonttype3, Brushes.Black, xxx + haba, (yy - 12) - 5 + 2)

                                                                                                                Else
                                                                                                                    g3.DrawString(sssss.Substring(i5, 1), fonttype1, Brushes.Black, xxx + haba, (yy - 12))

                                                                                                                End If
                                                                                                                xxx = xxx + 14

                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If yyy = 6 Then
                                                                                                        If sssss.Substring(i5, 1) = "+" Or sssss.Substring(i5, 1) = "-" Then
                                                                                                            nnnA = xxx + 5 - 14
                                                                                                        End If
                                                                                                    End If

                                                                                                Next
                                                                                                ' The radicand overbar starts at ssz and runs 15 *
                                                                                                ' zzs - 7 px, as in gyou2.
                                                                                                If sssss.IndexOf("√") >= 0 Then
                                                                                                    g3.DrawLine(pen1b, ssz + haba, yy - 12 + 1, ssz + haba + 15 * zzs - 7, yy - 12 + 1)
                                                                                                End If

                                                                                                ' The denominator has no markers here. Letters are
                                                                                                ' italic and 3 px up, and every other character,
                                                                                                ' including ^, ~, ß and á, is drawn plainly in a 15
                                                                                                ' px cell.
                                                                                                For i4 As Integer = 0 To sssss2.Length - 1

                                                                                                    If sssss2.Substring(i4, 1) >= "a" And sssss2.Substring(i4, 1) <= "z" Then
                                                                                                        g3.DrawString(sssss2.Substring(i4, 1), fonttype3, Brushes.Black, xx + a + 5 + 15 * i4, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(sssss2.Substring(i4, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * i4, 23 + yy - 12)

                                                                                                    End If
                                                                                                Next
                                                                                                ' Bar and advance match gyou2's longer-denominator
                                                                                                ' case. For "12": a 31 px base, a bar ending at xx +
                                                                                                ' a + 44, and a 43 px advance.
                                                                                                sssssz = sssss2.ToString().Length * 13 + 5

                                                                                                g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + sssssz + 13, 25 + yy - 12)
                                                                                                a = a + sssssz + 7 + 5
                                                                                                KK += sssss2.ToString().Length + 1
                                                                                            Else
                                                                                                ' Numerator at least as long: the denominator is
                                                                                                ' centred by haba and, after √, shifted 2 px right
                                                                                                ' by nnn.
                                                                                                haba = (sssss.ToString().Length - sssss2.ToString().Length) * 7
                                                                                                xxx = xx + a + 5
                                                                                                yyy = 0
                                                                                                Lxxx2 = 0
                                                                                                Lxxx = 0
                                                                                                nnn = 0
                                                                                                nnnA = 0

                                                                                                For i5 As Integer = 0 To sssss.Length - 1
                                                                                                    If sssss.Substring(i5, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, xxx, yy - 12)
                                                                                                        Lxxx2 = xxx + 15 + 5
                                                                                                        xxx = xxx + 15 + 2
                                                                                                        yyy = 1 * 6
                                                                                                        nnn = 1 * 2
                                                                                                    Else
                                                                                                        If sssss.Substring(i5, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, xxx, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, xxx, yy - 4)
                                                                                                            xxx = xxx + 14
                                                                                                        Else
                                                                                                            If sssss.Substring(i5, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, xxx + 4, yy - 12)
                                                                                                                xxx = xxx + 10
                                                                                                            Else
                                                                                                                If sssss.Substring(i5, 1) >= "a" And sssss.Substring(i5, 1) <= "z" Then
                                                                                                                    ' Numerator letters are 3 px above the row in both
                                                                                                                    ' of gyou23's branches.
                                                                                                                    g3.DrawString(sssss.Substring(i5, 1), fonttype3, Brushes.Black, xxx, (yy - 12) - 5 + 2)

                                                                                                                Else
                                                                                                                    g3.DrawString(sssss.Substring(i5, 1), fonttype1, Brushes.Black, xxx, (yy - 12))

                                                                                                                End If
                                                                                                                xxx = xxx + 14

                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If yyy = 6 Then
                                                                                                        If sssss.Substring(i5, 1) = "+" Or sssss.Substring(i5, 1) = "-" Then
                                                                                                            nnnA = xxx + 5 - 14
                                                                                                        End If
                                                                                                    End If

                                                                                                Next
                                                                                                ' The overbar stops at a sign after the root, as in
                                                                                                ' gyou2.
                                                                                                If yyy = 6 Then
                                                                                                    Lxxx = xxx + 5
                                                                                                    If Lxxx > nnnA And nnnA > 0 Then
                                                                                                        g3.DrawLine(pen1b, Lxxx2, yy - 12 + 1, nnnA, yy - 12 + 1)
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, Lxxx2, yy - 12 + 1, Lxxx, yy - 12 + 1)
                                                                                                    End If
                                                                                                End If

                                                                                                For i4 As Integer = 0 To sssss2.Length - 1

                                                                                                    If sssss2.Substring(i4, 1) >= "a" And sssss2.Substring(i4, 1) <= "z" Then
                                                                                                        g3.DrawString(sssss2.Substring(i4, 1), fonttype3, Brushes.Black, xx + a + 5 + haba + nnn + 15 * i4, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(sssss2.Substring(i4, 1), fonttype1, Brushes.Black, xx + a + 5 + haba + nnn + 15 * i4, 23 + yy - 12)

                                                                                                    End If

                                                                                                Next
                                                                                                sssssz = sssss.ToString().Length * 14 + 5

                                                                                                g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + sssssz + 7 + yyy, 25 + yy - 12)
                                                                                                a = a + sssssz + 7 + 5 + yyy - 5
                                                                                                KK += sssss.ToString().Length + 1
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Else
                                                                                    ' Plain characters take 14 px and 1 unit when
                                                                                    ' single-byte, 28 px and 2 units when double-byte,
                                                                                    ' and 12 px with 2 units for °.
                                                                                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + a, yy)
                                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                        a = a + 14
                                                                                        KK += 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "°" Then
                                                                                            a = a + 12

                                                                                        Else
                                                                                            a = a + 28
                                                                                        End If

                                                                                        KK += 2
                                                                                    End If
                                                                                End If


                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Same wrap test as gyou2: 2 * su units or more than 27 * su px.
            If KK >= su * 2 Or a > 27 * su Then
                ' A comma or full stop that would open the next row is kept on this one, as in
                ' gyou2.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + a, yy)
                    st = st + " "

                    st = st.Remove(0, 1)
                End If
                KZ = a
                KK = 0
                yy = yy + cbai
                a = 0
            End If
            st = st.Remove(0, 1)
        Next
        ' Only img4 is disposed; the shared img3 and g3 stay usable after the call.
        g4.Dispose()
        img4.Dispose()
    End Sub


    ''' <summary>
    ''' Measures a string the way gyou2 draws it and returns the pen offset, relative to xx, reached
    ''' when the last "=" is met. Nothing is drawn on the page: only a local scratch bitmap is
    ''' touched. With no "=" in the string the result is 0. The xx and yy arguments do not change
    ''' the result. su does change it, because the offset restarts at 0 after a wrap, so the value
    ''' is measured within the row that holds the "=". Callers subtract two results to shift a step
    ''' right so that its "=" falls under the "=" of the first step.
    ''' </summary>
    Public Function GyouIti(xx As Integer, yy As Integer, ByVal st As String, su As Integer) As Integer
        ' Nothing drawn on this scratch bitmap feeds into the result, which depends only on a.
        Dim img3 As New Bitmap(50, 100)
        Dim g3 As Graphics = Graphics.FromImage(img3)

        Dim matubar As Boolean = False

        Dim KZ As Integer
        Dim nisi As Integer
        Dim sssssa As String
        Dim sssss As String
        Dim sssss2 As String
        Dim sssss3 As String
        Dim haba As Integer
        Dim sssssz As Integer
        Dim xxx, yyy, Lxxx, Lxxx2, nnn, nnnA As Integer
        Dim ssz As Integer
        Dim zzs As Integer
        Dim cbai As Integer = 40
        ' yy is shifted as in gyou2, but nothing returned depends on it.
        yy = 12 + yy
        Dim a As Integer
        a = 0
        Dim KK As Integer
        KK = 0
        ' Every advance and KK increment in this loop must match gyou2 for the same character or
        ' token. The widths are fixed numbers rather than font measurements, so a width changed
        ' only in gyou2 makes the "=" alignment drift.
        For i As Integer = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                matubar = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    matubar = False
                Else
                    ' Same letter widths as gyou2: 22 px for m and w, 15 px for the other letters.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            a = a + 22
                        Else
                            a = a + 15
                        End If
                        KK += 1
                    Else

                        ' The pen position at the "=" is recorded, and the "=" then advances 14 px as
                        ' in gyou2. A later "=" overwrites the result.
                        If Strings.Left(st, 1) = "=" Then
                            ' An "=" inside a $, &, @ or ¢ run or inside a fraction is consumed
                            ' with its token and never reaches this test, so only a bare "=" is
                            ' recorded. For "2x+3=7" the pen is at 14 + 15 + 14 + 14 = 57 px when
                            ' the "=" is met, so the result is 57.
                            GyouIti = a
                            a = a + 14
                            KK += 1
                        Else
                            If Strings.Left(st, 1) = "$" Then
                                ' Run tokens are parsed and padded as in gyou2, so the pass count
                                ' and the contents of st stay in step with it.
                                st = st.Remove(0, 1) + "   "
                                nisi = st.IndexOf("$")
                                sssss = Strings.Left(st, nisi)
                                sssss3 = ""
                                For i3 As Integer = 1 To sssss.Length + 2
                                    sssss3 = sssss3 + " "
                                Next

                                st = st.Remove(0, nisi) + sssss3
                                ' 32 px and 1 unit per character, the same as gyou2 uses for $
                                ' runs.
                                a = a + sssss.Length * 32
                                KK += sssss.Length
                            Else
                                If Strings.Left(st, 1) = "Ò" Then
                                    ' Ò, Ó, ~ and ¡ each take 12 px and 1 unit, as in gyou2.
                                    a = a + 12
                                    KK += 1
                                Else
                                    If Strings.Left(st, 1) = "Ó" Then
                                        a = a + 12
                                        KK += 1
                                    Else
                                        If Strings.Left(st, 1) = "~" Then
                                            a = a + 12
                                            KK += 1
                                        Else
                                            If Strings.Left(st, 1) = "¡" Then
                                                a = a + 12
                                                KK += 1
                                            Else
                                                If Strings.Left(st, 1) = "Í" Then
                                                    ' The bracket glyph is still drawn onto the scratch
                                                    ' bitmap, but only the 11 px advance reaches the
                                                    ' result.
                                                    g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g3.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                                    a = a + 14 - 3
                                                    KK += 1
                                                Else
                                                    If Strings.Left(st, 1) = "Ì" Then
                                                        g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                        g3.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                        ' Closing brackets advance 12 px.
                                                        a = a + 14 - 3 - 2 + 3
                                                        KK += 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ú" Then
                                                            g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                            g3.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                            a = a + 14 - 3
                                                            KK += 1
                                                        Else
                                                            If Strings.Left(st, 1) = "Ù" Then
                                                                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                                g3.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                                a = a + 14 - 3 - 2 + 3
                                                                KK += 1
                                                            Else

                                                                If Strings.Left(st, 1) = "&" Then
                                                                    st = st.Remove(0, 1) + "   "
                                                                    nisi = st.IndexOf("&")
                                                                    sssss = Strings.Left(st, nisi)
                                                                    sssss3 = ""
                                                                    For i3 As Integer = 1 To sssss.Length + 2
                                                                        sssss3 = sssss3 + " "
                                                                    Next

                                                                    st = st.Remove(0, nisi) + sssss3

                                                                    ' 19 px for the radical sign, then the radicand's
                                                                    ' per-character widths: 18 px for letters, 10 px for
                                                                    ' ^, 15 px for ' to 9 and 23 px for anything else.
                                                                    ' The overbar adds nothing.
                                                                    a = a + 19
                                                                    KK += 1
                                                                    sssssa = sssss
                                                                    For i2 As Integer = 1 To sssss.Length
                                                                        If Strings.Left(sssssa, 1) >= "a" And Strings.Left(sssssa, i) < "{" Then
                                                                            If Strings.Left(sssssa, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                                a = a + 18
                                                                            Else
                                                                                a = a + 18
                                                                            End If
                                                                            KK += 1
                                                                        Else
                                                                            If Strings.Left(sssssa, 1) = "^" Then

                                                                                a = a + 10
                                                                                KK += 1
                                                                            Else
                                                                                If Strings.Left(sssssa, 1) >= "'" And Strings.Left(sssssa, 1) < ":" Then
                                                                                    a = a + 15
                                                                                    KK += 1
                                                                                Else

                                                                                    a = a + 23
                                                                                    KK += 1
                                                                                End If
                                                                            End If
                                                                        End If
                                                                        sssssa = sssssa.Remove(0, 1)
                                                                    Next

                                                                Else
                                                                    If Strings.Left(st, 1) = "@" Then
                                                                        st = st.Remove(0, 1) + "   "
                                                                        nisi = st.IndexOf("@")
                                                                        sssss = Strings.Left(st, nisi)
                                                                        sssss3 = ""
                                                                        For i3 As Integer = 1 To sssss.Length + 2
                                                                            sssss3 = sssss3 + " "
                                                                        Next

                                                                        st = st.Remove(0, nisi) + sssss3

                                                                        ' 16 px per character for @ runs, and the same for ¢
                                                                        ' runs below.
                                                                        a = a + sssss.Length * 16 + 0
                                                                        KK += sssss.Length
                                                                    Else
                                                                        If Strings.Left(st, 1) = "¢" Then
                                                                            st = st.Remove(0, 1) + "   "
                                                                            nisi = st.IndexOf("¢")
                                                                            sssss = Strings.Left(st, nisi)
                                                                            sssss3 = ""
                                                                            For i3 As Integer = 1 To sssss.Length + 2
                                                                                sssss3 = sssss3 + " "
                                                                            Next

                                                                            st = st.Remove(0, nisi) + sssss3
                                                                            a = a + sssss.Length * 16
                                                                            KK += sssss.Length
                                                                        Else
                                                                            If Strings.Left(st, 1) = "Æ" Then
                                                                                ' 17 px for Æ and 12 px for ^, as in gyou2.
                                                                                a = a + 17
                                                                                KK += 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "^" Then

                                                                                    a = a + 12
                                                                                    KK += 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ò" Then
                                                                                        a = a + 12
                                                                                        KK += 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "Ó" Then
                                                                                            a = a + 12
                                                                                            KK += 1
                                                                                        Else
                                                                                            If Strings.Left(st, 1) = "#" Then
                                                                                                ' Same fraction parsing and padding as gyou2.
                                                                                                st = st.Remove(0, 1) + "  "
                                                                                                nisi = st.IndexOf("/")
                                                                                                sssss = Strings.Left(st, nisi)
                                                                                                st = st.Remove(0, nisi + 1) + "                   　  "
                                                                                                nisi = st.IndexOf("#")
                                                                                                sssss2 = Strings.Left(st, nisi)
                                                                                                st = st.Remove(0, nisi) + "                    　 "
                                                                                                ' The 2 px gap before each fraction is counted here
                                                                                                ' too.
                                                                                                a = a + 2
                                                                                                If sssss = "0" Then
                                                                                                    a = a + 15
                                                                                                    KK += 1
                                                                                                Else
                                                                                                    If sssss2 = "1" Then


                                                                                                        ' 15 px per numerator character when the denominator
                                                                                                        ' is 1.
                                                                                                        a = a + sssss.Length * 15 + 0
                                                                                                        KK += sssss.ToString().Length

                                                                                                    Else
                                                                                                        If sssss.ToString().Length < sssss2.ToString().Length Then

                                                                                                            ' In this branch the advance depends only on the
                                                                                                            ' denominator length. The loops below track
                                                                                                            ' positions and matubar without changing a.
                                                                                                            haba = (sssss2.ToString().Length - sssss.ToString().Length) * 7
                                                                                                            xxx = xx + a + 5
                                                                                                            yyy = 0
                                                                                                            Lxxx2 = 0
                                                                                                            Lxxx = 0
                                                                                                            nnn = 0
                                                                                                            nnnA = 0

                                                                                                            For i5 As Integer = 0 To sssss.Length - 1
                                                                                                                If sssss.Substring(i5, 1) = "√" Then
                                                                                                                    Lxxx2 = xxx + 15 + 5
                                                                                                                    xxx = xxx + 15 + 2
                                                                                                                    yyy = 1 * 6
                                                                                                                    nnn = 1 * 2
                                                                                                                    ssz = xxx
                                                                                                                    zzs = sssss.Length - sssss.IndexOf("√")
                                                                                                                Else
                                                                                                                    If sssss.Substring(i5, 1) = "Æ" Then
                                                                                                                        xxx = xxx + 14
                                                                                                                    Else
                                                                                                                        If sssss.Substring(i5, 1) = "^" Then
                                                                                                                            xxx = xxx + 10
                                                                                                                        Else
                                                                                                                            xxx = xxx + 14

                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                                If yyy = 6 Then
                                                                                                                    If sssss.Substring(i5, 1) = "+" Or sssss.Substring(i5, 1) = "-" Then
                                                                                                                        nnnA = xxx + 5 - 14
                                                                                                                    End If
                                                                                                                End If

                                                                                                            Next

                                                                                                            For i4 As Integer = 0 To sssss2.Length - 1

                                                                                                                If sssss2.Substring(i4, 1) >= "a" And sssss2.Substring(i4, 1) <= "z" Then
                                                                                                                Else
                                                                                                                    If sssss2.Substring(i4, 1) = "^" Then
                                                                                                                    Else
                                                                                                                        If sssss2.Substring(i4, 1) = "ß" Then
                                                                                                                            matubar = True
                                                                                                                        Else
                                                                                                                            If sssss2.Substring(i4, 1) = "á" Then
                                                                                                                                matubar = True
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next
                                                                                                            ' Must stay equal to the width gyou2 gives a
                                                                                                            ' fraction whose denominator is the longer part.
                                                                                                            sssssz = sssss2.ToString().Length * 13 + 5

                                                                                                            a = a + sssssz + 7 + 5
                                                                                                            KK += sssss2.ToString().Length + 1
                                                                                                        Else
                                                                                                            haba = (sssss.ToString().Length - sssss2.ToString().Length) * 7
                                                                                                            xxx = xx + a + 5
                                                                                                            yyy = 0
                                                                                                            Lxxx2 = 0
                                                                                                            Lxxx = 0
                                                                                                            nnn = 0
                                                                                                            nnnA = 0

                                                                                                            ' yyy is the only value from this loop that reaches
                                                                                                            ' a: a √ anywhere in the numerator adds 6 px to the
                                                                                                            ' advance.
                                                                                                            For i5 As Integer = 0 To sssss.Length - 1
                                                                                                                If sssss.Substring(i5, 1) = "√" Then
                                                                                                                    Lxxx2 = xxx + 15 + 5
                                                                                                                    xxx = xxx + 15 + 2
                                                                                                                    yyy = 1 * 6
                                                                                                                    nnn = 1 * 2
                                                                                                                Else
                                                                                                                    If sssss.Substring(i5, 1) = "Æ" Then
                                                                                                                        xxx = xxx + 14
                                                                                                                    Else
                                                                                                                        If sssss.Substring(i5, 1) = "^" Then
                                                                                                                            xxx = xxx + 10
                                                                                                                        Else
                                                                                                                            xxx = xxx + 14

                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                                If yyy = 6 Then
                                                                                                                    If sssss.Substring(i5, 1) = "+" Or sssss.Substring(i5, 1) = "-" Then
                                                                                                                        nnnA = xxx + 5 - 14
                                                                                                                    End If
                                                                                                                End If

                                                                                                            Next
                                                                                                            If yyy = 6 Then
                                                                                                                Lxxx = xxx + 5
                                                                                                            End If

                                                                                                            For i4 As Integer = 0 To sssss2.Length - 1
                                                                                                                If sssss2.Substring(i4, 1) >= "a" And sssss2.Substring(i4, 1) <= "z" Then
                                                                                                                Else
                                                                                                                    If sssss2.Substring(i4, 1) = "^" Then
                                                                                                                    Else
                                                                                                                        If sssss2.Substring(i4, 1) = "ß" Then
                                                                                                                            matubar = True

                                                                                                                        Else
                                                                                                                            If sssss2.Substring(i4, 1) = "á" Then
                                                                                                                                matubar = True
                                                                                                                            End If

                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next
                                                                                                            ' Must stay equal to the width gyou2 gives a
                                                                                                            ' fraction whose numerator is at least as long as
                                                                                                            ' the denominator, including the extra 6 px when it
                                                                                                            ' holds √.
                                                                                                            sssssz = sssss.ToString().Length * 14 + 5

                                                                                                            a = a + sssssz + 7 + 5 + yyy - 5
                                                                                                            KK += sssss.ToString().Length + 1
                                                                                                        End If
                                                                                                    End If
                                                                                                End If
                                                                                            Else

                                                                                                ' Default characters: 14 px for single-byte, 28 px
                                                                                                ' for double-byte, and 12 px for °.
                                                                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                    a = a + 14
                                                                                                    KK += 1
                                                                                                Else
                                                                                                    If Strings.Left(st, 1) = "°" Then
                                                                                                        a = a + 12

                                                                                                    Else
                                                                                                        a = a + 28
                                                                                                    End If

                                                                                                    KK += 2
                                                                                                End If
                                                                                            End If


                                                                                        End If
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Same wrap rule as gyou2. Keeping them equal matters because a wrap resets a, and
            ' with it the returned offset.
            If KK >= su * 2 Or a > 27 * su Then
                ' The punctuation is moved onto this row exactly as in gyou2, without drawing, so
                ' the pass count and the restarted offset stay the same.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st + " "

                    st = st.Remove(0, 1)
                End If
                KZ = a
                KK = 0
                yy = yy + cbai
                a = 0
            End If
            st = st.Remove(0, 1)
        Next
        g3.Dispose()
        img3.Dispose()
    End Function

    ''' <summary>
    ''' Builds the whole sheet on img: the question sheet in the top part and the answer sheet 1040
    ''' px lower, then shows it. Everything is read from Form81 at load time, so Form81 must hold
    ''' its selections before this form is loaded.
    ''' </summary>
    Private Sub Form87_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sss As Integer
        Dim ssss As Integer
        ' moniz(1) to moniz(4) hold the four chosen question numbers; index 0 is not used.
        Dim moniz(4) As Integer

        ' RadioButton1 selects the bold set. fonttype1 is body text, fonttype2 small digits,
        ' fonttype3 italic letters and fonttype4 titles. They must be set before the first gyou2
        ' call, because gyou2 draws with them.
        If Form81.RadioButton1.Checked = True Then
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

        ' moji is the string being split, kj3 is the index of its next backslash, and pper, pper2
        ' and pperz2 receive the parts.
        Dim pper, pperz2, pper2, moji As String
        ' sss2 lengthens the layout-4 line. Taka, Hutoi and tenn hold GyouIti offsets used to line
        ' up "=" signs.
        Dim kj3, sss2, Taka, Hutoi, tenn As Integer
        ' gomi to gomi12 receive the backslash-separated answer parts used by layouts 5 to 7.
        Dim gomi, gomi2, gomi3, gomi4, gomi5, gomi6, gomi7, gomi8, gomi9, gomi10, gomi11, gomi12 As String
        ' Copies indexes 0 to 100. mondai has 121 slots, but entries above 100 are not copied.
        For i32 As Integer = 0 To 100
            ' Each entry is copied into this form's own arrays, so the drawing below uses the
            ' values Form81 held at load time.
            mondai(i32) = Form81.mondai(i32)
            moniti(i32) = Form81.moniti(i32)
            monstkota(i32) = Form81.monstkota(i32)
            monkotas(i32) = Form81.monkotas(i32)
        Next

        ' The four question numbers come from TextBox3 to TextBox6. CInt throws
        ' InvalidCastException on an empty or non-numeric box, and Load stops there with nothing
        ' shown. Each number n indexes mondai, monstkota and monkotas directly. The answer layouts
        ' also read monstkota(n + 10) and, in layouts 1, 3 and 5, monstkota(n + 20), so n above 80
        ' throws IndexOutOfRangeException there.
        moniz(1) = CInt(Form81.TextBox3.Text)
        moniz(2) = CInt(Form81.TextBox4.Text)
        moniz(3) = CInt(Form81.TextBox5.Text)
        moniz(4) = CInt(Form81.TextBox6.Text)
        ' Codes 2 and 22 are laid out exactly like code 1.
        If moniti(1) = 2 Or moniti(1) = 22 Then
            moniti(1) = 1
        End If

        ' A new Bitmap starts fully transparent. This fill gives the printout and the clipboard
        ' copy a white page rather than only the PictureBox's white back colour.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        If Form81.RadioButton40.Checked = True Then
            ' The title is either "小テスト" plus TextBox1 at x 190 or TextBox2 alone at x 100. The
            ' answer sheet repeats the same choice with "解答" appended.
            g.DrawString("小テスト" + Form81.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)

        Else
            g.DrawString(Form81.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)

        End If
        If Form81.RadioButton3.Checked = True Then
            ' The optional name box spans x 740 to 1290, and its label starts at x 800.
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 640 + 160, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)

        End If
        ' sss is the vertical offset of the answer sheet. ssss is the indent of the layout-1
        ' working lines.
        sss = 1040
        ssss = 70
        If Form81.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form81.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + sss)

        Else
            g.DrawString(Form81.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + sss)
        End If
        If Form81.RadioButton3.Checked = True Then
            ' The name label and box are repeated on the answer half, 1040 px lower, when
            ' RadioButton3 is checked.
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 640 + 160, 50 + sss)
            g.DrawRectangle(pen1b, 740, 30 + sss, 550, 60)


        End If
        ' Odd questions go in the left column at x 0 and even ones in the right column at x 650.
        ' mondai(0), the instructions, heads the sheet at y 90.
        If moniti(1) = 1 Then
            ' The instructions use su = 20, so they wrap at 40 units or 540 px.
            gyou2(0, 90, mondai(0), 20)
            For a As Integer = 1 To 4
                If a Mod 2 = 0 Then
                    ' a * 190 - 200 gives y 180 for question 2 and y 560 for question 4.
                    gyou2(650, a * 190 - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")" + "  " + mondai(moniz(a)), 30)
                Else
                    ' 190 * a + 190 - 200 gives y 180 for question 1 and y 560 for question 3, so
                    ' each pair shares a row and every pair gets 380 px.
                    gyou2(0, a * 190 + 190 - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")" + "  " + mondai(moniz(a)), 30)

                End If

            Next
        End If
        If moniti(1) = 1 Then
            ' The answer half of layout 1 redraws the instructions and questions 1040 px lower.
            gyou2(0, 90 + sss, mondai(0), 20)
            For a As Integer = 1 To 4
                If a Mod 2 = 0 Then

                    ' On the answer sheet the question is drawn with su = 35, wider than the 30
                    ' used on the question sheet.
                    gyou2(650, a * 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")" + "  " + mondai(moniz(a)), 35)
                    ' Up to three working steps, stored at monstkota n, n + 10 and n + 20, are
                    ' drawn with a leading "=" 70 px in, at 50, 100 and 150 px below the question.
                    ' An empty entry is skipped. An entry left Nothing compares equal to "" in VB,
                    ' so it is skipped too.
                    If monstkota(moniz(a)) <> "" Then
                        gyou2(ssss + 650, 190 * a + sss - 200 + 5 * 10, "=" + monstkota(moniz(a)), 35)
                    End If
                    If monstkota(moniz(a) + 10) <> "" Then
                        ' The second step is 5 * 10 + 5 * 10 = 100 px below the question.
                        gyou2(ssss + 650, 190 * a + sss + 5 * 10 - 200 + 5 * 10, "=" + monstkota(moniz(a) + 10), 35)
                    End If
                    If monstkota(moniz(a) + 20) <> "" Then
                        ' The third step is 10 * 10 + 5 * 10 = 150 px below the question.
                        gyou2(ssss + 650, 190 * a + sss + 10 * 10 - 200 + 5 * 10, "=" + monstkota(moniz(a) + 20), 35)
                    End If
                Else
                    gyou2(0, 190 * a + 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")" + "  " + mondai(moniz(a)), 35)
                    If monstkota(moniz(a)) <> "" Then
                        gyou2(ssss, 190 * a + 190 + sss - 200 + 5 * 10, "=" + monstkota(moniz(a)), 35)
                    End If
                    If monstkota(moniz(a) + 10) <> "" Then
                        gyou2(ssss, 190 * a + 190 + sss + 5 * 10 - 200 + 5 * 10, "=" + monstkota(moniz(a) + 10), 35)
                    End If
                    If monstkota(moniz(a) + 20) <> "" Then
                        gyou2(ssss, 190 * a + 190 + sss + 10 * 10 - 200 + 5 * 10, "=" + monstkota(moniz(a) + 20), 35)
                    End If
                End If

            Next
        End If
        ' Offsets go back to the question half, so the first layout-4 block uses sss = 0.
        sss = 0
        ' ssss is cleared, so layout 4's question half uses no column shift.
        ssss = 0
        ' moniti(10) = 3 lengthens the layout-4 bar by 30 px.
        If moniti(10) = 3 Then
            sss2 = 30
        Else
            sss2 = 0

        End If
        If moniti(1) = 4 Then
            ' Layout 4 question half: the number, the three parts and a line, with no answer.
            gyou2(0, 90, mondai(0), 20)
            For a As Integer = 1 To 4

                pper = ""
                pper2 = ""
                pperz2 = ""
                moji = mondai(moniz(a))
                ' Layout 4 stores three parts in the question text, separated by backslashes:
                ' pper, pper2 and pperz2. With fewer than two backslashes IndexOf returns -1 and
                ' Substring throws ArgumentOutOfRangeException.
                kj3 = moji.IndexOf("\")
                ' For "a\b\c", pper = "a", pper2 = "b" and pperz2 = "c". Any further backslashes
                ' stay inside pperz2.
                pper = moji.Substring(0, kj3)
                moji = moji.Substring(kj3 + 1)
                kj3 = moji.IndexOf("\")
                pper2 = moji.Substring(0, kj3)
                pperz2 = moji.Substring(kj3 + 1)

                If a Mod 2 = 0 Then
                    ' Only the number is drawn here; the question text is replaced by its three
                    ' parts.
                    gyou2(650 + ssss, a * 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")", 35)

                    ' pper2 sits 100 px in on the row 30 px down. pper and pperz2 sit 40 px
                    ' further right on rows 0 and +30. A 180 px line, or 210 px, is drawn 72 px
                    ' below the question row.
                    gyou2(650 + ssss + 100, a * 190 + sss - 200 + 30, pper2, 15)
                    gyou2(650 + ssss + 100 + 40, a * 190 + sss - 200, pper, 15)
                    gyou2(650 + ssss + 100 + 40, a * 190 + sss - 200 + 30, pperz2, 15)

                    ' The line starts 100 px into the column and runs 180 px, or 210 px when sss2
                    ' = 30.
                    g.DrawLine(pen1b, 650 + ssss + 100, a * 190 + sss - 200 + 72, 650 + ssss + 100 + 180 + sss2, a * 190 + sss - 200 + 72)
                Else

                    gyou2(0 + ssss, 190 * a + 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(100 + ssss, 190 * a + 190 - 200 + sss + 30, pper2, 15)

                    gyou2(100 + ssss + 40, 190 * a + 190 - 200 + sss, pper, 15)

                    gyou2(100 + ssss + 40, 190 * a + 190 - 200 + sss + 30, pperz2, 15)

                    g.DrawLine(pen1b, 100 + ssss, 190 * a + sss + 190 - 200 + 72, 100 + ssss + 180 + sss2, 190 * a + sss + 190 - 200 + 72)

                End If


            Next
        End If
        ' The answer half of layout 4 repeats the question and writes monkotas(n) 60 px down, just
        ' above the line.
        sss = 1040
        ' ssss stays 0 for the layout-4 answer half as well.
        ssss = 0
        If moniti(1) = 4 Then
            ' Layout 4 answer half: the same parts and line, plus the answer.
            gyou2(0, 90 + sss, mondai(0), 20)
            For a As Integer = 1 To 4

                pper = ""
                pper2 = ""
                pperz2 = ""
                moji = mondai(moniz(a))
                kj3 = moji.IndexOf("\")
                pper = moji.Substring(0, kj3)
                moji = moji.Substring(kj3 + 1)
                kj3 = moji.IndexOf("\")
                pper2 = moji.Substring(0, kj3)
                pperz2 = moji.Substring(kj3 + 1)

                If a Mod 2 = 0 Then
                    gyou2(650 + ssss, a * 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")", 35)

                    gyou2(650 + ssss + 100, a * 190 + sss - 200 + 30, pper2, 15)
                    gyou2(650 + ssss + 100 + 40, a * 190 + sss - 200, pper, 15)
                    gyou2(650 + ssss + 100 + 40, a * 190 + sss - 200 + 30, pperz2, 15)

                    g.DrawLine(pen1b, 650 + ssss + 100, a * 190 + sss - 200 + 72, 650 + ssss + 100 + 180 + sss2, a * 190 + sss - 200 + 72)
                    ' monkotas(n) is drawn with su = 15, so it wraps at 30 units or 405 px.
                    gyou2(650 + ssss + 100 + 40, a * 190 + sss - 200 + 60, monkotas(moniz(a)), 15)

                Else

                    gyou2(0 + ssss, 190 * a + 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(100 + ssss, 190 * a + 190 - 200 + sss + 30, pper2, 15)

                    gyou2(100 + ssss + 40, 190 * a + 190 - 200 + sss, pper, 15)

                    gyou2(100 + ssss + 40, 190 * a + 190 - 200 + sss + 30, pperz2, 15)

                    g.DrawLine(pen1b, 100 + ssss, 190 * a + sss + 190 - 200 + 72, 100 + ssss + 180 + sss2, 190 * a + sss + 190 - 200 + 72)
                    gyou2(100 + ssss + 40, 190 * a + sss + 190 - 200 + 60, monkotas(moniz(a)), 15)

                End If


            Next
        End If


        ' sss goes back to 0 for layout 3's question half.
        sss = 0

        ' Layout 3's question half is drawn the same way as layout 1's.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For a As Integer = 1 To 4
                If a Mod 2 = 0 Then
                    gyou2(650, a * 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")" + "  " + mondai(moniz(a)), 30)

                Else
                    gyou2(0, 190 * a + 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")" + "  " + mondai(moniz(a)), 30)

                End If
            Next
        End If
        ' sss switches to the answer offset before layout 3's answer half.
        sss = 1040

        ' Offset of the working column. It is 300 for layout 3, and moniti(2) = 2 or 3 replaces it
        ' with 350 or 420 because the later checks win. Those two checks do not look at moniti(1),
        ' so whenever moniti(2) is 2 or 3 the value also reaches the ssss offsets that layouts 5
        ' to 7 add to their x positions.
        If moniti(1) = 3 Then
            ssss = 300

        End If
        If moniti(2) = 2 Then
            ssss = 350

        End If
        If moniti(2) = 3 Then
            ssss = 420

        End If
        If moniti(1) = 3 Then

            ' Layout 3 answer half: the instructions and questions are redrawn 1040 px lower.
            gyou2(0, 90 + sss, mondai(0), 20)

            For a As Integer = 1 To 4

                If a Mod 2 = 0 Then

                    gyou2(650, a * 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")" + "  " + mondai(moniz(a)), 35)

                    ' Layout 3 answer: the first working step is drawn on the question's own row,
                    ' ssss px to the right. Taka keeps the offset of its "=". If that step is
                    ' empty, Taka keeps its value from the previous question, or 0 before any.
                    If monstkota(moniz(a)) <> "" Then
                        gyou2(ssss + 650, 190 * a + sss - 200, monstkota(moniz(a)), 35)
                        ' GyouIti gets the same text and su as the gyou2 call above, so Taka is
                        ' the pixel offset of the first "=" on that row. For "2x+3=7", Taka = 57.
                        ' A later step "2x=4" gives Hutoi = 29 and is drawn 28 px further right.
                        Taka = GyouIti(ssss + 650, 190 * a + sss - 200, monstkota(moniz(a)), 35)
                    End If
                    If monstkota(moniz(a) + 10) <> "" Then
                        Hutoi = GyouIti(ssss + 650, 190 * a + sss - 200, monstkota(moniz(a) + 10), 35)

                        ' Each later step is shifted right by Taka - Hutoi so that its "=" lands
                        ' under the first one. For example, if the first "=" is at 120 px and this
                        ' step's is at 40 px, the step starts 80 px further right. Rows are 50 and
                        ' 100 px below the question.
                        gyou2(ssss + 650 + Taka - Hutoi, 190 * a + sss - 200 + 5 * 10, monstkota(moniz(a) + 10).ToString(), 35)
                    End If
                    If monstkota(moniz(a) + 20) <> "" Then
                        Hutoi = GyouIti(ssss + 650, 190 * a + sss - 200, monstkota(moniz(a) + 20), 35)

                        gyou2(ssss + 650 + Taka - Hutoi, 190 * a + sss + 10 * 10 - 200, monstkota(moniz(a) + 20), 35)
                    End If
                Else
                    gyou2(0, 190 * a + 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")" + "  " + mondai(moniz(a)), 35)

                    If monstkota(moniz(a)) <> "" Then
                        gyou2(ssss, 190 * a + 190 + sss - 200, monstkota(moniz(a)), 35)
                        Taka = GyouIti(ssss, 190 * a + 190 + sss - 200, monstkota(moniz(a)), 35)
                    End If
                    If monstkota(moniz(a) + 10) <> "" Then
                        Hutoi = GyouIti(ssss, 190 * a + 190 + sss - 200, monstkota(moniz(a) + 10), 35)
                        gyou2(ssss + Taka - Hutoi, 190 * a + 190 + sss + 5 * 10 - 200, monstkota(moniz(a) + 10), 35)
                    End If
                    If monstkota(moniz(a) + 20) <> "" Then
                        Hutoi = GyouIti(ssss, 190 * a + 190 + sss - 200, monstkota(moniz(a) + 20), 35)
                        gyou2(ssss + Taka - Hutoi, 190 * a + 190 + sss + 10 * 10 - 200, monstkota(moniz(a) + 20), 35)
                    End If
                End If

            Next
        End If

        ' Layouts 5 to 7 draw their question half with sss = 0 and set sss to 1040 themselves
        ' before the answer half. Only one of the three blocks runs, so sss is still 0 when each
        ' begins.
        sss = 0
        If moniti(1) = 5 Then

            ' Layouts 5 to 7 draw the instructions with su = 25, which wraps at 50 units or 675
            ' px.
            gyou2(0, 90 + sss, mondai(0), 25)

            For a As Integer = 1 To 4

                ' The question holds two equations separated by the first backslash. They are
                ' drawn 55 px apart and joined by a brace 150 px tall. A missing backslash makes
                ' Substring throw.
                moji = mondai(moniz(a))
                kj3 = moji.IndexOf("\")
                pper = moji.Substring(0, kj3)
                ' pper is the first equation, and pper2 is everything after the first backslash.
                pper2 = moji.Substring(kj3 + 1)
                If a Mod 2 = 0 Then
                    If a = 10 Then
                        gyou2(650, a * 190 + sss - 200, "(10)", 35)
                    Else
                        gyou2(650, a * 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")", 35)
                    End If
                    ' The brace goes down before the equations. gkakko paints a white box 30 px
                    ' wide starting 10 px left of its x, which reaches 4 px into where the
                    ' equations begin at +86, so drawing it later would clip them.
                    gkakko(650 + 70, a * 190 + sss + 10 - 200, 150)
                    gyou2(86 + ssss + 650, a * 190 + sss - 200, pper, 20)

                    gyou2(86 + ssss + 650, a * 190 + sss - 200 + 55, pper2, 20)

                Else
                    gyou2(0, 190 * a + 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")", 35)

                    gkakko(70, 190 * a + 190 + sss - 200 + 10, 150)

                    gyou2(86 + ssss, 190 * a + 190 + sss - 200, pper, 20)

                    gyou2(86 + ssss, 190 * a + 190 + sss - 200 + 55, pper2, 20)


                End If

            Next
            sss = 1040
            ' Layout 5 answer half.
            gyou2(0, 90 + sss, mondai(0), 25)
            For a As Integer = 1 To 4

                moji = mondai(moniz(a))
                kj3 = moji.IndexOf("\")
                pper = moji.Substring(0, kj3)
                pper2 = moji.Substring(kj3 + 1)
                ' monkotas(n) holds two values separated by one backslash, drawn joined by a comma
                ' 210 px below the question. monstkota(n) must hold five parts separated by four
                ' backslashes; each missing separator makes Substring throw, and a Nothing entry
                ' throws NullReferenceException.
                moji = monkotas(moniz(a))
                kj3 = moji.IndexOf("\")
                ' gomi and gomi2 are the two answer values.
                gomi = moji.Substring(0, kj3)
                gomi2 = moji.Substring(kj3 + 1)

                moji = monstkota(moniz(a))
                kj3 = moji.IndexOf("\")
                ' gomi3 to gomi7 are the five working parts from monstkota(n).
                gomi3 = moji.Substring(0, kj3)
                moji = moji.Substring(kj3 + 1)

                kj3 = moji.IndexOf("\")
                gomi4 = moji.Substring(0, kj3)
                moji = moji.Substring(kj3 + 1)

                kj3 = moji.IndexOf("\")
                gomi5 = moji.Substring(0, kj3)
                moji = moji.Substring(kj3 + 1)

                kj3 = moji.IndexOf("\")
                gomi6 = moji.Substring(0, kj3)
                gomi7 = moji.Substring(kj3 + 1)

                If a Mod 2 = 0 Then
                    If a = 10 Then
                        gyou2(650, a * 190 + sss - 200, "(10)", 35)
                    Else
                        gyou2(650, a * 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")", 35)
                    End If
                    gkakko(650 + 70, a * 190 + sss - 200 + 10, 150)

                    gyou2(86 + ssss + 650, a * 190 + sss - 200, pper, 20)

                    gyou2(86 + ssss + 650, a * 190 + sss - 200 + 55, pper2, 20)

                    ' The answer pair sits 400 px right of the equations and 210 px below the row.
                    gyou2(86 + ssss + 650 + 400, a * 190 + sss - 200 + 210, gomi + "," + gomi2, 20)

                    ' gomi3 is on row 0. gomi4 and gomi5 share row +30, with gomi4 20 px further
                    ' left. gomi6 is on row +60, with a 200 px line under it at +70, and gomi7 is
                    ' on row +90.
                    gyou2(86 + ssss + 650 + 220, a * 190 + sss - 200, gomi3, 20)
                    gyou2(86 + ssss + 650 + 220, a * 190 + sss - 200 + 30, gomi5, 20)
                    gyou2(86 + ssss + 650 + 200, a * 190 + sss - 200 + 30, gomi4, 20)
                    gyou2(86 + ssss + 650 + 220, a * 190 + sss - 200 + 60, gomi6, 20)
                    ' gomi7 is drawn only when it differs from gomi6 with spaces trimmed, so an
                    ' identical final line is not printed twice.
                    If gomi6.Trim() <> gomi7 Then
                        gyou2(86 + ssss + 650 + 250 + 70, a * 190 + sss - 200 + 90, gomi7, 20)
                    End If
                    ' The steps at n + 10 and n + 20 are passed straight to gyou2. An empty entry
                    ' draws nothing, but one left Nothing throws NullReferenceException.
                    gyou2(86 + ssss + 650 + 250, a * 190 + sss - 200 + 120, monstkota(moniz(a) + 10), 20)
                    gyou2(86 + ssss + 650 + 250 + 70, a * 190 + sss - 200 + 150, monstkota(moniz(a) + 20), 20)
                    ' A 200 px line from x +200 to +400, 70 px below the row, under gomi6.
                    g.DrawLine(pen1b, 86 + ssss + 650 + 200, a * 190 + sss - 200 + 70, 86 + ssss + 650 + 400, a * 190 + sss - 200 + 70)
                Else
                    gyou2(0, 190 * a + 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")", 35)
                    gkakko(70, 190 * a + 190 + sss - 200 + 10, 150)

                    gyou2(86 + ssss, 190 * a + 190 + sss - 200, pper, 20)

                    gyou2(86 + ssss, 190 * a + 190 + sss - 200 + 55, pper2, 20)

                    gyou2(86 + ssss + 400, 190 * a + 190 + sss - 200 + 210, gomi + "," + gomi2, 20)

                    gyou2(86 + ssss + 220, 190 * a + 190 + sss - 200, gomi3, 20)
                    gyou2(86 + ssss + 220, 190 * a + 190 + sss - 200 + 30, gomi5, 20)
                    gyou2(86 + ssss + 200, 190 * a + 190 + sss - 200 + 30, gomi4, 20)
                    gyou2(86 + ssss + 220, 190 * a + 190 + sss - 200 + 60, gomi6, 20)
                    If gomi6.Trim() <> gomi7 Then
                        gyou2(86 + ssss + 250 + 70, 190 * a + 190 + sss - 200 + 90, gomi7, 20)
                    End If
                    gyou2(86 + ssss + 250, 190 * a + 190 + sss - 200 + 120, monstkota(moniz(a) + 10), 20)
                    gyou2(86 + ssss + 250 + 70, 190 * a + 190 + sss - 200 + 150, monstkota(moniz(a) + 20), 20)
                    g.DrawLine(pen1b, 86 + ssss + 200, 190 * a + 190 + sss - 200 + 70, 86 + ssss + 400, 190 * a + 190 + sss - 200 + 70)
                End If

            Next
        End If

        If moniti(1) = 6 Then

            ' Layout 6's question half is drawn the same way as layout 5's.
            gyou2(0, 90 + sss, mondai(0), 25)

            For a As Integer = 1 To 4

                moji = mondai(moniz(a))
                kj3 = moji.IndexOf("\")
                pper = moji.Substring(0, kj3)
                pper2 = moji.Substring(kj3 + 1)
                If a Mod 2 = 0 Then
                    If a = 10 Then
                        gyou2(650, a * 190 + sss - 200, "(10)", 35)
                    Else
                        gyou2(650, a * 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")", 35)
                    End If
                    gkakko(650 + 70, a * 190 + sss - 200 + 10, 150)
                    gyou2(86 + ssss + 650, a * 190 + sss - 200, pper, 20)

                    gyou2(86 + ssss + 650, a * 190 + sss - 200 + 55, pper2, 20)

                Else
                    gyou2(0, 190 * a + 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")", 35)

                    gkakko(70, 190 * a + 190 + sss - 200 + 10, 150)

                    gyou2(86 + ssss, 190 * a + 190 + sss - 200, pper, 20)

                    gyou2(86 + ssss, 190 * a + 190 + sss - 200 + 55, pper2, 20)


                End If

            Next
            ' The layout-6 answer splits monstkota(n) into three parts. monkotas(n) is drawn 130
            ' px down.
            sss = 1040
            ' Layout 6 answer half.
            gyou2(0, 90 + sss, mondai(0), 25)
            For a As Integer = 1 To 4

                moji = mondai(moniz(a))
                kj3 = moji.IndexOf("\")
                pper = moji.Substring(0, kj3)
                pper2 = moji.Substring(kj3 + 1)
                moji = monkotas(moniz(a))
                kj3 = moji.IndexOf("\")
                gomi = moji.Substring(0, kj3)
                gomi2 = moji.Substring(kj3 + 1)

                moji = monstkota(moniz(a))
                kj3 = moji.IndexOf("\")
                gomi3 = moji.Substring(0, kj3)
                moji = moji.Substring(kj3 + 1)

                kj3 = moji.IndexOf("\")
                gomi4 = moji.Substring(0, kj3)
                ' gomi5 takes everything after the second backslash.
                gomi5 = moji.Substring(kj3 + 1)

                If a Mod 2 = 0 Then
                    If a = 10 Then
                        gyou2(650, a * 190 + sss - 200, "(10)", 35)
                    Else
                        gyou2(650, a * 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")", 35)
                    End If
                    gkakko(650 + 70, a * 190 + sss - 200 + 10, 150)

                    gyou2(86 + ssss + 650, a * 190 + sss - 200, pper, 20)

                    gyou2(86 + ssss + 650, a * 190 + sss - 200 + 55, pper2, 20)

                    ' The answer pair sits 130 px below the row.
                    gyou2(86 + ssss + 650 + 400, a * 190 + sss - 200 + 130, gomi + "," + gomi2, 20)

                    gyou2(86 + ssss + 650 + 220, a * 190 + sss - 200, gomi3, 20)
                    ' Hutoi is the "=" offset in gomi3 and tenn the offset in the step being
                    ' placed. Shifting that step by Hutoi - tenn puts its "=" under gomi3's.
                    Hutoi = GyouIti(86 + ssss + 650 + 220, a * 190 + sss - 200, gomi3, 20)
                    tenn = GyouIti(86 + ssss + 650 + 220, a * 190 + sss - 200, gomi4, 20)

                    ' gomi4 goes on row +30 and gomi5 on row +60, each shifted so that its "="
                    ' lines up under gomi3's.
                    gyou2(86 + ssss + 650 + 220 + Hutoi - tenn, a * 190 + sss - 200 + 30, gomi4, 20)

                    tenn = GyouIti(86 + ssss + 650 + 220, a * 190 + sss - 200 + 60, gomi5, 20)
                    gyou2(86 + ssss + 650 + 220 + Hutoi - tenn, a * 190 + sss - 200 + 60, gomi5, 20)
                    ' The step at n + 10 goes on row +90 with no shift.
                    gyou2(86 + ssss + 650 + 220, a * 190 + sss - 200 + 90, monstkota(moniz(a) + 10), 20)
                Else
                    gyou2(0, 190 * a + 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")", 35)
                    gkakko(70, 190 * a + 190 + sss - 200 + 10, 150)

                    gyou2(86 + ssss, 190 * a + 190 + sss - 200, pper, 20)

                    gyou2(86 + ssss, 190 * a + 190 + sss - 200 + 55, pper2, 20)

                    gyou2(86 + ssss + 400, 190 * a + 190 + sss - 200 + 130, gomi + "," + gomi2, 20)

                    gyou2(86 + ssss + 220, 190 * a + 190 + sss - 200, gomi3, 20)
                    Hutoi = GyouIti(86 + ssss + 220, a * 190 + sss - 200, gomi3, 20)
                    tenn = GyouIti(86 + ssss + 220, 190 * a + sss - 200 + 190 + 30, gomi4, 20)

                    gyou2(86 + ssss + 220 + Hutoi - tenn, 190 * a + 190 + sss - 200 + 30, gomi4, 20)
                    tenn = GyouIti(86 + ssss + 220, 190 * a + sss - 200 + 190 + 30 + 30, gomi5, 20)

                    gyou2(86 + ssss + 220 + Hutoi - tenn, 190 * a + 190 + sss - 200 + 60, gomi5, 20)
                    gyou2(86 + ssss + 220, 190 * a + 190 + sss - 200 + 90, monstkota(moniz(a) + 10), 20)
                End If

            Next
        End If


        If moniti(1) = 7 Then

            ' Layout 7's question half is drawn the same way as those of layouts 5 and 6.
            gyou2(0, 90 + sss, mondai(0), 25)

            For a As Integer = 1 To 4

                moji = mondai(moniz(a))
                kj3 = moji.IndexOf("\")
                pper = moji.Substring(0, kj3)
                pper2 = moji.Substring(kj3 + 1)
                If a Mod 2 = 0 Then
                    If a = 10 Then
                        gyou2(650, a * 190 + sss - 200, "(10)", 35)
                    Else
                        gyou2(650, a * 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")", 35)
                    End If
                    gkakko(650 + 70, a * 190 + sss - 200 + 10, 150)
                    gyou2(86 + ssss + 650, a * 190 + sss - 200, pper, 20)

                    gyou2(86 + ssss + 650, a * 190 + sss - 200 + 55, pper2, 20)

                Else
                    gyou2(0, 190 * a + 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")", 35)

                    gkakko(70, 190 * a + 190 + sss - 200 + 10, 150)

                    gyou2(86 + ssss, 190 * a + 190 + sss - 200, pper, 20)

                    gyou2(86 + ssss, 190 * a + 190 + sss - 200 + 55, pper2, 20)


                End If

            Next
            sss = 1040

            ' Layout 7 answer half.
            gyou2(0, 90 + sss, mondai(0), 25)
            For a As Integer = 1 To 4
                moji = mondai(moniz(a))
                kj3 = moji.IndexOf("\")
                pper = moji.Substring(0, kj3)
                pper2 = moji.Substring(kj3 + 1)
                moji = monkotas(moniz(a))
                kj3 = moji.IndexOf("\")
                gomi = moji.Substring(0, kj3)
                gomi2 = moji.Substring(kj3 + 1)

                moji = monstkota(moniz(a))
                kj3 = moji.IndexOf("\")
                gomi3 = moji.Substring(0, kj3)
                moji = moji.Substring(kj3 + 1)

                kj3 = moji.IndexOf("\")
                gomi4 = moji.Substring(0, kj3)
                moji = moji.Substring(kj3 + 1)

                kj3 = moji.IndexOf("\")
                gomi5 = moji.Substring(0, kj3)
                moji = moji.Substring(kj3 + 1)

                kj3 = moji.IndexOf("\")
                gomi6 = moji.Substring(0, kj3)
                gomi7 = moji.Substring(kj3 + 1)

                ' Layout 7 reads a second set of five parts from monstkota(n + 10). Each set needs
                ' four backslashes.
                moji = monstkota(moniz(a) + 10)
                kj3 = moji.IndexOf("\")
                gomi8 = moji.Substring(0, kj3)
                moji = moji.Substring(kj3 + 1)

                kj3 = moji.IndexOf("\")
                gomi9 = moji.Substring(0, kj3)
                moji = moji.Substring(kj3 + 1)

                kj3 = moji.IndexOf("\")
                gomi10 = moji.Substring(0, kj3)
                moji = moji.Substring(kj3 + 1)

                kj3 = moji.IndexOf("\")
                gomi11 = moji.Substring(0, kj3)
                gomi12 = moji.Substring(kj3 + 1)

                If a Mod 2 = 0 Then

                    gyou2(650, a * 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")", 35)
                    gkakko(650 + 70, a * 190 + sss - 200 + 10, 150)

                    gyou2(86 + ssss + 650, a * 190 + sss - 200, pper, 20)

                    gyou2(86 + ssss + 650, a * 190 + sss - 200 + 55, pper2, 20)

                    ' The answer pair sits 350 px right and 200 px down.
                    gyou2(86 + ssss + 650 + 350, a * 190 + sss - 200 + 200, gomi + "," + gomi2, 20)

                    gyou2(86 + ssss + 650 + 220, a * 190 + sss - 200, gomi3, 20)
                    gyou2(86 + ssss + 650 + 220, a * 190 + sss - 200 + 30, gomi4, 20)

                    gyou2(86 + ssss + 650 + 200, a * 190 + sss - 200 + 30, gomi5, 20)

                    gyou2(86 + ssss + 650 + 220, a * 190 + sss - 200 + 60, gomi6, 20)

                    ' Each block's last part sits 250 px further right and 20 px higher than the
                    ' row before it. The upper block uses rows 0 to +60 with a line at +70, and
                    ' the lower block uses rows +100 to +160 with a line at +170.
                    gyou2(86 + ssss + 650 + 220 + 250, a * 190 + sss - 200 + 60 - 20, gomi7, 20)

                    ' The upper line runs 250 px, from +200 to +450, 70 px below the row.
                    g.DrawLine(pen1b, 86 + ssss + 650 + 200, a * 190 + sss - 200 + 70, 86 + ssss + 650 + 450, a * 190 + sss - 200 + 70)


                    ' The second block, from monstkota(n + 10), repeats the first one's columns
                    ' 100 px lower.
                    gyou2(86 + ssss + 650 + 220, a * 190 + sss - 200 + 100, gomi8, 20)
                    gyou2(86 + ssss + 650 + 220, a * 190 + sss - 200 + 130, gomi9, 20)

                    gyou2(86 + ssss + 650 + 200, a * 190 + sss - 200 + 130, gomi10, 20)
                    gyou2(86 + ssss + 650 + 220, a * 190 + sss - 200 + 160, gomi11, 20)

                    gyou2(86 + ssss + 650 + 220 + 250, a * 190 + sss - 200 + 160 - 20, gomi12, 20)

                    g.DrawLine(pen1b, 86 + ssss + 650 + 200, a * 190 + sss - 200 + 170, 86 + ssss + 650 + 450, a * 190 + sss - 200 + 170)
                Else
                    gyou2(0, 190 * a + 190 + sss - 200, "(" + StrConv(a.ToString(), VbStrConv.Wide) + ")", 35)
                    gkakko(70, 190 * a + 190 + sss - 200 + 10, 150)

                    gyou2(86 + ssss, 190 * a + 190 + sss - 200, pper, 20)

                    gyou2(86 + ssss, 190 * a + 190 + sss - 200 + 55, pper2, 20)

                    gyou2(86 + ssss + 350, 190 * a + 190 + sss - 200 + 200, gomi + "," + gomi2, 20)

                    gyou2(86 + ssss + 220, 190 * a + 190 + sss - 200, gomi3, 20)
                    gyou2(86 + ssss + 220, 190 * a + 190 + sss - 200 + 30, gomi4, 20)

                    gyou2(86 + ssss + 200, 190 * a + 190 + sss - 200 + 30, gomi5, 20)

                    gyou2(86 + ssss + 220, 190 * a + 190 + sss - 200 + 60, gomi6, 20)

                    gyou2(86 + ssss + 220 + 250, 190 * a + 190 + sss - 200 + 60 - 20, gomi7, 20)

                    g.DrawLine(pen1b, 86 + ssss + 200, 190 * a + 190 + sss - 200 + 70, 86 + ssss + 450, 190 * a + 190 + sss - 200 + 70)


                    gyou2(86 + ssss + 220, 190 * a + 190 + sss - 200 + 100, gomi8, 20)
                    gyou2(86 + ssss + 220, 190 * a + 190 + sss - 200 + 130, gomi9, 20)

                    gyou2(86 + ssss + 200, 190 * a + 190 + sss - 200 + 130, gomi10, 20)
                    gyou2(86 + ssss + 220, 190 * a + 190 + sss - 200 + 160, gomi11, 20)

                    gyou2(86 + ssss + 220 + 250, 190 * a + 190 + sss - 200 + 160 - 20, gomi12, 20)

                    g.DrawLine(pen1b, 86 + ssss + 200, 190 * a + 190 + sss - 200 + 170, 86 + ssss + 450, 190 * a + 190 + sss - 200 + 170)


                End If


            Next

        End If

        ' From here on img is the image that printing and the clipboard copy use. The PictureBox
        ' is the same 1310 by 1940 size, and the form's AutoScroll lets the whole sheet be
        ' scrolled.
        PictureBox1.Image = img


    End Sub

    ''' <summary>
    ''' Passing True to SetDataObject keeps the image on the clipboard after this program exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' The user is asked first; answering No leaves the clipboard untouched.
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？",
            "",
            MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        '何が選択されたか調べる
        If result = DialogResult.Yes Then
            'PictureBox1の中に画像があるときは、クリップボードにコピー
            With PictureBox1
                If Not .Image Is Nothing Then
                    '画像が表示されているときはクリップボードにコピー
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
