''' <summary>
''' Builds a printable answer sheet as one 1300x1940 bitmap. On load it copies the problem and
''' answer arrays from Form121 and lays out problems 1 to 81 in three columns, calling gyou2 once
''' for each row. gyou2 is a small typesetter: it walks a string one character at a time, turns
''' marker characters into raised digits, stretched brackets, roots, arcs and stacked fractions, and
''' wraps by fixed pixel and half-width unit counts. GyouItiEnd repeats gyou2's width rules without
''' drawing, so Load can decide whether a problem and its answer share a row or are split over two.
''' The finished bitmap goes into PictureBox1, and from there Button1 prints it scaled to the page
''' and a click copies it to the clipboard.
''' </summary>
Public Class Form122

    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the answer sheet: g draws on it, PictureBox1 shows it, and it is printed and copied
    ''' from there.
    ''' </summary>
    Dim img As New Bitmap(1300, 1940)
    ''' <summary>
    ''' g stays bound to img for the life of the form, so everything drawn through it builds up on
    ''' the one sheet. The only thing that blanks img is the white fill at the start of
    ''' Form122_Load, which runs before any text is drawn.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is the target of gyou23 and kakko through g3.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    ''' <summary>
    ''' g3 builds up drawing on img3 in the same way that g does on img. Nothing here clears img3,
    ''' so repeated calls to gyou23 or kakko layer on top of one another.
    ''' </summary>
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Font sizes are in points. The pixel advances in the drawing routines are fixed numbers
    ''' rather than measured ones, so any font change here needs those numbers checked too.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' fnt is both the regular fonttype1 and the fixed font for the √ that starts every "&amp;"
    ''' run. Its size therefore sets the root sign's size under either font set, while the 19 px
    ''' advance after the sign is a fixed number.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    ''' <summary>
    ''' fntb replaces fnt as fonttype1 when Form121's RadioButton1 is checked. The advances in gyou2
    ''' do not change with it, so bold glyphs are fitted into the same 14 px and 28 px cells as
    ''' regular ones.
    ''' </summary>
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    ''' <summary>
    ''' fntTaitol2 becomes fonttype4 under the bold choice and fntTaitol1 under the regular one. The
    ''' size is twice the body size of 20 points.
    ''' </summary>
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fnti is the only font used for "$" runs in gyou2 and gyou23. Because it is not a fonttype
    ''' field, the bold choice on Form121 never reaches those runs.
    ''' </summary>
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fntc is the font of the "{" that kakko and gkakko draw into their 30x60 tiles. At 26 points
    ''' it is larger than the 20-point body text, and the tiles are stretched vertically on top of
    ''' that.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' fntcc is the regular italic fonttype3. gyou23 also uses it directly for letters inside
    ''' "&amp;" roots, so those letters stay regular even when bold is chosen.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    ''' <summary>
    ''' fntccb is fonttype3 under the bold choice. Bold and Italic are combined with Or because
    ''' FontStyle is a flag enumeration.
    ''' </summary>
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' fntt is the regular fonttype2. It is also used directly for the small "2" from a "^" inside
    ''' an "&amp;" root in gyou2 and gyou23, so that digit never follows the bold choice.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    ''' <summary>
    ''' fnttb is fonttype2 under the bold choice. It draws the small raised digits at 12 points in
    ''' bold.
    ''' </summary>
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b draws every fraction bar, root overline and arc in gyou2 and gyou23, so changing its
    ''' width changes all of those rules at once.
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
    ''' Each array holds 121 entries (0 to 120). Form122_Load fills entries 0 to 81 from Form121.
    ''' </summary>
    Public moniti(120) As Integer
    ''' <summary>
    ''' monkotas(jj) is the answer for problem jj. It is either appended after "=" on the problem's
    ''' row or drawn on the next row as "   =answer", and it passes through the same marker rules as
    ''' the problem text.
    ''' </summary>
    Public monkotas(120) As String
    ''' <summary>
    ''' mondai(jj) is the text of problem jj. For problems 5 and 8 it must hold three parts
    ''' separated by two "\" characters. For every other problem it is drawn as it stands, with "="
    ''' and the answer appended.
    ''' </summary>
    Public mondai(120) As String

    Public monstkota0(120) As String
    Public monstkota1(120) As String
    Public monstkota2(120) As String

    ''' <summary>
    ''' Form122_Load sets these: fonttype1 for body text, fonttype2 for the small digits, fonttype3
    ''' for italic variables, and fonttype4 alongside them.
    ''' </summary>
    Dim fonttype1 As Font
    ''' <summary>
    ''' fonttype2 sets the size of the small raised digits that "Ò", "Ó", "~", "¡" and a top-level
    ''' "^" produce, and of the "^" digits inside fractions.
    ''' </summary>
    Dim fonttype2 As Font
    ''' <summary>
    ''' Letters drawn in fonttype3 keep their fixed 15 px or 22 px advance whether the regular or
    ''' the bold italic face is in use.
    ''' </summary>
    Dim fonttype3 As Font
    Dim fonttype4 As Font


    ''' <summary>
    ''' Returns the Shift_JIS byte count: 1 for a half-width character such as "a" and 2 for a
    ''' full-width one such as "あ". The drawing routines use this count to tell narrow characters
    ''' from wide ones.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        '   Shift-JISに変換したときのバイト数を返す
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    '右のLength指定文字列を取得する。
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' If iLength exceeds the length, the whole string is returned. A negative iLength passes
        ' this test and makes Substring throw an ArgumentOutOfRangeException.
        If iLength <= stTarget.Length Then
            ' For example, "abcde" with iLength 2 starts at index 3 and returns "de". An iLength
            ' of 0 returns an empty string. The count is in UTF-16 characters, not in the
            ' Shift_JIS bytes that LenB counts.
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            ' This is reached only when iLength is larger than the string's length. The string
            ' comes back unchanged and is not padded to iLength.
            sRight = stTarget
        End If
    End Function
    '左のLength指定文字列を取得する。
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' If iLength exceeds the length, the whole string is returned. A negative iLength reaches
        ' Substring and throws an ArgumentOutOfRangeException.
        If iLength <= stTarget.Length Then
            ' For example, "abcde" with iLength 2 returns "ab", and 0 returns an empty string. As
            ' in sRight, the length is counted in characters and not in Shift_JIS bytes.
            sLeft = stTarget.Substring(0, iLength)
        Else
            ' This is reached only when iLength exceeds the length, so the result is shorter than
            ' asked for and nothing is padded.
            sLeft = stTarget
        End If
    End Function

    ''' <summary>
    ''' The print dialog comes first, then page setup. Cancelling either one prints nothing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' A new PrintDocument is made on each click and disposed at the end. The PrintPage handler
        ' added next is therefore attached to this one document and never doubles up over several
        ' clicks.
        Dim pd As New System.Drawing.Printing.PrintDocument()
        ' pd_PrintPage is what puts the sheet on the page when pd.Print runs. Without this handler
        ' the document would print one blank page.
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        ' The printer dialog lets the user pick the printer and its options. Because its Document
        ' is pd, those choices are written into pd's printer settings.
        Dim dlg As New PrintDialog()
        dlg.Document = pd

        ' With Document set, the dialog's PageSettings are the document's default page settings,
        ' so margins set here apply to the printed page.
        Dim pds As New PageSetupDialog()
        ' Linking page setup to the same pd means both dialogs edit one set of settings, and
        ' pd_PrintPage later reads the result through e.MarginBounds.
        pds.Document = pd

        ' Margins are in hundredths of an inch, so 150 is 1.5 in on each side. They are only
        ' starting values; the user can change them in the dialog.
        pds.PageSettings.Margins.Top = 150
        pds.PageSettings.Margins.Bottom = 150
        pds.PageSettings.Margins.Right = 150
        pds.PageSettings.Margins.Left = 150

        ' Cancelling the printer dialog skips page setup entirely and ends the click without
        ' printing.
        If dlg.ShowDialog() = DialogResult.OK Then
            ' Page setup opens only after a printer has been chosen, so it works from the printer
            ' settings already stored in pd by the first dialog.
            If pds.ShowDialog() = DialogResult.OK Then

                '印刷を開始する

                pd.Print()
            End If
        End If
        ' This is reached on every path, including both cancels. When printing was chosen, Print
        ' has already raised PrintPage and returned before this Dispose.
        pd.Dispose()
        dlg.Dispose()
        pds.Dispose()
    End Sub
    ''' <summary>
    ''' Button1_Click attaches this handler to its PrintDocument. It runs once per Print call
    ''' because HasMorePages is set to False. e.MarginBounds already reflects the margins left in
    ''' page setup.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, _
            ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' The sheet is scaled to fit the margin bounds and its aspect ratio is kept. Letter paper
        ' with 150 margins gives 550x800 (ratio 0.69), while the image is 1300x1940 (0.67), so the
        ' sheet fills the height.
        Dim bmp As Rectangle = e.MarginBounds
        ' pimg is the bitmap that Form122_Load assigned to PictureBox1, so its 1300x1940 size
        ' drives the scale.
        Dim pimg As Image = Me.PictureBox1.Image
        ' Dividing Integers with / gives a Double in VB, so neither ratio is truncated. Min takes
        ' whichever side is tighter, so neither edge of the sheet passes the margins.
        Dim scale As Double = Math.Min(bmp.Width / pimg.Width, bmp.Height / pimg.Height)
        ' With the 550x800 example the ratios are 0.423 and 0.412, so scale is 0.412 and the
        ' target is 536x800 at the margins' top-left corner. The sheet is not centred, which
        ' leaves 14 units free on the right.
        bmp = New Rectangle(bmp.X, bmp.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        ' The print Graphics measures in hundredths of an inch by default, the same unit as
        ' MarginBounds. The 536x800 target therefore prints at about 5.4 by 8 inches.
        e.Graphics.DrawImage(Me.PictureBox1.Image, bmp)

        ' The whole sheet always prints as one page.
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a "{" from 26-point Times New Roman into a 30x60 white tile and stretches it onto g3
    ''' to a height of bai px. For example, bai = 120 doubles it. The opaque tile covers the whole
    ''' 30 x bai area at (xx - 10, yy - 13).
    ''' </summary>
    Public Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        ' A fresh tile is made and disposed on each call, so nothing from an earlier brace can
        ' show through in this one.
        Dim tmp_img As New Bitmap(30, 60)
        Dim tmp_g As Graphics = Graphics.FromImage(tmp_img)

        ' A new bitmap starts fully transparent. This white fill is what makes the stretched tile
        ' opaque.
        tmp_g.FillRectangle(Brushes.White, 0, 0, 30, 60)

        ' The glyph is drawn from the tile's top-left corner. Any part of it that falls outside
        ' 30x60 is cut off before the stretch.
        tmp_g.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Only the height is scaled. bai = 60 draws the tile at 1:1 and bai = 30 squashes it to
        ' half height, while the width stays 30 px in every case.
        g3.DrawImage(tmp_img, xx - 10, yy - 13, 30, bai)
        ' The Graphics is disposed before the bitmap it draws on, and both are released on every
        ' call.
        tmp_g.Dispose()
        tmp_img.Dispose()
    End Sub
    ''' <summary>
    ''' Same brace as kakko, drawn on the sheet image through g instead of g3.
    ''' </summary>
    Public Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        ' The steps are the same as in kakko and only the target Graphics differs, so a change to
        ' one brace routine should be matched in the other.
        Dim tmp_img As New Bitmap(30, 60)
        Dim tmp_g As Graphics = Graphics.FromImage(tmp_img)

        tmp_g.FillRectangle(Brushes.White, 0, 0, 30, 60)

        tmp_g.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' On img the white 30 x bai area covers whatever gyou2 has already drawn there. A brace
        ' should therefore be drawn before any text it would otherwise hide.
        g.DrawImage(tmp_img, xx - 10, yy - 13, 30, bai)
        tmp_g.Dispose()
        tmp_img.Dispose()
    End Sub
    ''' <summary>
    ''' Draws st on img with its top-left at (xx, yy), wrapping after su * 2 half-width units or 27
    ''' * su px. Special characters in st select superscripts, stretched brackets, roots, fractions
    ''' and arcs. Every advance is a fixed pixel count tied to the fonts chosen in Form122_Load, so
    ''' a change of font face or size moves glyphs without changing the spacing.
    ''' </summary>
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' xa is the pixel offset from xx within the current row, xb counts half-width units in
        ' that row, and yb is the y at which plain row text is drawn. xa and xb return to 0 at
        ' every wrap, while yb only grows.
        Dim xb, yb, yr, xr, yb2, yb3, xa, xai, xbp As Integer
        ' hk is both the loop counter for padding and the position of "/" or "#" in the fraction
        ' branch. ii holds the length the fraction bar is derived from.
        Dim ii, gg, kk, hh, rr, hk, hk2, ar2, ar3, en2, en3 As Integer
        ' hk5 is the half-difference shift that centres the shorter half of a fraction. It is
        ' recomputed for every fraction, so its old value never carries over.
        Dim hk3, hk4, hk5, hkk As Integer
        ' pos_idx holds the text between a pair of marker characters, and zen_najs holds the
        ' spaces appended to st once a token has been cut out.
        Dim pos_idx, ten_ren, zen_najs As String
        Dim tmp_tmp, str_hk, str_hk2, str_sata, amari, str_s As String
        ' These are the root state of a fraction numerator: kyou is where the overline starts, yo
        ' the extra 6 px of bar and advance, na2 the number of characters from the √ to the end,
        ' xtyo the natural end of the overline, and tiza the stop at a sign.
        Dim kyou, yo, na2, xtyo, tiza As Integer
        ' The scratch tile used by the bracket branches is shared by every bracket in this call
        ' and is cleared before each use.
        Dim tmp_img As New Bitmap(50, 100)
        ' tmp_g draws only into tmp_img. The bracket branches stretch that tile onto img through
        ' g.
        Dim tmp_g As Graphics = Graphics.FromImage(tmp_img)

        ' tyoss is local to the call and starts False every time, so a "Þ", "ß" or "á" in one call
        ' never lowers text in a later call.
        Dim tyoss As Boolean = False
        ' yr is the only row pitch inside a call. Changing it moves the wrapped rows of one call
        ' but not the separate rows that callers place.
        yr = 40
        ' The first row's drawing y is yy + 12. Subscript and superscript offsets are taken from
        ' this value.
        yb = 12 + yy
        ' Both counters start at 0, so the first glyph is drawn at xx itself. The only exceptions
        ' are the tokens that add a +3 or +5 nudge.
        xa = 0
        xb = 0
        ' The For bound is read once, so the loop runs once per character of the original st even
        ' though st is rebuilt inside. Every branch must leave at least one character for the
        ' st.Remove(0, 1) at the bottom, which is why each multi-character token appends padding
        ' spaces.
        For xbp = 1 To st.Length
            ' "Þ" and "Ý" draw nothing and advance nothing. They only switch tyoss, which draws
            ' the plain denominator characters of a later fraction 4 px lower (yb - 8 instead of
            ' yb - 12). They still use an iteration and pass through the wrap check.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                ' Switching tyoss matters only for fraction denominators drawn later in this call.
                ' Plain row text and numerators ignore it.
                tyoss = True
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                    ' This restores the normal denominator height of yb + 11 for any fraction that
                    ' follows.
                    tyoss = False
                Else
                    ' Characters a through z are drawn as variables in fonttype3, 4 px higher than
                    ' other text. "m" and "w" get 22 px and every other letter 15 px. Each counts
                    ' as 1 unit toward the wrap.
                    If (Microsoft.VisualBasic.Left(st, 1) >= "a") And (Microsoft.VisualBasic.Left(st, xbp) < "{") Then
                        ' The letter is drawn at xx + xa with no +3 nudge, unlike the "$", "@",
                        ' "¢", "Æ" and raised-digit tokens.
                        g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + xa, (yb - 6 + 2))
                        If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            xa = xa + 22
                        Else
                            xa = xa + 15
                        End If
                        ' A letter counts as one unit whatever its pixel width, so a row of "m"
                        ' letters reaches the pixel limit before the unit limit. With su = 30 that
                        ' happens after 37 of them (37 x 22 = 814 > 810).
                        xb = xb + 1
                    Else
                        ' For example, st = "$AB$x" becomes "AB$x   ", hkk = 2 and pos_idx = "AB".
                        ' st is then rebuilt as "$x" followed by seven spaces, the Remove at the
                        ' bottom drops the "$", and the next pass sees "x".
                        If Microsoft.VisualBasic.Left(st, 1) = "$" Then
                            ' Dropping the opening "$" and appending three spaces, plus the
                            ' pos_idx.Length + 2 spaces added below, keeps st long enough for the
                            ' iterations the fixed loop count still has. The spaces reach the
                            ' plain-character branch later and only move xa and xb.
                            st = st.Remove(0, 1) + "   "
                            ' Every "$" needs a closing "$". Without one, IndexOf returns -1 and
                            ' Left throws an ArgumentException.
                            hkk = st.IndexOf("$")
                            ' An empty run "$$" gives hkk = 0 and an empty pos_idx. It draws
                            ' nothing, advances 0 px and still uses one pass.
                            pos_idx = Microsoft.VisualBasic.Left(st, hkk)
                            ' zen_najs is rebuilt from empty for every token. Otherwise the
                            ' padding from an earlier run would add to this one.
                            zen_najs = ""
                            For hk = 1 To pos_idx.Length + 2
                                zen_najs = zen_najs + " "
                            Next
                            ' st now starts at the closing "$", which the Remove at the bottom of
                            ' the loop drops, so the whole "$...$" run uses one iteration.
                            st = st.Remove(0, hkk) + zen_najs
                            ' The run is drawn in one DrawString with a 3 px nudge, while the
                            ' advance below assumes 32 px per character. The next token therefore
                            ' starts at a fixed distance whatever width was actually drawn.
                            g.DrawString(pos_idx, fnti, Brushes.Black, xx + xa + 3, yb)
                            ' Each character of the run is allowed 32 px and counts as 1 toward
                            ' xb. For example, a two-character run advances 64 px and 2 units.
                            xa = xa + pos_idx.Length * 32
                            xb = xb + pos_idx.Length
                        Else
                            ' "Ò" and "Ó" draw a small "2" or "3" 12 px above the row, level with
                            ' a fraction numerator, which is drawn at yb - 12.
                            If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                                ' fonttype2 is 12 points against the 20-point row text, so the
                                ' digit is about half size. The +3 keeps it clear of the glyph
                                ' before it.
                                g.DrawString("2", fonttype2, Brushes.Black, xx + xa + 3, yb - 12)
                                ' The 12 px advance is smaller than the 14 px of a half-width
                                ' character because the small digit is narrower.
                                xa = xa + 12
                                xb = xb + 1
                            Else
                                If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                    ' This is the same placement as "Ò", with a "3" in place of a
                                    ' "2".
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + xa + 3, yb - 12)
                                    xa = xa + 12
                                    xb = xb + 1
                                Else
                                    ' This stays at yb, unlike "Ò" and "Ó". The 12-point fonttype2
                                    ' glyph shares the top edge of the 20-point row text, and that
                                    ' alone lifts it.
                                    If Microsoft.VisualBasic.Left(st, 1) = "~" Then   '上付き小さい数字
                                        ' The digit is drawn at the row's own y rather than 12 px
                                        ' up, so it sits lower than the "Ó" version of the same
                                        ' "3".
                                        g.DrawString("3", fonttype2, Brushes.Black, xx + xa + 3, yb)
                                        xa = xa + 12
                                        xb = xb + 1
                                    Else
                                        If Microsoft.VisualBasic.Left(st, 1) = "¡" Then   '上付き小さい数字
                                            ' This is the same placement and 12 px advance as "~",
                                            ' with a "4".
                                            g.DrawString("4", fonttype2, Brushes.Black, xx + xa + 3, yb)
                                            xa = xa + 12
                                            xb = xb + 1
                                        Else
                                            ' Brackets are drawn into a 50x100 tile, then
                                            ' stretched to 50x200. The doubled height spans both
                                            ' the numerator and the denominator rows of a
                                            ' fraction.
                                            If Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                                                ' The tile is cleared first so the previous bracket
                                                ' does not show through. Because the tile is opaque,
                                                ' the whole 50x200 white area covers anything
                                                ' already drawn there on img.
                                                tmp_g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                ' The -7 and -4 x offsets set where the glyph sits
                                                ' inside the tile. The advances of 11 px for opening
                                                ' and 12 px for closing brackets are fixed numbers
                                                ' tied to these offsets and to fonttype1.
                                                tmp_g.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                                ' The tile's top is at yb - 12, level with a
                                                ' fraction numerator, and the stretch makes it reach
                                                ' yb + 188. Its x is xx + xa + 5, so it starts 5 px
                                                ' right of the current position.
                                                g.DrawImage(tmp_img, xx + xa + 5, yb - 12, 50, 200)
                                                xa = xa + 11
                                                xb = xb + 1
                                            Else
                                                If Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                                                    tmp_g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    tmp_g.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                    ' Closing brackets are placed 2 px further left than
                                                    ' opening ones (+3 against +5), while the glyph sits
                                                    ' 3 px further right in the tile (-4 against -7).
                                                    g.DrawImage(tmp_img, xx + xa + 3, yb - 12, 50, 200)
                                                    ' 14 - 5 + 3 gives a 12 px advance for a closing
                                                    ' bracket.
                                                    xa = xa + 14 - 5 + 3
                                                    ' Each bracket counts as one unit toward the wrap,
                                                    ' the same as a letter.
                                                    xb = xb + 1
                                                Else
                                                    If Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                                                        tmp_g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                        ' "{" reuses the "(" placement and 11 px advance, so
                                                        ' the same offsets apply to both.
                                                        tmp_g.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                        g.DrawImage(tmp_img, xx + xa + 5, yb - 12, 50, 200)
                                                        xa = xa + 11
                                                        xb = xb + 1
                                                    Else
                                                        If Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                                                            tmp_g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                            ' "}" reuses the ")" placement and the 12 px
                                                            ' advance.
                                                            tmp_g.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                            g.DrawImage(tmp_img, xx + xa + 3, yb - 12, 50, 200)
                                                            xa = xa + 14 - 5 + 3
                                                            xb = xb + 1
                                                        Else
                                                            ' "&...&" draws a square root over the run. The √
                                                            ' always uses the regular 20-point fnt, whatever
                                                            ' RadioButton1 on Form121 selects, and then each
                                                            ' character inside gets its own width.
                                                            If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                                                                ' The padding and the cutting of the run follow the
                                                                ' same steps as the "$" branch, so the whole "&...&"
                                                                ' run also uses one pass of the outer loop.
                                                                st = st.Remove(0, 1) + "   "
                                                                ' A closing "&" is required, or Left receives -1 and
                                                                ' throws.
                                                                hkk = st.IndexOf("&")
                                                                pos_idx = Microsoft.VisualBasic.Left(st, hkk)
                                                                zen_najs = ""
                                                                For hk = 1 To pos_idx.Length + 2
                                                                    zen_najs = zen_najs + " "
                                                                Next
                                                                st = st.Remove(0, hkk) + zen_najs

                                                                ' The sign is drawn at yb with the same +3 nudge as
                                                                ' "$" and "@" runs, and it is always 20 points
                                                                ' whatever fonttype1 is.
                                                                g.DrawString("√", fnt, Brushes.Black, xx + xa + 3, yb)
                                                                ' For example, "&12&" adds 19 px for the sign and 15
                                                                ' px for each digit, 49 px in all, and 3 units to
                                                                ' xb.
                                                                xa = xa + 19
                                                                xb = xb + 1
                                                                ' str_hk2 is a copy that the inner loop eats one
                                                                ' character at a time, which leaves pos_idx intact
                                                                ' for the overline length after the loop.
                                                                str_hk2 = pos_idx
                                                                For hk = 1 To pos_idx.Length
                                                                    ' Inside the root, letters take 18 px, "^" becomes a
                                                                    ' small "2" of 10 px, and the characters from "'"
                                                                    ' through "9" (quote, brackets, signs, comma, point,
                                                                    ' slash and digits) take 15 px. Anything else takes
                                                                    ' 23 px.
                                                                    If Microsoft.VisualBasic.Left(str_hk2, 1) >= "a" And Microsoft.VisualBasic.Left(str_hk2, xbp) < "{" Then
                                                                        ' Letters inside a root are drawn at yb - 3, 1 px
                                                                        ' lower than letters outside one, in fonttype3.
                                                                        g.DrawString(Microsoft.VisualBasic.Left(str_hk2, 1), fonttype3, Brushes.Black, xx + xa, yb - 6 + 3)
                                                                        If Microsoft.VisualBasic.Left(str_hk2, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                                                                            ' Both branches add 18 px, so inside a root an "m"
                                                                            ' or "w" gets no more room than any other letter,
                                                                            ' unlike the 22 px they get outside one.
                                                                            xa = xa + 18
                                                                        Else
                                                                            xa = xa + 18
                                                                        End If
                                                                        xb = xb + 1
                                                                    Else
                                                                        If Microsoft.VisualBasic.Left(str_hk2, 1) = "^" Then
                                                                            ' The small "2" uses fntt at yb, so it does not
                                                                            ' follow the bold choice and is not raised the way
                                                                            ' "Ò" is.
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + xa, yb)
                                                                            xa = xa + 10
                                                                            xb = xb + 1
                                                                        Else
                                                                            If (Microsoft.VisualBasic.Left(str_hk2, 1) >= "'") And (Microsoft.VisualBasic.Left(str_hk2, 1) < ":") Then
                                                                                ' Characters in the quote-to-digit range are drawn
                                                                                ' at yb + 1, 1 px below plain row text.
                                                                                g.DrawString(Microsoft.VisualBasic.Left(str_hk2, 1), fonttype1, Brushes.Black, xx + xa, yb - 6 + 7)
                                                                                xa = xa + 15
                                                                                xb = xb + 1
                                                                            Else
                                                                                ' Any other character in a root, such as a
                                                                                ' full-width one, gets 23 px and still counts only
                                                                                ' one unit, unlike the 2 units it would count
                                                                                ' outside a root.
                                                                                g.DrawString(Microsoft.VisualBasic.Left(str_hk2, 1), fonttype1, Brushes.Black, xx + xa, yb - 6 + 7)
                                                                                xa = xa + 23
                                                                                xb = xb + 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    ' One character is removed per pass and the loop
                                                                    ' runs pos_idx.Length times, so str_hk2 ends empty.
                                                                    str_hk2 = str_hk2.Remove(0, 1)
                                                                Next
                                                                ' The overline length is estimated at 16 px per
                                                                ' character, not summed from the widths above. Its
                                                                ' length is pos_idx.Length * 16 - 5 and it ends 5 px
                                                                ' past the last character. For example, "&12&" lays
                                                                ' the digits over 30 px but gets a 27 px bar.
                                                                g.DrawLine(pen1b, xx + xa - (pos_idx.Length * 16) + 10, yb + 1, xx + xa + 5, yb + 1)
                                                            Else
                                                                ' "@...@" draws the run as a single string in
                                                                ' fonttype1 at 16 px per character, so it is
                                                                ' measured and wrapped as one token.
                                                                If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                                                                    ' This is cut out the same way as "$" and "&". An
                                                                    ' "@@" pair yields an empty run that draws nothing
                                                                    ' and advances 0 px.
                                                                    st = st.Remove(0, 1) + "   "
                                                                    ' A closing "@" is required, or Left receives -1 and
                                                                    ' throws.
                                                                    hkk = st.IndexOf("@")
                                                                    pos_idx = Microsoft.VisualBasic.Left(st, hkk)
                                                                    zen_najs = ""
                                                                    For hk = 1 To pos_idx.Length + 2
                                                                        zen_najs = zen_najs + " "
                                                                    Next
                                                                    st = st.Remove(0, hkk) + zen_najs

                                                                    ' The glyphs are spaced by DrawString itself, while
                                                                    ' xa moves a fixed 16 px per character, so the next
                                                                    ' token starts at the same place whatever width was
                                                                    ' actually drawn.
                                                                    g.DrawString(pos_idx, fonttype1, Brushes.Black, xx + xa + 3, yb)
                                                                    xa = xa + pos_idx.Length * 16
                                                                    ' Each character of an "@" run counts one unit, even
                                                                    ' a full-width one that would count two outside a
                                                                    ' run.
                                                                    xb = xb + pos_idx.Length
                                                                Else
                                                                    ' "¢...¢" is drawn like "@" and adds an arc over the
                                                                    ' text. The arc is the 185° to 355° sweep of an
                                                                    ' ellipse 10 px tall.
                                                                    If Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                                                                        st = st.Remove(0, 1) + "   "
                                                                        ' As with the other runs, a missing closing "¢"
                                                                        ' makes IndexOf return -1, and Left then throws.
                                                                        hkk = st.IndexOf("¢")
                                                                        pos_idx = Microsoft.VisualBasic.Left(st, hkk)
                                                                        zen_najs = ""
                                                                        For hk = 1 To pos_idx.Length + 2
                                                                            zen_najs = zen_najs + " "
                                                                        Next
                                                                        st = st.Remove(0, hkk) + zen_najs
                                                                        ' The text is drawn exactly as for "@", with a 3 px
                                                                        ' nudge and the same 16 px per character below.
                                                                        g.DrawString(pos_idx, fonttype1, Brushes.Black, xx + xa + 3, yb)

                                                                        ' The arc is 24 px wide for two characters and 36 px
                                                                        ' for any other length. Runs longer than three
                                                                        ' characters still get 36 px.
                                                                        If pos_idx.Length = 2 Then
                                                                            ' The 10 px tall bounding box starts at yb - 2, so
                                                                            ' the arc's peak lies along yb - 2, and it begins 5
                                                                            ' px to the right of where the text starts. In GDI+
                                                                            ' the sweep from 185° to 355° runs over the top of
                                                                            ' the ellipse because y grows downward.
                                                                            g.DrawArc(pen1b, xx + xa + 8, yb - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, xx + xa + 8, yb - 2, 36, 10, 185, 170)
                                                                        End If

                                                                        ' The arc does not change the advance. A
                                                                        ' two-character "¢" run moves 32 px, whichever arc
                                                                        ' width was drawn.
                                                                        xa = xa + (pos_idx.Length * 16)
                                                                        xb = xb + pos_idx.Length
                                                                    Else
                                                                        ' "Æ" is built from "+" with "-" 10 px lower in the
                                                                        ' same cell, and advances 17 px.
                                                                        If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                                                                            ' The "+" is lifted 2 px above the row and the "-"
                                                                            ' lowered 8 px below it, so the pair stacks into one
                                                                            ' cell.
                                                                            g.DrawString("+", fonttype1, Brushes.Black, xx + xa + 3, yb - 2)
                                                                            g.DrawString("-", fonttype1, Brushes.Black, xx + xa + 3, yb + 8)
                                                                            xa = xa + 17
                                                                            xb = xb + 1
                                                                        Else
                                                                            If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                                                                ' This "^" uses fonttype2 and so follows the bold
                                                                                ' choice, unlike the "^" inside a root, which uses
                                                                                ' fntt.
                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + xa + 3, yb)
                                                                                xa = xa + 12
                                                                                xb = xb + 1
                                                                            Else
                                                                                If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + xa + 3, yb - 12)
                                                                                    xa = xa + 12
                                                                                    xb = xb + 1
                                                                                Else
                                                                                    If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + xa + 3, yb - 12)
                                                                                        xa = xa + 12
                                                                                        xb = xb + 1
                                                                                    Else
                                                                                        ' "#num/den#" is a fraction. It needs a "/" and a
                                                                                        ' closing "#"; if either is missing, IndexOf returns
                                                                                        ' -1 and Left throws.
                                                                                        If Microsoft.VisualBasic.Left(st, 1) = "#" Then
                                                                                            ' For example, st = "#1/12#x" becomes "1/12#x  ", hk
                                                                                            ' = 1 and tmp_tmp = "1". After the next cut str_hk =
                                                                                            ' "12", and st starts at the closing "#", which the
                                                                                            ' bottom Remove drops.
                                                                                            st = st.Remove(0, 1) + "  "
                                                                                            hk = st.IndexOf("/")
                                                                                            ' The numerator is everything before the first "/",
                                                                                            ' so a fraction's numerator cannot contain a "/".
                                                                                            ' The denominator runs to the first "#" after it.
                                                                                            tmp_tmp = Microsoft.VisualBasic.Left(st, hk)
                                                                                            ' The long padding, which includes one full-width
                                                                                            ' space, keeps st from running out after the
                                                                                            ' fraction takes a single iteration. When these
                                                                                            ' spaces are reached they draw nothing visible, but
                                                                                            ' they can push xa or xb past the wrap limit.
                                                                                            st = st.Remove(0, hk + 1) + "                   　  "
                                                                                            hk = st.IndexOf("#")
                                                                                            ' str_hk is the denominator text. An empty one, as
                                                                                            ' in "#3/#", has length 0 and falls into the
                                                                                            ' numerator-longer layout.
                                                                                            str_hk = Microsoft.VisualBasic.Left(st, hk)
                                                                                            ' st now starts at the closing "#". The 22 padding
                                                                                            ' characters are added on top of the 21 appended
                                                                                            ' after the "/" cut.
                                                                                            st = st.Remove(0, hk) + "                    　 "
                                                                                            ' The fraction has three layouts: a numerator of "0"
                                                                                            ' alone, a denominator of "1" shown inline, or
                                                                                            ' numerator over bar over denominator. The stacked
                                                                                            ' form puts the numerator at yb - 12, the
                                                                                            ' denominator 23 px lower and the bar at yb + 13.
                                                                                            xa = xa + 2
                                                                                            ' A zero numerator prints a single "0" whatever the
                                                                                            ' denominator is, 15 px wide.
                                                                                            If tmp_tmp = "0" Then
                                                                                                ' Only the literal text "0" matches. A numerator
                                                                                                ' such as "00" takes the stacked layout instead.
                                                                                                g.DrawString("0", fonttype1, Brushes.Black, xx + xa, yb)
                                                                                                xa = xa + 15
                                                                                                xb = xb + 1
                                                                                            Else
                                                                                                ' A denominator of "1" prints only the numerator on
                                                                                                ' the row at 15 px per character, with no bar.
                                                                                                If str_hk = "1" Then
                                                                                                    ' The numerator is drawn as one string at row
                                                                                                    ' height, so markers such as "^" inside it are drawn
                                                                                                    ' as they stand.
                                                                                                    g.DrawString(tmp_tmp, fonttype1, Brushes.Black, xx + xa, yb)
                                                                                                    ' For example, "#12/1#" adds 2 + 30 = 32 px and 2
                                                                                                    ' units.
                                                                                                    xa = xa + tmp_tmp.Length * 15
                                                                                                    xb = xb + tmp_tmp.ToString.Length
                                                                                                Else
                                                                                                    ' If the numerator is shorter, it is centred over
                                                                                                    ' the denominator by half of 14 px per missing
                                                                                                    ' character. For example, "#1/12#" gives hk5 = 7.
                                                                                                    If tmp_tmp.ToString.Length < str_hk.ToString.Length Then
                                                                                                        hk5 = (str_hk.ToString.Length - tmp_tmp.ToString.Length) * 7
                                                                                                        ' xai starts 5 px into the fraction, and each
                                                                                                        ' numerator glyph is drawn at xai plus the centring
                                                                                                        ' shift hk5.
                                                                                                        xai = xx + xa + 5
                                                                                                        ' The root state is reset for every fraction because
                                                                                                        ' these variables live for the whole call and are
                                                                                                        ' shared by all its tokens.
                                                                                                        yo = 0
                                                                                                        kyou = 0
                                                                                                        xtyo = 0
                                                                                                        hh = 0
                                                                                                        tiza = 0
                                                                                                        ' xtmp is the x just after the √, where this layout
                                                                                                        ' starts the overline. It is set only when a √ is
                                                                                                        ' met, and it is read only in that case.
                                                                                                        Dim xtmp As Integer
                                                                                                        For ar3 = 0 To tmp_tmp.Length - 1
                                                                                                            ' A "√" in the numerator draws the sign and starts
                                                                                                            ' the overline state. kyou is 20 px right of the
                                                                                                            ' sign, the next character sits 17 px right of it,
                                                                                                            ' and na2 counts the characters from the "√" to the
                                                                                                            ' end, itself included.
                                                                                                            If tmp_tmp.Substring(ar3, 1) = "√" Then
                                                                                                                ' The √ is drawn at numerator height with the
                                                                                                                ' centring shift, and xai moves 17 px past it, 3 px
                                                                                                                ' more than an ordinary character.
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, xai + hk5, yb - 12)
                                                                                                                kyou = xai + 15 + 5
                                                                                                                xai = xai + 15 + 2
                                                                                                                yo = 6
                                                                                                                hh = 2
                                                                                                                xtmp = xai
                                                                                                                ' For example, "2√3" has the √ at index 1 and a
                                                                                                                ' length of 3, so na2 = 2. With a single √ the value
                                                                                                                ' is the same whichever pass sets it.
                                                                                                                na2 = tmp_tmp.Length - tmp_tmp.IndexOf("√")
                                                                                                            ElseIf tmp_tmp.Substring(ar3, 1) = "Æ" Then
                                                                                                                ' The "±" cell is drawn 2 px higher than the
                                                                                                                ' numerator row, at yb - 14 and yb - 4, and it takes
                                                                                                                ' the usual 14 px.
                                                                                                                g.DrawString("+", fonttype1, Brushes.Black, xai + hk5, yb - 14)
                                                                                                                g.DrawString("-", fonttype1, Brushes.Black, xai + hk5, yb - 4)
                                                                                                                xai = xai + 14
                                                                                                            ElseIf tmp_tmp.Substring(ar3, 1) = "^" Then
                                                                                                                ' The small "2" sits 4 px right of xai at numerator
                                                                                                                ' height, and it advances only 10 px.
                                                                                                                g.DrawString("2", fonttype2, Brushes.Black, xai + 4 + hk5, yb - 12)
                                                                                                                xai = xai + 10
                                                                                                            Else
                                                                                                                If tmp_tmp.Substring(ar3, 1) >= "a" And tmp_tmp.Substring(ar3, 1) <= "z" Then
                                                                                                                    ' Numerator letters are drawn at yb - 15 in
                                                                                                                    ' fonttype3, 3 px above the other numerator
                                                                                                                    ' characters.
                                                                                                                    g.DrawString(tmp_tmp.Substring(ar3, 1), fonttype3, Brushes.Black, xai + hk5, yb - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g.DrawString(tmp_tmp.Substring(ar3, 1), fonttype1, Brushes.Black, xai + hk5, yb - 12)
                                                                                                                End If
                                                                                                                ' Every numerator character other than the √, "Æ"
                                                                                                                ' and "^" advances 14 px, whether it is narrow or
                                                                                                                ' wide.
                                                                                                                xai = xai + 14
                                                                                                            End If
                                                                                                            If yo = 6 Then
                                                                                                                If tmp_tmp.Substring(ar3, 1) = "+" Or tmp_tmp.Substring(ar3, 1) = "-" Then
                                                                                                                    ' tiza is set only after a √ has made yo 6, so a
                                                                                                                    ' sign before the root never ends its overline.
                                                                                                                    tiza = xai + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        If tmp_tmp.IndexOf("√") >= 0 Then
                                                                                                            ' The overline spans 15 px per counted character
                                                                                                            ' minus 7, measured from just after the √. For
                                                                                                            ' example, "2√3" gives na2 = 2 and a 23 px line. A sign
                                                                                                            ' after the √ (tiza) ends it there instead.
                                                                                                            g.DrawLine(pen1b, xtmp + hk5, yb - 11, If(tiza > 0, tiza + hk5, xtmp + hk5 + (15 * na2) - 7), yb - 11)
                                                                                                        End If

                                                                                                        ' Denominator characters are placed 15 px apart from
                                                                                                        ' xx + xa + 5 on the lower row, with letters in
                                                                                                        ' fonttype3 and raised 3 px.
                                                                                                        For ar3 = 0 To str_hk.Length - 1
                                                                                                            If str_hk.Substring(ar3, 1) >= "a" And str_hk.Substring(ar3, 1) <= "z" Then
                                                                                                                ' Denominator letters are drawn at yb + 8, plain
                                                                                                                ' denominator characters at yb + 11, or yb + 15
                                                                                                                ' while tyoss is set, and the "^" digit at yb + 13.
                                                                                                                g.DrawString(str_hk.Substring(ar3, 1), fonttype3, Brushes.Black, xx + xa + 5 + 15 * ar3, 23 + yb - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If str_hk.Substring(ar3, 1) = "^" Then
                                                                                                                    ' The small "2" takes its slot of 15 px like any
                                                                                                                    ' other denominator character, so a "^" leaves a gap
                                                                                                                    ' after it.
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + xa + 5 + 15 * ar3, 23 + yb - 12 + 2)
                                                                                                                Else
                                                                                                                    ' "ß" and "á" in a denominator draw a √ with a 10 px
                                                                                                                    ' or 25 px overline. tyoss then drops every
                                                                                                                    ' following plain denominator character 4 px so it
                                                                                                                    ' sits under that line. tyoss stays set for the rest
                                                                                                                    ' of this call unless a "Ý" comes later in st.
                                                                                                                    If str_hk.Substring(ar3, 1) = "ß" Then
                                                                                                                        ' The √ is drawn at yb + 15, the same height as the
                                                                                                                        ' lowered plain characters, and from this point
                                                                                                                        ' tyoss lowers the characters that follow it.
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + xa + 5 + 15 * ar3, 23 + yb - 8)
                                                                                                                        tyoss = True
                                                                                                                        ' The overline starts 25 px right of the √ at yb +
                                                                                                                        ' 16. "ß" gives it 10 px of length and "á" 25 px.
                                                                                                                        g.DrawLine(pen1b, xx + xa + 15 + (15 * (ar3 + 1)), 25 + yb - 9, xx + xa + 15 + (15 * (ar3 + 1)) + 10, 25 + yb - 9)
                                                                                                                    Else
                                                                                                                        If str_hk.Substring(ar3, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + xa + 5 + 15 * ar3, 23 + yb - 8)
                                                                                                                            tyoss = True
                                                                                                                            g.DrawLine(pen1b, xx + xa + 15 + (15 * (ar3 + 1)), 25 + yb - 9, xx + xa + 15 + (15 * (ar3 + 1)) + 25, 25 + yb - 9)
                                                                                                                        Else
                                                                                                                            If tyoss = False Then
                                                                                                                                ' Each denominator slot is 15 px wide from xx + xa +
                                                                                                                                ' 5, so the third character sits 30 px right of the
                                                                                                                                ' first.
                                                                                                                                g.DrawString(str_hk.Substring(ar3, 1), fonttype1, Brushes.Black, xx + xa + 5 + 15 * ar3, 23 + yb - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(str_hk.Substring(ar3, 1), fonttype1, Brushes.Black, xx + xa + 5 + 15 * ar3, 23 + yb - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        ' In this layout the bar width follows the
                                                                                                        ' denominator: ii = len * 13 + 5, and the bar runs
                                                                                                        ' from +5 to +ii+13. A two-character denominator
                                                                                                        ' gives ii = 31, a 39 px bar and a 43 px advance. xb
                                                                                                        ' grows by the denominator length + 1.
                                                                                                        ii = str_hk.ToString.Length * 13 + 5
                                                                                                        ' The bar runs from 5 px into the fraction and ends
                                                                                                        ' 8 px past the end of the last 13 px slot.
                                                                                                        g.DrawLine(pen1b, xx + xa + 5, 25 + yb - 12, xx + xa + ii + 13, 25 + yb - 12)
                                                                                                        ' The advance is ii + 12, so a one-character
                                                                                                        ' denominator under a shorter numerator is
                                                                                                        ' impossible here: this layout needs at least two
                                                                                                        ' denominator characters.
                                                                                                        xa = xa + ii + 7 + 5
                                                                                                        ' The extra unit accounts for the bar and the
                                                                                                        ' spacing around it in the wrap count.
                                                                                                        xb = xb + str_hk.ToString.Length + 1
                                                                                                    Else
                                                                                                        ' If the numerator is at least as long, the
                                                                                                        ' denominator is shifted right by half of 14 px per
                                                                                                        ' extra numerator character. For example, "#123/4#"
                                                                                                        ' gives hk5 = 14.
                                                                                                        hk5 = (tmp_tmp.ToString.Length - str_hk.ToString.Length) * 7

                                                                                                        ' In this layout the numerator starts at xx + xa + 5
                                                                                                        ' with no shift, and it is the denominator that hk5
                                                                                                        ' moves right.
                                                                                                        xai = xx + xa + 5
                                                                                                        yo = 0
                                                                                                        kyou = 0
                                                                                                        xtyo = 0
                                                                                                        hh = 0
                                                                                                        tiza = 0
                                                                                                        ' Numerator characters advance 17 px for "√", 14 px
                                                                                                        ' for "Æ" and other characters, and 10 px for "^",
                                                                                                        ' which becomes a small raised "2".
                                                                                                        For ar3 = 0 To tmp_tmp.Length - 1
                                                                                                            ' The √ is drawn at xai with no centring shift, and
                                                                                                            ' kyou is set 20 px past it for the overline start.
                                                                                                            If tmp_tmp.Substring(ar3, 1) = "√" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, xai, yb - 12)
                                                                                                                kyou = xai + 15 + 5
                                                                                                                xai = xai + 15 + 2
                                                                                                                ' yo = 6 widens both the bar and the advance by 6 px
                                                                                                                ' when the numerator has a root, and hh = 2 moves
                                                                                                                ' the denominator 2 px right.
                                                                                                                yo = 6
                                                                                                                hh = 2
                                                                                                            ElseIf tmp_tmp.Substring(ar3, 1) = "Æ" Then
                                                                                                                g.DrawString("+", fonttype1, Brushes.Black, xai, yb - 14)
                                                                                                                g.DrawString("-", fonttype1, Brushes.Black, xai, yb - 4)
                                                                                                                xai = xai + 14
                                                                                                            ElseIf tmp_tmp.Substring(ar3, 1) = "^" Then
                                                                                                                g.DrawString("2", fonttype2, Brushes.Black, xai + 4, yb - 12)
                                                                                                                xai = xai + 10
                                                                                                            Else
                                                                                                                If tmp_tmp.Substring(ar3, 1) >= "a" And tmp_tmp.Substring(ar3, 1) <= "z" Then
                                                                                                                    ' Letters in this numerator are drawn at yb - 17, 2
                                                                                                                    ' px higher than in the shorter-numerator layout (yb
                                                                                                                    ' - 15).
                                                                                                                    g.DrawString(tmp_tmp.Substring(ar3, 1), fonttype3, Brushes.Black, xai, yb - 12 - 5)
                                                                                                                Else
                                                                                                                    ' Non-letter numerator characters are drawn at yb -
                                                                                                                    ' 12, the same height as the raised digits of "Ò"
                                                                                                                    ' and "Ó".
                                                                                                                    g.DrawString(tmp_tmp.Substring(ar3, 1), fonttype1, Brushes.Black, xai, yb - 12)
                                                                                                                End If
                                                                                                                xai = xai + 14
                                                                                                            End If
                                                                                                            ' After a √, each "+" or "-" records its own x + 5
                                                                                                            ' in tiza, since xai has already moved 14 px past
                                                                                                            ' it. The last such sign wins.
                                                                                                            If yo = 6 Then
                                                                                                                If tmp_tmp.Substring(ar3, 1) = "+" Or tmp_tmp.Substring(ar3, 1) = "-" Then
                                                                                                                    tiza = xai + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        ' The overline stops at the recorded sign if there
                                                                                                        ' is one, or else 5 px past the numerator. For
                                                                                                        ' example, with the numerator starting at X, "√3+1"
                                                                                                        ' gives kyou = X+20, tiza = X+36 and xtyo = X+64, so
                                                                                                        ' the line covers only the 3.
                                                                                                        If yo = 6 Then
                                                                                                            ' xtyo is 5 px past the last numerator character.
                                                                                                            ' With no sign after the √ the overline runs from
                                                                                                            ' kyou to there.
                                                                                                            xtyo = xai + 5
                                                                                                            ' tiza wins only when it was set and lies before
                                                                                                            ' xtyo, which always holds for a sign recorded
                                                                                                            ' inside the numerator.
                                                                                                            If xtyo > tiza And tiza > 0 Then
                                                                                                                g.DrawLine(pen1b, kyou, yb - 11, tiza, yb - 11)
                                                                                                            Else
                                                                                                                g.DrawLine(pen1b, kyou, yb - 11, xtyo, yb - 11)
                                                                                                            End If
                                                                                                        End If
                                                                                                        For ar3 = 0 To str_hk.Length - 1
                                                                                                            If str_hk.Substring(ar3, 1) >= "a" And str_hk.Substring(ar3, 1) <= "z" Then
                                                                                                                ' For example, "#123/4#" shifts the "4" right by hk5
                                                                                                                ' = 14. A root in the numerator adds hh = 2 more.
                                                                                                                g.DrawString(str_hk.Substring(ar3, 1), fonttype3, Brushes.Black, xx + xa + 5 + hk5 + hh + 15 * ar3, 23 + yb - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If str_hk.Substring(ar3, 1) = "^" Then
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + xa + 5 + hk5 + hh + 15 * ar3, 23 + yb - 12 + 2)
                                                                                                                Else
                                                                                                                    If str_hk.Substring(ar3, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + xa + 5 + hk5 + hh + 15 * ar3, 23 + yb - 8)
                                                                                                                        ' tyoss stays set after this fraction, so later
                                                                                                                        ' fractions in the same call also draw their plain
                                                                                                                        ' denominators lower unless a "Ý" follows.
                                                                                                                        tyoss = True
                                                                                                                        g.DrawLine(pen1b, xx + xa + 15 + hk5 + hh + (15 * (ar3 + 1)), 25 + yb - 9, xx + xa + 15 + hk5 + hh + (15 * (ar3 + 1)) + 10, 25 + yb - 9)
                                                                                                                    Else
                                                                                                                        If str_hk.Substring(ar3, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + xa + 5 + hk5 + hh + 15 * ar3, 23 + yb - 8)
                                                                                                                            tyoss = True
                                                                                                                            g.DrawLine(pen1b, xx + xa + 15 + hk5 + hh + (15 * (ar3 + 1)), 25 + yb - 9, xx + xa + 15 + hk5 + hh + (15 * (ar3 + 1)) + 25, 25 + yb - 9)
                                                                                                                        Else
                                                                                                                            If tyoss = False Then
                                                                                                                                g.DrawString(str_hk.Substring(ar3, 1), fonttype1, Brushes.Black, xx + xa + 5 + hk5 + hh + 15 * ar3, 23 + yb - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(str_hk.Substring(ar3, 1), fonttype1, Brushes.Black, xx + xa + 5 + hk5 + hh + 15 * ar3, 23 + yb - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        ' The bar width follows the numerator: ii = len * 14
                                                                                                        ' + 5. A three-character numerator without a root
                                                                                                        ' gives ii = 47, a 49 px bar and a 54 px advance.
                                                                                                        ii = tmp_tmp.ToString.Length * 14 + 5
                                                                                                        ' With a root, yo = 6 lengthens the bar by 6 px past
                                                                                                        ' its plain end, so it covers the wider √ cell.
                                                                                                        g.DrawLine(pen1b, xx + xa + 5, 25 + yb - 12, xx + xa + ii + 7 + yo, 25 + yb - 12)
                                                                                                        ' For example, "#√3/2#" gives ii = 33 and yo = 6, a
                                                                                                        ' 41 px bar and a 46 px advance, plus the 2 px added
                                                                                                        ' before the layout was chosen.
                                                                                                        xa = xa + ii + 7 + 5 + yo - 5
                                                                                                        ' The wrap count grows by the numerator length plus
                                                                                                        ' one, so "#123/4#" adds 4 units whatever the
                                                                                                        ' denominator is.
                                                                                                        xb = xb + tmp_tmp.ToString.Length + 1
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        Else
                                                                                            ' Any other character is drawn as it is. Its width
                                                                                            ' depends on its Shift_JIS byte count: 1 byte means
                                                                                            ' 14 px and 1 unit, 2 bytes mean 28 px and 2 units,
                                                                                            ' and "°" is 12 px but still 2 units.
                                                                                            g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + xa, yb)
                                                                                            ' A single character has a Length of 1, so this test
                                                                                            ' holds exactly when LenB counts one Shift_JIS byte.
                                                                                            If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                                                                                ' Half-width spaces, digits, ASCII signs and
                                                                                                ' half-width kana such as "｡" are one byte in
                                                                                                ' Shift_JIS and take this 14 px branch.
                                                                                                xa = xa + 14
                                                                                                xb = xb + 1
                                                                                            Else
                                                                                                ' "°" is a two-byte character in Shift_JIS, so it
                                                                                                ' reaches this branch, but it is drawn with the
                                                                                                ' narrower 12 px advance.
                                                                                                If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                                                                                    xa = xa + 12
                                                                                                Else
                                                                                                    ' Full-width characters such as "あ", "。" and the
                                                                                                    ' full-width space in the fraction padding take 28
                                                                                                    ' px here.
                                                                                                    xa = xa + 28
                                                                                                End If
                                                                                                ' Two units for a wide character means a 30-unit
                                                                                                ' limit of su = 15 fits 15 full-width characters or
                                                                                                ' 30 half-width ones.
                                                                                                xb = xb + 2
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

            ' Wrapping uses two measures: xb counts half-width units (1 per narrow character, 2
            ' per wide one) and xa counts pixels. With su = 30 a row ends at 60 units or past 810
            ' px. The check runs only after a whole token, so a "$", "&", "@", "¢" or "#" run is
            ' never split across rows.
            If xb >= su * 2 Or xa > 27 * su Then
                ' If the character after the current one is 。, ，, "," or ｡, it is drawn at the end
                ' of this row before the wrap so that no row starts with it. Two characters are
                ' consumed in this iteration, and the appended space keeps st long enough for the
                ' fixed loop count.
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" _
        Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    ' The punctuation is drawn at xx + xa, just after the current token, so it can
                    ' pass the pixel limit by one glyph.
                    g.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xa, yb)
                    ' For example, st = "X。rest" becomes "X。rest " and then "。rest ". The Remove
                    ' at the bottom then drops the "。", so the next row starts with "r".
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                xr = xa
                ' Only the unit count and the pixel offset are reset. tyoss and every other state
                ' carry over to the new row.
                xb = 0
                ' Wrapped rows inside one call sit 40 px apart. Callers space problems 50 px apart
                ' and add another 50 for a problem they split, so a call that wraps by itself
                ' overlaps the next problem.
                yb = yb + yr
                ' Each wrapped row restarts at xx, so a call's rows line up on its left edge with
                ' no indent.
                xa = 0
            End If
            ' This drops the character just handled. For a token, that character is its closing
            ' marker, because the branch left st starting there.
            st = st.Remove(0, 1)
        Next
        ' The tile is released once per call, after the loop, and not once per bracket.
        tmp_g.Dispose()
        tmp_img.Dispose()
    End Sub
    ''' <summary>
    ''' A version of gyou2 that draws mostly on g3, the 300x600 img3. It has no "Þ"/"Ý" switch, and
    ''' fraction denominators are drawn as plain characters only. The token padding and wrap rules
    ''' are the same.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' The variables have the same roles as in gyou2: xa is pixels from xx, xb is half-width
        ' units, and yb is the row's text y.
        Dim xb, yb, yr, xr, yb2, xa, xai, ii, gg As Integer
        Dim hh, rr, hk, hk2, ar2, ar3, en2, en3, hk3, hk4, hk5 As Integer
        Dim kyou, yo, na2, xtyo, tiza As Integer
        Dim er, tmp_st As String
        ' Bracket tokens reuse this one 50x100 tile, clearing it before each glyph, the same as in
        ' gyou2.
        Dim tmp_img As New Bitmap(50, 100)
        Dim tmp_g As Graphics = Graphics.FromImage(tmp_img)
        ' Rows are spaced 40 px apart, and the first row's text y is yy + 12, as in gyou2.
        yr = 40
        yb = 12 + yy
        xa = 0
        xb = 0

        Dim ha1, ha2 As Integer
        Dim ha3 As Integer
        Dim xxa As Integer
        Dim hkk As Integer
        Dim pos_idx, ten_ren, zen_najs, al_n As String
        Dim tmp_tmp, str_hk, str_hk2, str_sata, amari, str_s, str_najs As String
        ' As in gyou2, the bound is read once, and each token must leave st at least one character
        ' long.
        For xbp As Integer = 1 To st.Length
            ' Letters take 22 px for "m" or "w" and 15 px otherwise, as in gyou2.
            If (Microsoft.VisualBasic.Left(st, 1) >= "a") And (Microsoft.VisualBasic.Left(st, 1) <= "z") Then
                ' Unlike gyou2, the letter test compares only the first character with "a" and
                ' "z". Letters are drawn at yb - 4 in fonttype3.
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + xa, yb - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    xa = xa + 22
                Else
                    xa = xa + 15
                End If
                xb = xb + 1
            Else
                ' This cuts out the "$" run exactly as gyou2 does, with the same three-space and
                ' length-plus-two padding.
                If Microsoft.VisualBasic.Left(st, 1) = "$" Then
                    st = st.Remove(0, 1) + "   "
                    hkk = st.IndexOf("$")
                    pos_idx = Microsoft.VisualBasic.Left(st, hkk)
                    zen_najs = ""
                    For hk = 1 To pos_idx.Length + 2
                        zen_najs = zen_najs + " "
                    Next
                    st = st.Remove(0, hkk) + zen_najs

                    ' The run is drawn in fnti with the same 3 px nudge and 32 px per character as
                    ' gyou2.
                    g3.DrawString(pos_idx, fnti, Brushes.Black, xx + xa + 3, yb)
                    xa = xa + pos_idx.Length * 32
                    xb = xb + pos_idx.Length
                Else

                    ' A raised "2" is drawn 12 px above the row in fonttype2, advancing 12 px and
                    ' one unit.
                    If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                        g3.DrawString("2", fonttype2, Brushes.Black, xx + xa + 3, yb - 12)
                        xa = xa + 12
                        xb = xb + 1
                    Else
                        If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                            g3.DrawString("3", fonttype2, Brushes.Black, xx + xa + 3, yb - 12)
                            xa = xa + 12
                            xb = xb + 1
                        Else
                            ' The small "3" is drawn at row height, as in gyou2's "~" branch.
                            If Microsoft.VisualBasic.Left(st, 1) = "~" Then   '上付き小さい数字
                                g3.DrawString("3", fonttype2, Brushes.Black, xx + xa + 3, yb)
                                xa = xa + 12
                                xb = xb + 1
                            Else
                                If Microsoft.VisualBasic.Left(st, 1) = "¡" Then   '上付き小さい数字
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + xa + 3, yb)
                                    xa = xa + 12
                                    xb = xb + 1
                                Else
                                    If Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                                        ' The tile is cleared so that the previous bracket does
                                        ' not show through. The opaque 50x200 result then covers
                                        ' anything already on img3 beneath it.
                                        tmp_g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        tmp_g.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                        g3.DrawImage(tmp_img, xx + xa + 5, yb - 12, 50, 200)
                                        xa = xa + 11
                                        xb = xb + 1
                                    Else
                                        If Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                                            tmp_g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            tmp_g.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                            ' The closing bracket is placed 2 px further left than
                                            ' the opening one, with the same 12 px advance as in
                                            ' gyou2.
                                            g3.DrawImage(tmp_img, xx + xa + 3, yb - 12, 50, 200)
                                            xa = xa + 14 - 5 + 3
                                            xb = xb + 1
                                        Else
                                            If Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                                                tmp_g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                tmp_g.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                g3.DrawImage(tmp_img, xx + xa + 5, yb - 12, 50, 200)
                                                xa = xa + 11
                                                xb = xb + 1
                                            Else
                                                If Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                                                    tmp_g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    tmp_g.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                    g3.DrawImage(tmp_img, xx + xa + 3, yb - 12, 50, 200)
                                                    xa = xa + 14 - 5 + 3
                                                    xb = xb + 1
                                                Else
                                                    If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                                                        ' This cuts out the "&" run, so a missing closing
                                                        ' "&" throws here just as in gyou2.
                                                        st = st.Remove(0, 1) + "   "
                                                        hkk = st.IndexOf("&")
                                                        pos_idx = Microsoft.VisualBasic.Left(st, hkk)
                                                        zen_najs = ""
                                                        For hk = 1 To pos_idx.Length + 2
                                                            zen_najs = zen_najs + " "
                                                        Next
                                                        st = st.Remove(0, hkk) + zen_najs

                                                        ' The √ uses fnt at yb with a 3 px nudge and a 19 px
                                                        ' advance, the same as in gyou2.
                                                        g3.DrawString("√", fnt, Brushes.Black, xx + xa + 3, yb)
                                                        xa = xa + 19
                                                        xb = xb + 1
                                                        str_hk2 = pos_idx
                                                        For hk = 1 To pos_idx.Length
                                                            If Microsoft.VisualBasic.Left(str_hk2, 1) >= "a" And Microsoft.VisualBasic.Left(str_hk2, xbp) < "{" Then
                                                                ' Letters inside a root are drawn in fntcc rather
                                                                ' than fonttype3, so they stay regular italic even
                                                                ' when bold is chosen.
                                                                g3.DrawString(Microsoft.VisualBasic.Left(str_hk2, 1), fntcc, Brushes.Black, xx + xa, yb - 6 + 3)
                                                                If Microsoft.VisualBasic.Left(str_hk2, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                                                                    xa = xa + 18
                                                                Else
                                                                    xa = xa + 18
                                                                End If
                                                                xb = xb + 1
                                                            Else
                                                                If Microsoft.VisualBasic.Left(str_hk2, 1) = "^" Then
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + xa, yb)
                                                                    xa = xa + 10
                                                                    xb = xb + 1
                                                                Else
                                                                    If (Microsoft.VisualBasic.Left(str_hk2, 1) >= "'") And (Microsoft.VisualBasic.Left(str_hk2, 1) < ":") Then
                                                                        ' Digits and signs inside a root are drawn in fnt
                                                                        ' rather than fonttype1, so they also ignore the
                                                                        ' bold choice, at yb + 1.
                                                                        g3.DrawString(Microsoft.VisualBasic.Left(str_hk2, 1), fnt, Brushes.Black, xx + xa, yb - 6 + 7)
                                                                        xa = xa + 15
                                                                        xb = xb + 1
                                                                    Else
                                                                        g3.DrawString(Microsoft.VisualBasic.Left(str_hk2, 1), fnt, Brushes.Black, xx + xa, yb - 6 + 7)
                                                                        xa = xa + 23
                                                                        xb = xb + 1
                                                                    End If
                                                                End If
                                                            End If
                                                            ' One character is consumed per pass, so str_hk2
                                                            ' ends empty after pos_idx.Length passes.
                                                            str_hk2 = str_hk2.Remove(0, 1)
                                                        Next
                                                        ' The overline length follows the same 16 px per
                                                        ' character estimate as gyou2: pos_idx.Length * 16 -
                                                        ' 5.
                                                        g3.DrawLine(pen1b, xx + xa - (pos_idx.Length * 16) + 10, yb + 1, xx + xa + 5, yb + 1)
                                                    Else
                                                        If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                                                            st = st.Remove(0, 1) + "   "
                                                            hkk = st.IndexOf("@")
                                                            pos_idx = Microsoft.VisualBasic.Left(st, hkk)
                                                            zen_najs = ""
                                                            For hk = 1 To pos_idx.Length + 2
                                                                zen_najs = zen_najs + " "
                                                            Next
                                                            st = st.Remove(0, hkk) + zen_najs

                                                            ' An "@" run is drawn as one string at 16 px per
                                                            ' character in fonttype1.
                                                            g3.DrawString(pos_idx, fonttype1, Brushes.Black, xx + xa + 3, yb)
                                                            xa = xa + pos_idx.Length * 16
                                                            xb = xb + pos_idx.Length
                                                        Else
                                                            If Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                                                                st = st.Remove(0, 1) + "   "
                                                                ' A missing closing "¢" makes IndexOf return -1, and
                                                                ' Left then throws.
                                                                hkk = st.IndexOf("¢")
                                                                pos_idx = Microsoft.VisualBasic.Left(st, hkk)
                                                                zen_najs = ""
                                                                For hk = 1 To pos_idx.Length + 2
                                                                    zen_najs = zen_najs + " "
                                                                Next
                                                                st = st.Remove(0, hkk) + zen_najs
                                                                g3.DrawString(pos_idx, fonttype1, Brushes.Black, xx + xa + 3, yb)

                                                                If pos_idx.Length = 2 Then
                                                                    ' The arc sizes and the 185° to 355° sweep match
                                                                    ' gyou2.
                                                                    g3.DrawArc(pen1b, xx + xa + 8, yb - 2, 24, 10, 185, 170)
                                                                Else
                                                                    g3.DrawArc(pen1b, xx + xa + 8, yb - 2, 36, 10, 185, 170)
                                                                End If

                                                                xa = xa + (pos_idx.Length * 16)
                                                                xb = xb + pos_idx.Length
                                                            Else
                                                                If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                                                                    ' The "±" is built from "+" 2 px up and "-" 8 px
                                                                    ' down in one 17 px cell.
                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + xa + 3, yb - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + xa + 3, yb + 8)
                                                                    xa = xa + 17
                                                                    xb = xb + 1
                                                                Else
                                                                    If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + xa + 3, yb)
                                                                        xa = xa + 12
                                                                        xb = xb + 1
                                                                    Else
                                                                        If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + xa + 3, yb - 12)
                                                                            xa = xa + 12
                                                                            xb = xb + 1
                                                                        Else
                                                                            If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + xa + 3, yb - 12)
                                                                                xa = xa + 12
                                                                                xb = xb + 1
                                                                            Else
                                                                                ' Fraction syntax and the failure on a missing "/"
                                                                                ' or closing "#" are the same as in gyou2.
                                                                                If Microsoft.VisualBasic.Left(st, 1) = "#" Then
                                                                                    ' The fraction is cut into numerator and denominator
                                                                                    ' with the same padding counts as gyou2.
                                                                                    st = st.Remove(0, 1) + "  "
                                                                                    hk = st.IndexOf("/")
                                                                                    tmp_tmp = Microsoft.VisualBasic.Left(st, hk)
                                                                                    st = st.Remove(0, hk + 1) + "                   　  "
                                                                                    hk = st.IndexOf("#")
                                                                                    str_hk = Microsoft.VisualBasic.Left(st, hk)
                                                                                    st = st.Remove(0, hk) + "                    　 "
                                                                                    xa = xa + 2
                                                                                    ' A numerator of "0" prints a lone "0", 15 px wide,
                                                                                    ' whatever the denominator is.
                                                                                    If tmp_tmp = "0" Then
                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + xa, yb)
                                                                                        xa = xa + 15
                                                                                        xb = xb + 1
                                                                                    Else
                                                                                        If str_hk = "1" Then
                                                                                            ' A denominator of "1" prints the numerator inline
                                                                                            ' at 15 px per character, with no bar.
                                                                                            g3.DrawString(tmp_tmp, fonttype1, Brushes.Black, xx + xa, yb)
                                                                                            xa = xa + tmp_tmp.Length * 15
                                                                                            xb = xb + tmp_tmp.ToString.Length
                                                                                        Else
                                                                                            If tmp_tmp.ToString.Length < str_hk.ToString.Length Then
                                                                                                ' For example, a one-character numerator over a
                                                                                                ' three-character denominator gives hk5 = 14.
                                                                                                hk5 = (str_hk.ToString.Length - tmp_tmp.ToString.Length) * 7
                                                                                                xai = xx + xa + 5
                                                                                                yo = 0
                                                                                                kyou = 0
                                                                                                xtyo = 0
                                                                                                hh = 0
                                                                                                tiza = 0
                                                                                                For ar3 = 0 To tmp_tmp.Length - 1
                                                                                                    If tmp_tmp.Substring(ar3, 1) = "√" Then
                                                                                                        ' The √ takes the centring shift hk5, just as the
                                                                                                        ' other numerator characters here do.
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, xai + hk5, yb - 12)
                                                                                                        kyou = xai + 15 + 5
                                                                                                        xai = xai + 15 + 2
                                                                                                        yo = 6
                                                                                                        hh = 2
                                                                                                    ElseIf tmp_tmp.Substring(ar3, 1) = "Æ" Then
                                                                                                        g3.DrawString("+", fonttype1, Brushes.Black, xai + hk5, yb - 14)
                                                                                                        g3.DrawString("-", fonttype1, Brushes.Black, xai + hk5, yb - 4)
                                                                                                        xai = xai + 14
                                                                                                    ElseIf tmp_tmp.Substring(ar3, 1) = "^" Then
                                                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xai + 4 + hk5, yb - 12)
                                                                                                        xai = xai + 10
                                                                                                    Else
                                                                                                        If tmp_tmp.Substring(ar3, 1) >= "a" And tmp_tmp.Substring(ar3, 1) <= "z" Then
                                                                                                            ' Numerator letters are drawn at yb - 15 in this
                                                                                                            ' layout, matching gyou2.
                                                                                                            g3.DrawString(tmp_tmp.Substring(ar3, 1), fonttype3, Brushes.Black, xai + hk5, yb - 12 - 5 + 2)
                                                                                                        Else
                                                                                                            g3.DrawString(tmp_tmp.Substring(ar3, 1), fonttype1, Brushes.Black, xai + hk5, yb - 12)
                                                                                                        End If
                                                                                                        xai = xai + 14
                                                                                                    End If
                                                                                                    If yo = 6 Then
                                                                                                        If tmp_tmp.Substring(ar3, 1) = "+" Or tmp_tmp.Substring(ar3, 1) = "-" Then
                                                                                                            ' After a √, each "+" or "-" records its own x + 5,
                                                                                                            ' and the last such sign wins.
                                                                                                            tiza = xai + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' Here the overline runs from kyou + hk5 to the
                                                                                                ' sign, or to 5 px past the numerator. For example,
                                                                                                ' "#√3/123#" gives hk5 = 7 and a line from X + 27 to
                                                                                                ' X + 43, where X = xx + xa + 5.
                                                                                                If yo = 6 Then g3.DrawLine(pen1b, kyou + hk5, yb - 11, If(tiza > 0, tiza, xai + 5) + hk5, yb - 11)

                                                                                                For ar3 = 0 To str_hk.Length - 1
                                                                                                    If str_hk.Substring(ar3, 1) >= "a" And str_hk.Substring(ar3, 1) <= "z" Then
                                                                                                        g3.DrawString(str_hk.Substring(ar3, 1), fonttype3, Brushes.Black, xx + xa + 5 + (15 * ar3), 23 + yb - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        ' A denominator here has only the letter and plain
                                                                                                        ' cases, so "^", "ß" and "á" are drawn as ordinary
                                                                                                        ' characters at yb + 11.
                                                                                                        g3.DrawString(str_hk.Substring(ar3, 1), fonttype1, Brushes.Black, xx + xa + 5 + (15 * ar3), 23 + yb - 12)
                                                                                                    End If
                                                                                                Next

                                                                                                ' Same bar formula as gyou2: a two-character
                                                                                                ' denominator gives a 39 px bar and a 43 px advance.
                                                                                                ii = (str_hk.ToString.Length * 13) + 5
                                                                                                ' The bar runs from +5 to +ii+13, so a
                                                                                                ' three-character denominator gives ii = 44 and a 52
                                                                                                ' px bar.
                                                                                                g3.DrawLine(pen1b, xx + xa + 5, 25 + yb - 12, xx + xa + ii + 13, 25 + yb - 12)
                                                                                                xa = xa + ii + 7 + 5
                                                                                                xb = xb + str_hk.ToString.Length + 1
                                                                                            Else
                                                                                                ' The numerator is at least as long as the
                                                                                                ' denominator, so the denominator is shifted right
                                                                                                ' by half of 14 px per extra numerator character.
                                                                                                hk5 = (tmp_tmp.ToString.Length - str_hk.ToString.Length) * 7

                                                                                                xai = xx + xa + 5
                                                                                                yo = 0
                                                                                                kyou = 0
                                                                                                xtyo = 0
                                                                                                hh = 0
                                                                                                tiza = 0
                                                                                                For ar3 = 0 To tmp_tmp.Length - 1
                                                                                                    If tmp_tmp.Substring(ar3, 1) = "√" Then
                                                                                                        ' In this layout the √ is drawn at xai with no
                                                                                                        ' shift, and the overline starts 20 px past it at
                                                                                                        ' kyou.
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, xai, yb - 12)
                                                                                                        kyou = xai + 15 + 5
                                                                                                        xai = xai + 15 + 2
                                                                                                        yo = 6
                                                                                                        hh = 2
                                                                                                    ElseIf tmp_tmp.Substring(ar3, 1) = "Æ" Then
                                                                                                        g3.DrawString("+", fonttype1, Brushes.Black, xai, yb - 14)
                                                                                                        g3.DrawString("-", fonttype1, Brushes.Black, xai, yb - 4)
                                                                                                        xai = xai + 14
                                                                                                    ElseIf tmp_tmp.Substring(ar3, 1) = "^" Then
                                                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xai + 4, yb - 12)
                                                                                                        xai = xai + 10
                                                                                                    Else
                                                                                                        If tmp_tmp.Substring(ar3, 1) >= "a" And tmp_tmp.Substring(ar3, 1) <= "z" Then
                                                                                                            ' Letters in this numerator sit at yb - 15, 2 px
                                                                                                            ' lower than the yb - 17 that gyou2 uses in the same
                                                                                                            ' layout.
                                                                                                            g3.DrawString(tmp_tmp.Substring(ar3, 1), fonttype3, Brushes.Black, xai, yb - 12 - 5 + 2)
                                                                                                        Else
                                                                                                            g3.DrawString(tmp_tmp.Substring(ar3, 1), fonttype1, Brushes.Black, xai, yb - 12)
                                                                                                        End If
                                                                                                        xai = xai + 14
                                                                                                    End If
                                                                                                    If yo = 6 Then
                                                                                                        If tmp_tmp.Substring(ar3, 1) = "+" Or tmp_tmp.Substring(ar3, 1) = "-" Then
                                                                                                            tiza = xai + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next

                                                                                                If yo = 6 Then
                                                                                                    ' The overline stops at the last recorded sign if
                                                                                                    ' there is one, or else 5 px past the numerator, as
                                                                                                    ' in gyou2.
                                                                                                    xtyo = xai + 5
                                                                                                    If xtyo > tiza And tiza > 0 Then
                                                                                                        g3.DrawLine(pen1b, kyou, yb - 11, tiza, yb - 11)
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, kyou, yb - 11, xtyo, yb - 11)
                                                                                                    End If
                                                                                                End If
                                                                                                For ar3 = 0 To str_hk.Length - 1
                                                                                                    If str_hk.Substring(ar3, 1) >= "a" And str_hk.Substring(ar3, 1) <= "z" Then
                                                                                                        ' The denominator is shifted by hk5 and, after a
                                                                                                        ' root, by 2 px more, then placed in 15 px slots.
                                                                                                        g3.DrawString(str_hk.Substring(ar3, 1), fonttype3, Brushes.Black, xx + xa + 5 + hk5 + hh + (15 * ar3), 23 + yb - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(str_hk.Substring(ar3, 1), fonttype1, Brushes.Black, xx + xa + 5 + hk5 + hh + 15 * ar3, 23 + yb - 12)
                                                                                                    End If
                                                                                                Next
                                                                                                ' Same bar formula as gyou2: a three-character
                                                                                                ' numerator without a root gives a 49 px bar and a
                                                                                                ' 54 px advance.
                                                                                                ii = tmp_tmp.ToString.Length * 14 + 5
                                                                                                ' With a root, yo = 6 widens the bar and the advance
                                                                                                ' by 6 px.
                                                                                                g3.DrawLine(pen1b, xx + xa + 5, 25 + yb - 12, xx + xa + ii + 7 + yo, 25 + yb - 12)
                                                                                                xa = xa + ii + 7 + 5 + yo - 5
                                                                                                xb = xb + tmp_tmp.ToString.Length + 1
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Else
                                                                                    ' Any other character is drawn as it is in
                                                                                    ' fonttype1, with the same Shift_JIS width rule as
                                                                                    ' gyou2.
                                                                                    g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + xa, yb)
                                                                                    ' One byte means 14 px and one unit. Two bytes mean
                                                                                    ' 28 px and two units, except "°", which takes 12
                                                                                    ' px.
                                                                                    If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                                                                        xa = xa + 14
                                                                                        xb = xb + 1
                                                                                    Else
                                                                                        If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                                                                            xa = xa + 12
                                                                                        Else
                                                                                            xa = xa + 28
                                                                                        End If
                                                                                        xb = xb + 2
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
            ' Same wrap limits and line-start punctuation rule as gyou2, with rows 40 px apart.
            If xb >= su * 2 Or xa > 27 * su Then
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" _
           Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    ' Line-start punctuation is drawn on img3 at the end of the current row before
                    ' the wrap.
                    g3.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xa, yb)
                    st = st + " "
                    st = st.Remove(0, 1)

                End If
                xr = xa
                xb = 0
                ' Only yb moves down. xa and xb start again at the row's left edge.
                yb = yb + yr
                xa = 0
            End If
            ' This drops the character just handled, or the closing marker of a token.
            st = st.Remove(0, 1)
        Next
        ' The scratch tile and its Graphics are released once, after the loop.
        tmp_g.Dispose()
        tmp_img.Dispose()
    End Sub


    ''' <summary>
    ''' Runs the same token rules as gyou2 without drawing on img; the scratch-tile drawing never
    ''' reaches the sheet. It returns the width at which the last "," was met. Any advance changed in
    ''' gyou2 must be changed here too, or the split decision in Form122_Load stops matching what is
    ''' drawn.
    ''' </summary>
    Public Function GyouItiEnd(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) As Integer
        ' xx and yy do not change the result: xx feeds only xai and yy only yb, and neither
        ' reaches xa or xxht.
        Dim xb, yb, yr, xr, yb2, xa, xai, xbp, ii, gg As Integer
        ' xxht holds the total width, over every row, at the last "," that was met. It is the
        ' function's only output.
        Dim xxht As Integer
        Dim hh, rr, hk, hk2, ar2, ar3, en2, en3, hk3, hk4, hk5 As Integer
        Dim kyou, yo, na2, xtyo, tiza As Integer
        Dim er, tmp_st As String
        Dim tmp_img As New Bitmap(50, 100)
        Dim tmp_g As Graphics = Graphics.FromImage(tmp_img)

        ' tyoss is set and cleared as in gyou2, but no width here depends on it.
        Dim tyoss As Boolean = False
        yr = 40
        yb = 12 + yy
        xa = 0
        xb = 0
        Dim xtmp As Integer
        Dim ha1, ha2 As Integer
        Dim ha3 As Integer
        ' xxa collects the widths of finished rows, so xxht = xxa + xa is measured from the start
        ' of the first row.
        Dim xxa As Integer
        Dim hkk As Integer
        Dim pos_idx, ten_ren, zen_najs As String
        Dim tmp_tmp, str_hk, str_hk2, str_sata, amari, str_s, str_najs, ts As String

        For xbp = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                tyoss = True
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                    tyoss = False
                Else
                    ' This uses the same prefix comparison as gyou2, so the same characters count
                    ' as letters in both routines.
                    If (Microsoft.VisualBasic.Left(st, 1) >= "a") And (Microsoft.VisualBasic.Left(st, xbp) < "{") Then

                        ' The 22 px and 15 px letter advances must stay equal to those in gyou2.
                        If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            xa = xa + 22
                        Else
                            xa = xa + 15
                        End If
                        xb = xb + 1
                    Else
                        ' A "," records the current width, then adds 14 px to xa and one to xb as
                        ' in gyou2. Because callers append one ",", the result is the width up to
                        ' the end of their text.
                        If Microsoft.VisualBasic.Left(st, 1) = "," Then
                            ' For example, "1+2=3," adds 14 px for each of the five characters
                            ' before the comma, so xxht = 70.
                            xxht = xxa + xa
                            ' The comma itself counts 14 px, as the plain branch of gyou2 draws
                            ' it, so any width after it is measured the same way.
                            xa = xa + 14
                            xb = xb + 1
                        Else
                            If Microsoft.VisualBasic.Left(st, 1) = "$" Then
                                ' The "$" run is cut out with the same padding as gyou2, which
                                ' keeps the loop count in step.
                                st = st.Remove(0, 1) + "   "
                                hkk = st.IndexOf("$")
                                pos_idx = Microsoft.VisualBasic.Left(st, hkk)
                                zen_najs = ""
                                For hk = 1 To pos_idx.Length + 2
                                    zen_najs = zen_najs + " "
                                Next
                                st = st.Remove(0, hkk) + zen_najs
                                ' The 32 px per character must match gyou2's "$" advance.
                                xa = xa + pos_idx.Length * 32
                                xb = xb + pos_idx.Length
                            Else
                                If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                                    xa = xa + 12
                                    xb = xb + 1
                                Else
                                    If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                        xa = xa + 12
                                        xb = xb + 1
                                    Else
                                        If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                                            xa = xa + 12
                                            xb = xb + 1
                                        Else
                                            If Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                                                xa = xa + 12
                                                xb = xb + 1
                                            Else
                                                If Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                                                    ' This bracket is drawn only into the scratch tile.
                                                    ' Only the 11 px advance matters to the result.
                                                    tmp_g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    tmp_g.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                                    xa = xa + 11
                                                    xb = xb + 1
                                                Else
                                                    If Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                                                        tmp_g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                        tmp_g.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                        xa = xa + 14 - 5 + 3
                                                        xb = xb + 1
                                                    Else
                                                        If Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                                                            tmp_g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                            tmp_g.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                            xa = xa + 11
                                                            xb = xb + 1
                                                        Else
                                                            If Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                                                                tmp_g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                                tmp_g.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                                xa = xa + 14 - 5 + 3
                                                                xb = xb + 1
                                                            Else
                                                                If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                                                                    st = st.Remove(0, 1) + "   "
                                                                    hkk = st.IndexOf("&")
                                                                    pos_idx = Microsoft.VisualBasic.Left(st, hkk)
                                                                    zen_najs = ""
                                                                    For hk = 1 To pos_idx.Length + 2
                                                                        zen_najs = zen_najs + " "
                                                                    Next
                                                                    st = st.Remove(0, hkk) + zen_najs
                                                                    ' The 19 px for the √ is added first, then each
                                                                    ' character inside the root adds its own width
                                                                    ' below.
                                                                    xa = xa + 19
                                                                    xb = xb + 1
                                                                    str_hk2 = pos_idx
                                                                    For hk = 1 To pos_idx.Length
                                                                        ' The width rules inside the root match gyou2: 18 px
                                                                        ' for letters, 10 px for "^", 15 px for the
                                                                        ' quote-to-digit range and 23 px for anything else.
                                                                        If Microsoft.VisualBasic.Left(str_hk2, 1) >= "a" And Microsoft.VisualBasic.Left(str_hk2, xbp) < "{" Then
                                                                            If Microsoft.VisualBasic.Left(str_hk2, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                                                                                xa = xa + 18
                                                                            Else
                                                                                xa = xa + 18
                                                                            End If
                                                                            xb = xb + 1
                                                                        Else
                                                                            If Microsoft.VisualBasic.Left(str_hk2, 1) = "^" Then
                                                                                xa = xa + 10
                                                                                xb = xb + 1
                                                                            Else
                                                                                If (Microsoft.VisualBasic.Left(str_hk2, 1) >= "'") And (Microsoft.VisualBasic.Left(str_hk2, 1) < ":") Then
                                                                                    xa = xa + 15
                                                                                    xb = xb + 1
                                                                                Else
                                                                                    xa = xa + 23
                                                                                    xb = xb + 1
                                                                                End If
                                                                            End If
                                                                        End If
                                                                        str_hk2 = str_hk2.Remove(0, 1)
                                                                    Next
                                                                Else
                                                                    If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                                                                        st = st.Remove(0, 1) + "   "
                                                                        hkk = st.IndexOf("@")
                                                                        pos_idx = Microsoft.VisualBasic.Left(st, hkk)
                                                                        zen_najs = ""
                                                                        For hk = 1 To pos_idx.Length + 2
                                                                            zen_najs = zen_najs + " "
                                                                        Next
                                                                        st = st.Remove(0, hkk) + zen_najs
                                                                        ' An "@" run is 16 px per character, as in gyou2.
                                                                        xa = xa + pos_idx.Length * 16
                                                                        xb = xb + pos_idx.Length
                                                                    Else
                                                                        If Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                                                                            st = st.Remove(0, 1) + "   "
                                                                            hkk = st.IndexOf("¢")
                                                                            pos_idx = Microsoft.VisualBasic.Left(st, hkk)
                                                                            zen_najs = ""
                                                                            For hk = 1 To pos_idx.Length + 2
                                                                                zen_najs = zen_najs + " "
                                                                            Next
                                                                            st = st.Remove(0, hkk) + zen_najs
                                                                            If pos_idx.Length = 2 Then
                                                                            Else
                                                                            End If

                                                                            ' The arc adds no width, so a "¢" run is 16 px per
                                                                            ' character.
                                                                            xa = xa + (pos_idx.Length * 16)
                                                                            xb = xb + pos_idx.Length
                                                                        Else
                                                                            If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                                                                                ' The "±" cell takes 17 px, as in gyou2.
                                                                                xa = xa + 17
                                                                                xb = xb + 1
                                                                            Else
                                                                                If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                                                                    xa = xa + 12
                                                                                    xb = xb + 1
                                                                                Else
                                                                                    If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                                                                                        xa = xa + 12
                                                                                        xb = xb + 1
                                                                                    Else
                                                                                        If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                                                                            xa = xa + 12
                                                                                            xb = xb + 1
                                                                                        Else
                                                                                            ' These widths must match gyou2's fraction branch.
                                                                                            ' For example, "#1/12#" is 2 + 43 = 45 px wide in
                                                                                            ' both.
                                                                                            If Microsoft.VisualBasic.Left(st, 1) = "#" Then
                                                                                                ' Here pos_idx takes the numerator and ten_ren the
                                                                                                ' denominator, where gyou2 uses tmp_tmp and str_hk.
                                                                                                st = st.Remove(0, 1) + "  "
                                                                                                hkk = st.IndexOf("/")
                                                                                                pos_idx = Microsoft.VisualBasic.Left(st, hkk)
                                                                                                st = st.Remove(0, hkk + 1) + "                   　  "
                                                                                                hkk = st.IndexOf("#")
                                                                                                ten_ren = Microsoft.VisualBasic.Left(st, hkk)
                                                                                                st = st.Remove(0, hkk) + "                    　 "
                                                                                                xa = xa + 2
                                                                                                ' A zero numerator takes 2 + 15 = 17 px, as in
                                                                                                ' gyou2.
                                                                                                If pos_idx = "0" Then
                                                                                                    xa = xa + 15
                                                                                                    xb = xb + 1
                                                                                                Else
                                                                                                    If ten_ren = "1" Then
                                                                                                        ' A denominator of "1" takes 15 px per numerator
                                                                                                        ' character, as in gyou2.
                                                                                                        xa = xa + pos_idx.Length * 15
                                                                                                        xb = xb + pos_idx.ToString.Length
                                                                                                    Else
                                                                                                        If pos_idx.ToString.Length < ten_ren.ToString.Length Then
                                                                                                            ' The centring shift is computed as in gyou2, but no
                                                                                                            ' width depends on it here.
                                                                                                            hk5 = (ten_ren.ToString.Length - pos_idx.ToString.Length) * 7
                                                                                                            xai = xx + xa + 5
                                                                                                            yo = 0
                                                                                                            kyou = 0
                                                                                                            xtyo = 0
                                                                                                            hh = 0
                                                                                                            tiza = 0
                                                                                                            For ar3 = 0 To pos_idx.Length - 1
                                                                                                                If pos_idx.Substring(ar3, 1) = "√" Then
                                                                                                                    kyou = xai + 15 + 5
                                                                                                                    xai = xai + 15 + 2
                                                                                                                    yo = 6
                                                                                                                    hh = 2
                                                                                                                    xtmp = xai
                                                                                                                    na2 = pos_idx.Length - pos_idx.IndexOf("√")
                                                                                                                ElseIf pos_idx.Substring(ar3, 1) = "Æ" Then
                                                                                                                    xai = xai + 14
                                                                                                                ElseIf pos_idx.Substring(ar3, 1) = "^" Then
                                                                                                                    xai = xai + 10
                                                                                                                Else
                                                                                                                    If pos_idx.Substring(ar3, 1) >= "a" And pos_idx.Substring(ar3, 1) <= "z" Then
                                                                                                                    End If
                                                                                                                    xai = xai + 14
                                                                                                                End If
                                                                                                                If yo = 6 Then
                                                                                                                    If pos_idx.Substring(ar3, 1) = "+" Or pos_idx.Substring(ar3, 1) = "-" Then
                                                                                                                        tiza = xai + 5 - 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next
                                                                                                            If pos_idx.IndexOf("√") > 0 Then
                                                                                                            End If
                                                                                                            For ar3 = 0 To ten_ren.Length - 1
                                                                                                                If ten_ren.Substring(ar3, 1) >= "a" And ten_ren.Substring(ar3, 1) <= "z" Then
                                                                                                                ElseIf ten_ren.Substring(ar3, 1) = "^" Then
                                                                                                                Else
                                                                                                                    If ten_ren.Substring(ar3, 1) = "ß" Then
                                                                                                                        tyoss = True
                                                                                                                    Else
                                                                                                                        If ten_ren.Substring(ar3, 1) = "á" Then
                                                                                                                            tyoss = True
                                                                                                                        Else
                                                                                                                            If tyoss = False Then
                                                                                                                            Else
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next
                                                                                                            ' For example, "#1/12#" gives ii = 31 and an advance
                                                                                                            ' of 43 px, the same as gyou2.
                                                                                                            ii = (ten_ren.ToString.Length * 13) + 5
                                                                                                            xa = xa + ii + 7 + 5
                                                                                                            xb = xb + ten_ren.ToString.Length + 1
                                                                                                        Else
                                                                                                            ' For the numerator-longer layout, only ii, yo and
                                                                                                            ' the numerator length decide the width.
                                                                                                            hk5 = (pos_idx.ToString.Length - ten_ren.ToString.Length) * 7
                                                                                                            xai = xx + xa + 5
                                                                                                            yo = 0
                                                                                                            kyou = 0
                                                                                                            xtyo = 0
                                                                                                            hh = 0
                                                                                                            tiza = 0
                                                                                                            For ar3 = 0 To pos_idx.Length - 1
                                                                                                                If pos_idx.Substring(ar3, 1) = "√" Then
                                                                                                                    kyou = xai + 15 + 5
                                                                                                                    xai = xai + 15 + 2
                                                                                                                    ' A root in the numerator sets yo = 6, which adds 6
                                                                                                                    ' px to the advance below.
                                                                                                                    yo = 6
                                                                                                                    hh = 2
                                                                                                                ElseIf pos_idx.Substring(ar3, 1) = "Æ" Then
                                                                                                                    xai = xai + 14
                                                                                                                ElseIf pos_idx.Substring(ar3, 1) = "^" Then
                                                                                                                    xai = xai + 10
                                                                                                                Else
                                                                                                                    If pos_idx.Substring(ar3, 1) >= "a" And pos_idx.Substring(ar3, 1) <= "z" Then
                                                                                                                    End If
                                                                                                                    xai = xai + 14
                                                                                                                End If
                                                                                                                If yo = 6 Then
                                                                                                                    If pos_idx.Substring(ar3, 1) = "+" Or pos_idx.Substring(ar3, 1) = "-" Then
                                                                                                                        tiza = xai + 5 - 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next
                                                                                                            If yo = 6 Then
                                                                                                                xtyo = xai + 5
                                                                                                                If xtyo > tiza And tiza > 0 Then
                                                                                                                Else
                                                                                                                End If
                                                                                                            End If
                                                                                                            For ar3 = 0 To ten_ren.Length - 1
                                                                                                                If ten_ren.Substring(ar3, 1) >= "a" And ten_ren.Substring(ar3, 1) <= "z" Then
                                                                                                                ElseIf ten_ren.Substring(ar3, 1) = "^" Then
                                                                                                                Else
                                                                                                                    If ten_ren.Substring(ar3, 1) = "ß" Then
                                                                                                                        tyoss = True
                                                                                                                    Else
                                                                                                                        If ten_ren.Substring(ar3, 1) = "á" Then
                                                                                                                            tyoss = True
                                                                                                                        Else
                                                                                                                            If tyoss = False Then
                                                                                                                            Else
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next
                                                                                                            ' For example, "#123/4#" gives ii = 47 and an
                                                                                                            ' advance of 2 + 54 = 56 px.
                                                                                                            ii = pos_idx.ToString.Length * 14 + 5
                                                                                                            ' The advance is ii + 7 + yo, matching gyou2's ii +
                                                                                                            ' 7 + 5 + yo - 5.
                                                                                                            xa = xa + ii + 7 + 5 + yo - 5
                                                                                                            xb = xb + pos_idx.ToString.Length + 1
                                                                                                        End If
                                                                                                    End If
                                                                                                End If
                                                                                            Else
                                                                                                ' Same Shift_JIS width rule as gyou2: 14 px for one
                                                                                                ' byte, 28 px for two, and 12 px for "°".
                                                                                                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                                                                                    xa = xa + 14
                                                                                                    xb = xb + 1
                                                                                                Else
                                                                                                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                                                                                        xa = xa + 12
                                                                                                    Else
                                                                                                        xa = xa + 28
                                                                                                    End If
                                                                                                    xb = xb + 2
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

            ' The limits here are the caller's su. Form122_Load passes 35 (70 units or 945 px),
            ' wider than the 30 it draws with. If a wrap still happens, xa restarts at 0 and xxa
            ' keeps the widths of the earlier rows, so the result covers every row.
            If xb >= su * 2 Or xa > 27 * su Then
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" _
        Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then

                    ' Punctuation at a line start is consumed together with the current character,
                    ' as in gyou2, but here nothing is drawn.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                xr = xa
                ' For example, with su = 35 a row that wraps at xa = 950 leaves xxa = 950, so a
                ' "," found 100 px into the next row gives 1050.
                xxa = xxa + xa
                xb = 0
                yb = yb + yr
                ' xa restarts at 0 for the next row, while xxa keeps the running total.
                xa = 0
            End If
            st = st.Remove(0, 1)
        Next
        ' The scratch tile is released once, after the loop.
        tmp_g.Dispose()
        tmp_img.Dispose()
        ' If st holds no ",", xxht is never set and 0 is returned.
        Return xxht   '最後の「,」の手前までの幅
    End Function


    ''' <summary>
    ''' The sheet is built once, when the form loads. Later changes to Form121's data do not reach
    ''' the image unless the form is loaded again.
    ''' </summary>
    Private Sub Form122_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' RadioButton1 on Form121 chooses the bold font set. The fonttype fields are Nothing until
        ' this runs, so gyou2, gyou23 and GyouItiEnd cannot be used before Load.
        If Form121.RadioButton1.Checked = True Then
            ' Form121 is reached through its VB default instance, so the choice read is the one on
            ' that form when this form loads.
            fonttype1 = fntb
            fonttype2 = fnttb
            fonttype3 = fntccb
            fonttype4 = fntTaitol2

        Else
            ' The regular set is the default whenever RadioButton1 is not checked.
            fonttype1 = fnt
            fonttype2 = fntt
            fonttype3 = fntcc
            fonttype4 = fntTaitol1

        End If

        ' tmp_s, tmp_k and zts hold the three parts of a problem 5 or 8.
        Dim tmp_s, tmp_k, zts As String
        ' xxx is never assigned here, so it stays 0 and adds nothing to the rule length.
        Dim xxx, xxxx, iti_num As Integer
        ' Entries 0 to 81 are copied, which fits the 121-entry arrays. Drawing starts at problem
        ' 1.
        For xxk As Integer = 0 To 81

            ' Form121's arrays must have at least 82 entries, or this loop throws
            ' IndexOutOfRangeException.
            mondai(xxk) = Form121.mondai(xxk)
            moniti(xxk) = Form121.moniti(xxk)
            monstkota0(xxk) = Form121.monstkota0(xxk)
            monstkota1(xxk) = Form121.monstkota1(xxk)
            monstkota2(xxk) = Form121.monstkota2(xxk)
            monkotas(xxk) = Form121.monkotas(xxk)
        Next

        ' A new Bitmap starts fully transparent. The white fill gives the printout and the
        ' clipboard copy a white background.
        g.FillRectangle(Brushes.White, 0, 0, 1310, 1940)

        ' iti_num adds 50 px for every problem in this column that used two rows, so the problems
        ' below move down.
        iti_num = 0
        ' Problems 1 to 29 form the first column at x 0. Without any split, problem jj starts at y
        ' = 50 * (jj - 1), so problem 29 is at 1400.
        For jj As Integer = 1 To 29
            ' One-digit numbers get a leading space so that "5. " lines up with "15. ".
            If jj.ToString.Length = 1 Then
                ' Problems 5 and 8 use a three-part layout. mondai must hold two "\" separators;
                ' with fewer, IndexOf gives -1 and Substring throws an
                ' ArgumentOutOfRangeException.
                If jj = 5 Or jj = 8 Then
                    ' The number is drawn separately at x 0 with su 30, and the three parts follow
                    ' at x 50 and x 90.
                    gyou2(0, 50 * (jj - 1) + iti_num, " " + jj.ToString + ". ", 30)
                    tmp_s = ""
                    tmp_k = ""
                    zts = ""
                    Dim ze As String = mondai(jj)
                    ' The text before the first "\" goes on the top row, the middle part between
                    ' the rows at x 50, and the last part on the second row.
                    xxxx = ze.IndexOf("\")
                    ' For example, "a\b\c" gives tmp_s = "a", tmp_k = "b" and zts = "c". A third
                    ' "\" would be kept inside zts.
                    tmp_s = ze.Substring(0, xxxx)
                    ze = ze.Substring(xxxx + 1)
                    xxxx = ze.IndexOf("\")
                    tmp_k = ze.Substring(0, xxxx)
                    zts = ze.Substring(xxxx + 1)
                    ' tmp_k is placed 30 px down at x 50 so it sits between the two rows drawn at
                    ' x 90.
                    gyou2(50, 50 * (jj - 1) + iti_num + 30, tmp_k, 15)
                    ' With su = 15 these rows wrap at 30 units or past 405 px, so each part fits
                    ' in the space left of the next column.
                    gyou2(90, 50 * (jj - 1) + iti_num, tmp_s, 15)
                    gyou2(90, 50 * (jj - 1) + iti_num + 30, zts, 15)

                    ' The rule is drawn 72 px below the block's top, under the two rows. With xxx
                    ' at 0 it runs from x 50 to 260.
                    g.DrawLine(pen1b, 50, (50 * (jj - 1)) + iti_num + 72, 50 + 200 * 1 + 10 + xxx, (50 * (jj - 1)) + iti_num + 72)
                    ' The answer goes 60 px down under the rule, which makes the block 100 px
                    ' tall, hence the extra 50 in iti_num.
                    gyou2(90, 50 * (jj - 1) + iti_num + 60, monkotas(jj), 15)
                    ' Together with the answer drawn 60 px down, this makes the next problem start
                    ' 100 px below this one.
                    iti_num = iti_num + 50

                Else
                    ' The full "problem=answer" is measured with a trailing ",", which GyouItiEnd
                    ' treats as the end mark. Anything wider than 350 px is split: the problem
                    ' goes on one row and "   =answer" on the next.
                    If GyouItiEnd(0, 0, mondai(jj) + "=" + monkotas(jj) + ",", 35) > 350 Then

                        ' The measured string leaves out the " n. " prefix, which is four 14 px
                        ' characters (56 px). The 350 px test therefore applies to the problem and
                        ' the answer alone.
                        gyou2(0, 50 * (jj - 1) + iti_num, " " + jj.ToString + ". " + mondai(jj), 30)
                        ' "   =" is also four one-byte characters (56 px), so the answer on the
                        ' second row lines up under the problem text.
                        gyou2(0, 50 * (jj - 1) + iti_num + 50, "   =" + monkotas(jj), 30)
                        ' Each split problem pushes every later problem in this column 50 px down.
                        iti_num = iti_num + 50
                    Else
                        ' Kept whole, the drawn row is at most 56 + 350 = 406 px, which stays left
                        ' of the second column at x 435.
                        gyou2(0, 50 * (jj - 1) + iti_num, " " + jj.ToString + ". " + mondai(jj) + "=" + monkotas(jj), 30)
                    End If

                End If
            Else
                ' Numbers 10 to 29 have no leading space because "10. " already takes four
                ' characters, the same 56 px as " 5. ".
                If GyouItiEnd(0, 0, mondai(jj) + "=" + monkotas(jj) + ",", 35) > 350 Then
                    gyou2(0, 50 * (jj - 1) + iti_num, jj.ToString + ". " + mondai(jj), 30)
                    gyou2(0, 50 * (jj - 1) + iti_num + 50, "   =" + monkotas(jj), 30)
                    iti_num = iti_num + 50
                Else
                    gyou2(0, 50 * (jj - 1) + iti_num, jj.ToString + ". " + mondai(jj) + "=" + monkotas(jj), 30)
                End If
            End If
        Next


        ' Each column restarts the vertical offset, because it runs from the top of the sheet.
        iti_num = 0
        ' The second column holds problems 30 to 59 at x 435 and restarts the vertical offset.
        ' Thirty rows take 1500 of the 1940 px, which leaves room for about eight split problems
        ' before text falls below the bitmap and is cut off.
        For jj As Integer = 30 To 59
            ' Problems 30 to 59 use the same 350 px split test, measured with su = 35.
            If GyouItiEnd(0, 0, mondai(jj) + "=" + monkotas(jj) + ",", 35) > 350 Then
                ' 450 - 15 puts the column at x 435, 29 px right of the widest row that the first
                ' column keeps whole.
                gyou2(450 - 15, 50 * (jj - 30) + iti_num, jj.ToString + ". " + mondai(jj), 30)
                gyou2(450 - 15, 50 * (jj - 30) + iti_num + 50, "   =" + monkotas(jj), 30)
                iti_num = iti_num + 50
            Else
                gyou2(450 - 15, 50 * (jj - 30) + iti_num, jj.ToString + ". " + mondai(jj) + "=" + monkotas(jj), 30)
            End If
        Next

        ' The third column also starts from the top, with no carried offset.
        iti_num = 0

        ' The third column holds problems 60 to 81 at x 870. Every number here has two digits, so
        ' each one gets a leading space.
        For jj As Integer = 60 To 81
            If jj.ToString.Length = 2 Then
                If GyouItiEnd(0, 0, mondai(jj) + "=" + monkotas(jj) + ",", 35) > 350 Then

                    ' At x 870 a whole row of at most 406 px ends by x 1276, within the 1300 px
                    ' sheet.
                    gyou2(870, 50 * (jj - 60) + iti_num, " " + jj.ToString + ". " + mondai(jj), 30)
                    gyou2(870, 50 * (jj - 60) + iti_num + 50, "   =" + monkotas(jj), 30)
                    ' Split problems push the later problems in this column down by 50 px, as in
                    ' the other columns.
                    iti_num = iti_num + 50
                Else

                    gyou2(870, 50 * (jj - 60) + iti_num, " " + jj.ToString + ". " + mondai(jj) + "=" + monkotas(jj), 30)
                End If
            Else
                gyou2(870, 50 * (jj - 60), jj.ToString + ". " + mondai(jj) + "=" + monkotas(jj), 30)
            End If
        Next
        ' The print and clipboard handlers read PictureBox1.Image, and it is set only here.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Passing True to SetDataObject keeps the image on the clipboard after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' A Yes/No box asks whether to copy the sheet to the clipboard before anything is copied.
        Dim ret As DialogResult = MessageBox.Show( _
         "クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
        ' Only Yes copies. No closes the box and leaves the clipboard as it was.
        If ret = System.Windows.Forms.DialogResult.Yes Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    ' The sheet goes onto the clipboard as an image at its full 1300x1940 pixel
                    ' size, not at the scaled print size.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            ' After Yes, a second box reports that the copy was made.
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
