Imports System.Drawing.Printing
''' <summary>
''' The form builds one answer sheet as a single bitmap and offers it three ways. Form125_Load
''' copies problem and answer strings from Form121, lays out 50 entries through gyou2 into img, and
''' puts img in PictureBox1. Button1 prints PictureBox1.Image scaled onto one page, and clicking the
''' picture copies the same image to the clipboard. gyou23 and GyouItiEnd follow gyou2's markup and
''' width rules: gyou23 draws into img3, and GyouItiEnd only measures.
''' </summary>
Public Class Form125
    Dim memoryImage As Bitmap
    ''' <summary>
    ''' canvas is 1310 by 1940 pixels, 10 pixels wider than img. gc is a Graphics over it, created
    ''' once when the form object is constructed, before Load or any other handler runs.
    ''' </summary>
    Public canvas As New Bitmap(655 * 2, 970 * 2)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the answer sheet, 1300 by 1940 pixels. gyou2 and gkakko draw into it through g, and
    ''' Form125_Load hands it to PictureBox1. Each Graphics here is created once and kept for the
    ''' form's lifetime, writing straight into its bitmap.
    ''' </summary>
    Dim img As New Bitmap(650 * 2, 970 * 2)
    Dim g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' img2 is 600 by 600 pixels, and g2 draws into it. Like every field initializer here, both are
    ''' created when the form object is built, so they exist before Form125_Load runs.
    ''' </summary>
    Dim img2 As New Bitmap(300 * 2, 300 * 2)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3, 300 by 600 pixels, is the target of g3, which gyou23 and kakko use.
    ''' </summary>
    Dim img3 As New Bitmap(150 * 2, 300 * 2)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(300 * 2, 300 * 2)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Each Font field is built once with the form, and its size is in points, the Font
    ''' constructor's default unit. The pixel height therefore depends on the resolution of the
    ''' Graphics that draws it. Form125_Load copies four of them into the fonttype fields. fnti,
    ''' fntc, fnt, fntt and fntcc are also named directly by the drawing routines, and text drawn
    ''' with those ignores the bold choice.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)

    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    ''' <summary>
    ''' fntb is the bold twin of fnt. Form125_Load assigns one of the two to fonttype1, which draws
    ''' ordinary characters, brackets, @ and ¢ runs, and the digits of fractions.
    ''' </summary>
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fntc is used only by kakko and gkakko, for their brace glyph. At 26 points it is larger than
    ''' the 20-point text fonts, and its glyph is then stretched to whatever height the caller
    ''' passes.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' fntcc and fntccb are the 22-point italic letter faces, regular and bold. One of them becomes
    ''' fonttype3, which the layout routines use for single letters a to z, both on the line and
    ''' inside fractions.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' fntt, at 12 points, and its bold twin fnttb supply fonttype2, the small digit face for the
    ''' ^, Ò, Ó, ~ and ¡ tokens. The ^ inside a root names fntt directly, so that small 2 never
    ''' turns bold.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b is black and one unit wide, and it draws every fraction bar, root overline and ¢ arc
    ''' in gyou2 and gyou23. The pens are created with the form and kept for its lifetime, like the
    ''' fonts.
    ''' </summary>
    Private pen1b As New Pen(Color.Black, 1)
    Private pen2b As New Pen(Color.Black, 2)
    Private pen3b As New Pen(Color.Black, 3)
    Private pen4b As New Pen(Color.Black, 4)
    Private hpen As New Pen(Color.Black, 1)
    Private npen As New Pen(Color.Black, 1)
    Private pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random

    ''' <summary>
    ''' These arrays run from 0 to 120 and are filled from Form121 on Load. The sheet uses mondai
    ''' and monkotas 1 to 23 and 31 to 57.
    ''' </summary>
    Public moniti(120) As Integer
    Public monkotas(120), mondai(120) As String
    Public monstkota0(120), monstkota1(120), monstkota2(120) As String

    ''' <summary>
    ''' fonttype1 to fonttype4 are picked in Form125_Load from the bold or regular set, and stay
    ''' Nothing until then. fonttype1 is for ordinary text, fonttype2 for small digits and fonttype3
    ''' for letters.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Byte length in Shift_JIS: 1 for a half-width character, 2 for a full-width one. The layout
    ''' code compares it with String.Length to tell a character's width. Example: "a" gives 1 and
    ''' "あ" gives 2. A Nothing argument throws.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' The encoding is looked up on each call. A character that Shift_JIS cannot encode goes
        ' through the encoder's default replacement fallback, which writes a single '?', so it
        ' counts as 1 byte. The layout routines then give it the half-width 14 pixels and one
        ' unit.
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is longer. Example:
    ''' sRight("abcde", 2) is "de" and sRight("ab", 5) is "ab". A negative iLength makes Substring
    ''' throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String,
    ByVal iLength As Integer) As String

        ' A Nothing stTarget throws at stTarget.Length before either branch. When iLength equals
        ' the length, Substring starts at 0 and returns the whole string. When iLength is 0,
        ' Substring starts at the end and returns an empty string.
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is longer. Example:
    ''' sLeft("abcde", 2) is "ab". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' As in sRight, a Nothing stTarget throws on .Length. iLength = 0 returns an empty string,
        ' and an iLength equal to the length returns the whole string through Substring rather
        ' than through the Else branch.
        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If
    End Function
    ''' <summary>
    ''' Prints the sheet on one page. The print dialog opens first and page setup second. Cancelling
    ''' either one prints nothing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New Drawing.Printing.PrintDocument
        ' Each click builds a fresh PrintDocument, so the handler is attached exactly once to the
        ' document that prints.
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        ' The print dialog writes the chosen printer into pd.PrinterSettings, and page setup,
        ' which is bound to the same pd, edits pd's default page settings. Whatever the user picks
        ' in either dialog therefore reaches pd_PrintPage through e.MarginBounds and the printer
        ' used by Print.
        Dim PrintDial As New PrintDialog
        PrintDial.Document = pd
        Dim PrintSetup As New PageSetupDialog
        PrintSetup.Document = pd
        ' Margins are in hundredths of an inch, so 150 gives 1.5 inches on every side. Document
        ' was assigned just above, so these values land on the document's default page settings
        ' before either dialog opens, and page setup starts from them.
        PrintSetup.PageSettings.Margins.Top = 150
        PrintSetup.PageSettings.Margins.Bottom = 150
        PrintSetup.PageSettings.Margins.Right = 150
        PrintSetup.PageSettings.Margins.Left = 150
        ' Page setup opens only after OK in the print dialog. The paper choices it offers
        ' therefore come from the printer just stored in pd.PrinterSettings, and any margins the
        ' user types there replace the 150 set above.
        If PrintDial.ShowDialog = DialogResult.OK Then
            If PrintSetup.ShowDialog = DialogResult.OK Then
                ' Print is synchronous: it raises PrintPage on pd for each page and returns after
                ' the job is handed to the printer. Because pd_PrintPage sets HasMorePages to
                ' False, the handler runs exactly once per job.
                pd.Print()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws the whole sheet on a single page. PictureBox1.Image must already hold the sheet;
    ''' Form125_Load sets it.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As Drawing.Printing.PrintPageEventArgs)
        ' MarginBounds is the printable page minus the margins, in the hundredths of an inch that
        ' e.Graphics uses by default. The sheet's pixel counts are only compared as ratios against
        ' it, and DrawImage then stretches the image to whatever rectangle results, so the pixel
        ' size never has to be converted.
        Dim rec As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' Taking the smaller ratio keeps the proportions and fits both dimensions. With the 527 by
        ' 869 area of A4, 527 / 1300 is about 0.405 and 869 / 1940 about 0.448. scale is therefore
        ' 0.405, the width becomes 527, and the height about 786.
        Dim scale As Double = Math.Min(rec.Width / pimg.Width, rec.Height / pimg.Height)
        ' CInt rounds to the nearest integer with ties to even, so each side can differ from the
        ' exact product by half a unit. X and Y stay at the top-left margin corner, so leftover
        ' space falls below or to the right of the image instead of being split evenly.
        rec = New Rectangle(rec.X, rec.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        ' rec is cut to the 1300 by 1940 proportions before DrawImage fills it. Example: A4 with
        ' 1.5-inch margins leaves about 527 by 869 hundredths of an inch. That is a width to height
        ' ratio of 0.61 against the sheet's 0.67, so the print fills the width.
        e.Graphics.DrawImage(PictureBox1.Image, rec)
        ' False ends the job after this page, so anything that does not fit the margins is scaled,
        ' never split.
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a { scaled to height bai into img3, with its top-left at (xx - 10, yy - 13). The 30 by
    ''' 60 glyph bitmap is stretched, so bai = 120 makes it twice as tall. The white fill makes the
    ''' whole 30 by bai block opaque, covering whatever was already drawn under it.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        ' kakko makes and frees its own 30 by 60 scratch bitmap on every call, so one call's glyph
        ' cannot leak into the next. The white fill comes before the glyph, so the brace sits on
        ' white instead of on the new bitmap's transparent background.
        Dim img22 = New Bitmap(30, 60)
        Dim g22 = Graphics.FromImage(img22)
        g22.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g22.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Only the height is stretched, so bai = 60 keeps the glyph at its drawn size and bai = 30
        ' squeezes it to half height. For kakko(100, 200, 60), the block covers x from 90 to 120
        ' and y from 187 to 247 in img3.
        g3.DrawImage(img22, xx - 10, yy - 13, 30, bai)
        ' Disposing the Graphics before its bitmap frees the GDI+ resources straight away.
        ' Otherwise they would wait for finalization on every brace drawn.
        g22.Dispose()
        img22.Dispose()
    End Sub

    ''' <summary>
    ''' Same as kakko, but drawn onto the sheet img through g.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        ' Only the target differs from kakko. Because g writes into img, a brace near the corner
        ' can be clipped: gkakko(0, 0, 120) places the block at (-10, -13), so its top 13 rows and
        ' left 10 columns fall outside the sheet.
        Dim img22 = New Bitmap(30, 60)
        Dim g22 = Graphics.FromImage(img22)
        g22.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g22.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img22, xx - 10, yy - 13, 30, bai)
        g22.Dispose()
        img22.Dispose()
    End Sub
    ''' <summary>
    ''' gyou2 draws st onto the sheet img starting at (xx, yy), reading it as a small markup. On
    ''' each pass it looks at the first character of st, draws that character or the token it opens,
    ''' adds to iti and kosuu, and then drops it. It wraps at su * 2 units or 27 * su pixels.
    ''' Nothing is returned. GyouItiEnd repeats the same width rules without drawing, and gyou23
    ''' repeats them while drawing into img3.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        ' This 50 by 100 scratch bitmap is created once per call and reused by every bracket
        ' token. Each use fills it white before drawing the glyph, so an earlier bracket's glyph
        ' never shows under a later one.
        Dim img22 = New Bitmap(50, 100)
        Dim g22 = Graphics.FromImage(img22)
        Dim jnhj As Boolean = False
        ' gyoku is the whole line step. Changing it moves every continuation line, but the first
        ' line of each call stays where the caller put it.
        Dim gyoku As Integer = 40
        ' Everything is shifted 12 pixels down because raised digits, numerators and bracket tops
        ' are drawn at yy - 12. After the shift they land on the caller's yy instead of above it.
        yy = yy + 12
        ' iti is the pen position in pixels from xx on the current line, and kosuu is the width in
        ' half-width units, with a full-width character counting 2. Both go back to 0 on a line
        ' break, so they only ever describe the current line.
        Dim iti As Integer = 0
        Dim kosuu As Integer = 0
        ' bx and kb are set only in the numerator root branch, and they are read only by the
        ' overline of the same fraction, after that fraction's numerator walk has set them. Values
        ' from an earlier fraction therefore never reach a later one. When a numerator holds two
        ' root signs, the second one overwrites bx.
        Dim bx As Integer
        Dim kb As Integer
        ' The bound st.Length is read once, when the loop starts. Each pass removes the first
        ' character of st at the bottom of the loop. The paired-marker tokens below remove several
        ' characters in one pass and append spaces, so st never runs out before the fixed number
        ' of passes does. Those spaces are then walked like any other character: they add 14
        ' pixels and one unit each, and they can cause a line break.
        For i = 1 To st.Length
            ' Þ and Ý draw nothing; they only switch jnhj, which moves plain denominator
            ' characters of later fractions 4 pixels lower. The setting lasts across any number of
            ' tokens, until the next Ý or the end of this call.
            If Strings.Left(st, 1) = "Þ" Then
                jnhj = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    jnhj = False
                Else
                    ' Letters are drawn in fonttype3, 4 pixels above the line's drawing row (yy -
                    ' 6 + 2). m and w take 22 pixels, every other letter 15.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + iti, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            iti = iti + 22
                        Else
                            iti = iti + 15
                        End If
                        ' Every letter counts one unit toward the su * 2 limit, whatever its pixel
                        ' width. The 22-pixel m and w therefore bring the pixel limit closer
                        ' faster than the unit limit.
                        kosuu = kosuu + 1
                    Else
                        ' $text$ draws the whole run in one call in the italic fnti and advances
                        ' 32 pixels per character, twice the 16 used by @text@. A missing closing
                        ' $ leaves le at -1, and the Remove below then throws. Every opening
                        ' marker therefore needs its partner later in the same string.
                        If Strings.Left(st, 1) = "$" Then
                            ' Dropping the opening marker and appending three spaces lets IndexOf
                            ' find the closing one. After the next Remove, st starts at the
                            ' closing marker, which the Remove at the bottom of the loop takes
                            ' away.
                            st = st.Remove(0, 1) & "   "
                            Dim le As Integer = st.IndexOf("$")
                            Dim box As String
                            ' When the closing marker comes straight after the opening one, le is
                            ' 0 and box is empty. For $$, two spaces are appended, nothing visible
                            ' is drawn, and iti and kosuu do not move.
                            box = Strings.Left(st, le)
                            Dim box03 As String = ""
                            ' box.Length + 2 spaces replace the box.Length characters removed
                            ' next. Example: $ab$ loses 4 characters in this pass and gains 3 + 4
                            ' = 7 spaces, while using a single pass of the loop.
                            For j = 1 To box.Length + 2
                                box03 &= " "
                            Next
                            st = st.Remove(0, le) & box03
                            ' The box reaches DrawString as one string, so its glyphs keep fnti's
                            ' own spacing. The 32-pixel advance per character is fixed and does
                            ' not measure them, so the room left after the run need not match the
                            ' space the glyphs cover.
                            g.DrawString(box, fnti, Brushes.Black, xx + iti + 3, yy)
                            iti = iti + box.Length * 32
                            kosuu = kosuu + box.Length
                        Else
                            ' Ò and Ó draw a small 2 or 3 in fonttype2, raised 12 pixels above the
                            ' line, in a 12-pixel slot.
                            If Strings.Left(st, 1) = "Ò" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + iti + 3, yy - 12)
                                iti = iti + 12
                                kosuu = kosuu + 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + iti + 3, yy - 12)
                                    iti = iti + 12
                                    kosuu = kosuu + 1
                                Else
                                    ' ~ and ¡ draw a small 3 or 4 in fonttype2 on the line itself,
                                    ' not raised.
                                    If Strings.Left(st, 1) = "~" Then
                                        g.DrawString("3", fonttype2, Brushes.Black, xx + iti + 3, yy)
                                        iti = iti + 12
                                        kosuu = kosuu + 1
                                    Else
                                        If Strings.Left(st, 1) = "¡" Then
                                            g.DrawString("4", fonttype2, Brushes.Black, xx + iti + 3, yy)
                                            iti = iti + 12
                                            kosuu = kosuu + 1
                                        Else
                                            ' Í, Ì, Ú and Ù draw (, ), { and }. The glyph goes
                                            ' into the 50 by 100 bitmap, which is pasted stretched
                                            ' to 50 by 200, twice its height, starting 12 pixels
                                            ' above the line. The white fill makes the pasted
                                            ' block opaque, so it hides anything drawn earlier
                                            ' inside that 50 by 200 area, and anything drawn later
                                            ' lands on top of it. Changing the order of the calls
                                            ' in Form125_Load can therefore change what stays
                                            ' visible.
                                            If Strings.Left(st, 1) = "Í" Then
                                                g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                ' The ( and { glyphs are drawn at x = -7 in the
                                                ' scratch bitmap and pasted 5 pixels into the slot.
                                                ' ) and } are drawn at x = -4 and pasted 3 pixels
                                                ' in. These offsets set where each bracket lands
                                                ' relative to its 11- or 12-pixel advance.
                                                g22.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                                g.DrawImage(img22, xx + iti + 5, yy - 12, 50, 200)
                                                iti = iti + 11
                                                kosuu = kosuu + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then
                                                    g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g22.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                    g.DrawImage(img22, xx + iti + 3, yy - 12, 50, 200)
                                                    ' Closing brackets advance 14 - 5 + 3 = 12 pixels,
                                                    ' one more than the 11 used by opening ones.
                                                    iti = iti + 14 - 5 + 3
                                                    kosuu = kosuu + 1
                                                Else
                                                    If Strings.Left(st, 1) = "Ú" Then
                                                        g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                        g22.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                        g.DrawImage(img22, xx + iti + 5, yy - 12, 50, 200)
                                                        iti = iti + 11
                                                        kosuu = kosuu + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then
                                                            g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                            g22.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                            g.DrawImage(img22, xx + iti + 3, yy - 12, 50, 200)
                                                            iti = iti + 14 - 5 + 3
                                                            kosuu = kosuu + 1
                                                        Else
                                                            ' &text& draws a root sign in fnt, the regular font
                                                            ' whatever the bold choice, then the radicand one
                                                            ' character at a time, then an overline. Finding the
                                                            ' closing & follows the same rules as $, including
                                                            ' the exception when it is missing.
                                                            If Strings.Left(st, 1) = "&" Then
                                                                st = st.Remove(0, 1) & "   "
                                                                Dim le As Integer = st.IndexOf("&")
                                                                Dim box As String
                                                                box = Strings.Left(st, le)
                                                                Dim box03 As String = ""
                                                                For j = 1 To box.Length + 2
                                                                    box03 &= " "
                                                                Next
                                                                st = st.Remove(0, le) & box03
                                                                ' The root sign sits on the line, and the radicand
                                                                ' starts 19 pixels after the sign's slot begins.
                                                                g.DrawString("√", fnt, Brushes.Black, xx + iti + 3, yy)
                                                                iti = iti + 19
                                                                kosuu = kosuu + 1
                                                                ' strrule is a working copy of box that is consumed
                                                                ' from the front, one character per pass.
                                                                ' Strings.Left(strrule, 1) is therefore the k-th
                                                                ' radicand character, and box keeps its full length
                                                                ' for the overline that follows.
                                                                Dim strrule As String = box
                                                                For k = 1 To box.Length
                                                                    ' Radicand widths: letters take 18 pixels. ^ is a
                                                                    ' small 2 in fntt taking 10. Characters from ' up to
                                                                    ' 9 in code order (digits, brackets, signs and the
                                                                    ' like) take 15, and anything else takes 23.
                                                                    If Strings.Left(strrule, 1) >= "a" And Strings.Left(strrule, i) < "{" Then
                                                                        g.DrawString(Strings.Left(strrule, 1), fonttype3, Brushes.Black, xx + iti, yy - 6 + 3)
                                                                        If Strings.Left(strrule, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                            iti = iti + 18
                                                                        Else
                                                                            iti = iti + 18
                                                                        End If
                                                                        kosuu = kosuu + 1

                                                                    Else
                                                                        If Strings.Left(strrule, 1) = "^" Then
                                                                            ' This small 2 is drawn with fntt by name, not with
                                                                            ' fonttype2. A squared term inside a root stays
                                                                            ' regular even when the bold set is chosen, and it
                                                                            ' sits on the line at yy, not raised.
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + iti, yy)
                                                                            iti = iti + 10
                                                                            kosuu = kosuu + 1
                                                                        Else
                                                                            If Strings.Left(strrule, 1) >= "'" And Strings.Left(strrule, 1) < ":" Then
                                                                                ' Radicand digits and signs sit 1 pixel below the
                                                                                ' drawing row (yy - 6 + 7), lower than radicand
                                                                                ' letters.
                                                                                g.DrawString(Strings.Left(strrule, 1), fonttype1, Brushes.Black, xx + iti, yy - 6 + 7)
                                                                                iti = iti + 15
                                                                                kosuu = kosuu + 1
                                                                            Else
                                                                                ' Characters outside the ' to 9 range inside a root,
                                                                                ' such as full-width characters, take 23 pixels and
                                                                                ' one unit. Outside a root the same full-width
                                                                                ' character takes 28 pixels and two units.
                                                                                g.DrawString(Strings.Left(strrule, 1), fonttype1, Brushes.Black, xx + iti, yy - 6 + 7)
                                                                                iti = iti + 23
                                                                                kosuu = kosuu + 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    ' strrule loses one character per pass and the loop
                                                                    ' runs box.Length times, so it always ends empty.
                                                                    strrule = strrule.Remove(0, 1)
                                                                Next
                                                                ' The overline length comes from box.Length * 16,
                                                                ' not from the widths just added, and it ends 5
                                                                ' pixels past the radicand. Example: for &3& the
                                                                ' line runs from 6 pixels before the end of the 3 to
                                                                ' 5 pixels after it, 11 pixels long, 1 pixel below
                                                                ' the drawing row.
                                                                g.DrawLine(pen1b, xx + iti - box.Length * 16 + 10, yy + 1, xx + iti + 5, yy + 1)
                                                            Else
                                                                ' @text@ draws the run in one call in fonttype1 and
                                                                ' advances 16 pixels per character. It counts one
                                                                ' unit per character, whatever their byte width.
                                                                If Strings.Left(st, 1) = "@" Then
                                                                    st = st.Remove(0, 1) & "   "
                                                                    Dim le As Integer = st.IndexOf("@")
                                                                    Dim box As String
                                                                    box = Strings.Left(st, le)
                                                                    Dim box03 As String = ""
                                                                    For j = 1 To box.Length + 2
                                                                        box03 &= " "
                                                                    Next
                                                                    st = st.Remove(0, le) & box03
                                                                    ' fonttype1 follows the bold choice, unlike the fnti
                                                                    ' italic used for $ runs. The advance is 16 pixels
                                                                    ' per character, half that of $, and it still takes
                                                                    ' one unit per character.
                                                                    g.DrawString(box, fonttype1, Brushes.Black, xx + iti + 3, yy)
                                                                    iti = iti + box.Length * 16
                                                                    kosuu = kosuu + box.Length
                                                                Else
                                                                    ' ¢text¢ draws the run in fonttype1 and an arc over
                                                                    ' it. The arc is 24 pixels wide for two characters
                                                                    ' and 36 for any other length.
                                                                    If Strings.Left(st, 1) = "¢" Then
                                                                        st = st.Remove(0, 1) & "   "
                                                                        Dim le As Integer = st.IndexOf("¢")
                                                                        Dim box As String
                                                                        box = Strings.Left(st, le)
                                                                        Dim box03 As String = ""
                                                                        For j = 1 To box.Length + 2
                                                                            box03 &= " "
                                                                        Next
                                                                        st = st.Remove(0, le) & box03
                                                                        g.DrawString(box, fonttype1, Brushes.Black, xx + iti + 3, yy)
                                                                        ' Only the characters between the markers count. For
                                                                        ' ¢AB¢ the arc spans 8 to 32 pixels past iti, ending
                                                                        ' exactly at the 32-pixel advance. For ¢A¢ the
                                                                        ' 36-pixel arc reaches 44 pixels, 28 beyond its
                                                                        ' 16-pixel advance. For ¢ABC¢ it ends at 44 inside a
                                                                        ' 48-pixel advance.
                                                                        If box.Length = 2 Then
                                                                            ' A start of 185 degrees and a sweep of 170,
                                                                            ' measured clockwise with y pointing down, trace the
                                                                            ' top half of the 10-pixel-high ellipse. The arc
                                                                            ' therefore bulges upward, with its peak at yy - 2.
                                                                            g.DrawArc(pen1b, xx + iti + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, xx + iti + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If
                                                                        iti = iti + box.Length * 16
                                                                        kosuu = kosuu + box.Length
                                                                    Else
                                                                        ' Æ draws a plus 2 pixels up and a minus 8 pixels
                                                                        ' down in one 17-pixel slot, which together read as
                                                                        ' ±.
                                                                        If Strings.Left(st, 1) = "Æ" Then
                                                                            g.DrawString("+", fonttype1, Brushes.Black, xx + iti + 3, yy - 2)
                                                                            g.DrawString("-", fonttype1, Brushes.Black, xx + iti + 3, yy + 8)
                                                                            iti = iti + 17
                                                                            kosuu = kosuu + 1
                                                                        Else
                                                                            ' At the top level ^ draws a small 2 on the line,
                                                                            ' not raised; Ò gives the raised one.
                                                                            If Strings.Left(st, 1) = "^" Then
                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + iti + 3, yy)
                                                                                iti = iti + 12
                                                                                kosuu = kosuu + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then
                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + iti + 3, yy - 12)
                                                                                    iti = iti + 12
                                                                                    kosuu = kosuu + 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then
                                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + iti + 3, yy - 12)
                                                                                        iti = iti + 12
                                                                                        kosuu = kosuu + 1
                                                                                    Else
                                                                                        ' #num/den# draws a fraction. The numerator is what
                                                                                        ' lies between the opening # and /, and the
                                                                                        ' denominator is what lies between / and the closing
                                                                                        ' #. A missing / or closing # leaves the index at
                                                                                        ' -1, and the Remove calls then throw.
                                                                                        If Strings.Left(st, 1) = "#" Then
                                                                                            st = st.Remove(0, 1) & "  "
                                                                                            ' The opening # is already gone, so lee is exactly
                                                                                            ' the numerator's length.
                                                                                            Dim lee As Integer = st.IndexOf("/")
                                                                                            Dim bnox1 As String
                                                                                            ' bnox1 is the text between the opening # and the /.
                                                                                            ' For #12/5#, lee is 2 and bnox1 is "12". The Remove
                                                                                            ' that follows drops those two characters and the /,
                                                                                            ' so st then begins with the denominator.
                                                                                            bnox1 = Strings.Left(st, lee)
                                                                                            ' The padding totals 2 + 22 + 22 = 46 characters,
                                                                                            ' each 22 holding one full-width space. This pass
                                                                                            ' removes num + den + 3 characters, so on its own
                                                                                            ' the padding keeps the loop supplied while num and
                                                                                            ' den together stay within 44 characters.
                                                                                            st = st.Remove(0, lee + 1) & "                   　  "
                                                                                            ' This IndexOf now searches from the start of the
                                                                                            ' denominator, so it finds the closing #. For
                                                                                            ' #12/5#, lee is 1 and bnox2 is "5". A # inside the
                                                                                            ' numerator would already have ended bnox1 at the
                                                                                            ' wrong place, because the numerator search looks
                                                                                            ' only for /.
                                                                                            lee = st.IndexOf("#")
                                                                                            Dim bnox2 As String
                                                                                            bnox2 = Strings.Left(st, lee)
                                                                                            ' After this Remove, st begins with the closing #,
                                                                                            ' and the Remove at the bottom of the loop drops it.
                                                                                            ' The whole fraction therefore uses a single pass,
                                                                                            ' and the second padding block makes up for the
                                                                                            ' characters removed.
                                                                                            st = st.Remove(0, lee) & "                    　 "
                                                                                            ' Every fraction starts with 2 pixels of space,
                                                                                            ' including the 0 and over-1 shortcuts.
                                                                                            iti = iti + 2
                                                                                            ' A numerator of 0 draws a lone 0, and anything over
                                                                                            ' 1 draws the numerator alone. The 0 test runs
                                                                                            ' first, so 0/1 shows 0.
                                                                                            If bnox1 = "0" Then
                                                                                                g.DrawString("0", fonttype1, Brushes.Black, xx + iti, yy)
                                                                                                iti = iti + 15
                                                                                                kosuu = kosuu + 1
                                                                                            Else
                                                                                                If bnox2 = "1" Then
                                                                                                    ' Over 1, the numerator is drawn as ordinary text,
                                                                                                    ' taking 15 pixels and one unit per character.
                                                                                                    g.DrawString(bnox1, fonttype1, Brushes.Black, xx + iti, yy)
                                                                                                    iti = iti + bnox1.Length * 15
                                                                                                    ' bnox1.ToString is the same string, so kosuu grows
                                                                                                    ' by the numerator's character count. #12/1# draws
                                                                                                    ' "12" on the line at 30 pixels and 2 units, plus
                                                                                                    ' the fraction's 2-pixel lead.
                                                                                                    kosuu = kosuu + bnox1.ToString.Length
                                                                                                Else
                                                                                                    ' When the numerator is shorter than the
                                                                                                    ' denominator, the numerator moves right by bb, half
                                                                                                    ' of a 14-pixel character per extra denominator
                                                                                                    ' character. Example: 1/12 gives bb = (2 - 1) * 7 =
                                                                                                    ' 7.
                                                                                                    If bnox1.ToString.Length < bnox2.ToString.Length Then
                                                                                                        Dim bb As Integer = (bnox2.ToString.Length - bnox1.ToString.Length) * 7
                                                                                                        ' gx is a separate pen for the numerator. iti moves
                                                                                                        ' only once, after the bar is drawn.
                                                                                                        Dim gx As Integer = xx + iti + 5
                                                                                                        ' gxx, bgx1, bgx2, gbox1moji and boxka are declared
                                                                                                        ' inside this branch. Each starts at 0 for every
                                                                                                        ' fraction, so a root or sign in an earlier fraction
                                                                                                        ' does not carry its marks into this one.
                                                                                                        Dim gxx As Integer = 0
                                                                                                        Dim bgx1 As Integer = 0
                                                                                                        Dim bgx2 As Integer = 0
                                                                                                        Dim gbox1moji As Integer = 0
                                                                                                        Dim boxka As Integer = 0
                                                                                                        ' c walks bnox1 by index. gx moves by each
                                                                                                        ' character's width class: 17 for the root sign, 10
                                                                                                        ' for ^, and 14 for the rest. bb is added only when
                                                                                                        ' drawing, so the whole numerator block shifts right
                                                                                                        ' without changing its internal spacing.
                                                                                                        For c = 0 To bnox1.Length - 1
                                                                                                            ' For a root sign in the numerator, the sign is
                                                                                                            ' drawn at gx + bb and the pen moves 17 pixels. bx
                                                                                                            ' keeps where the radicand begins, and kb counts the
                                                                                                            ' characters from the sign to the end of the
                                                                                                            ' numerator, the sign included.
                                                                                                            If bnox1.Substring(c, 1) = "√" Then
                                                                                                                ' Here the root sign is drawn at gx + bb, so it
                                                                                                                ' moves right along with the shorter numerator. It
                                                                                                                ' sits at yy - 12, the same row as the other
                                                                                                                ' numerator characters.
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, gx + bb, yy - 12)
                                                                                                                bgx1 = gx + 15 + 5
                                                                                                                gx = gx + 15 + 2
                                                                                                                gxx = 6
                                                                                                                boxka = 2
                                                                                                                bx = gx
                                                                                                                kb = bnox1.Length - bnox1.IndexOf("√")
                                                                                                            Else
                                                                                                                If bnox1.Substring(c, 1) = "Æ" Then
                                                                                                                    ' Æ in the numerator draws + at yy - 14 and - at yy
                                                                                                                    ' - 4, both shifted by bb. The pair reads as ± one
                                                                                                                    ' row above the line and takes one 14-pixel slot.
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, gx + bb, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, gx + bb, yy - 4)
                                                                                                                    gx = gx + 14
                                                                                                                Else
                                                                                                                    If bnox1.Substring(c, 1) = "^" Then
                                                                                                                        ' A ^ in the numerator gives a small 2, 4 pixels
                                                                                                                        ' into a 10-pixel slot.
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, gx + bb + 4, yy - 12)
                                                                                                                        gx = gx + 10
                                                                                                                    Else
                                                                                                                        ' In this branch numerator letters sit 3 pixels
                                                                                                                        ' higher than other numerator characters.
                                                                                                                        If bnox1.Substring(c, 1) >= "a" And bnox1.Substring(c, 1) <= "z" Then
                                                                                                                            g.DrawString(bnox1.Substring(c, 1), fonttype3, Brushes.Black, gx + bb, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g.DrawString(bnox1.Substring(c, 1), fonttype1, Brushes.Black, gx + bb, yy - 12)
                                                                                                                        End If
                                                                                                                        ' Every numerator character that is not a root sign,
                                                                                                                        ' Æ or ^ takes 14 pixels, full-width or not. A wide
                                                                                                                        ' character can therefore overlap the next one in a
                                                                                                                        ' numerator, even though it would get 28 pixels on
                                                                                                                        ' the line.
                                                                                                                        gx = gx + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                                If gxx = 6 Then
                                                                                                                    ' gx has already moved past the sign, so gx + 5 - 14
                                                                                                                    ' marks a point 5 pixels into the sign's own slot.
                                                                                                                    ' Only signs that come after a root sign count,
                                                                                                                    ' because gxx becomes 6 only at the √.
                                                                                                                    If bnox1.Substring(c, 1) = "+" Or bnox1.Substring(c, 1) = "-" Then gbox1moji = gx + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' In this branch a root anywhere in the numerator,
                                                                                                        ' first character included, gets an overline. The line
                                                                                                        ' runs from the radicand start for 15 * kb - 7
                                                                                                        ' pixels, 1 pixel below the numerator top. Example:
                                                                                                        ' 2√3 over a four-character denominator has the sign
                                                                                                        ' at index 1, so kb = 3 - 1 = 2 and the line is 23
                                                                                                        ' pixels long. A sign after the root (gbox1moji) ends
                                                                                                        ' it there instead.
                                                                                                        If bnox1.IndexOf("√") >= 0 Then
                                                                                                            g.DrawLine(pen1b, bx + bb, yy - 11, If(gbox1moji > 0, gbox1moji + bb, bx + bb + 15 * kb - 7), yy - 11)
                                                                                                        End If
                                                                                                        ' Denominator positions come from the index c, 15
                                                                                                        ' pixels per slot, not from glyph widths. The row is
                                                                                                        ' 23 pixels below the numerator.
                                                                                                        For c = 0 To bnox2.Length - 1
                                                                                                            ' Denominator letters use fonttype3 at yy + 8, 3
                                                                                                            ' pixels above plain denominator characters at yy +
                                                                                                            ' 11 while jnhj is off. Their slots still come from
                                                                                                            ' c, 15 pixels apart.
                                                                                                            If bnox2.Substring(c, 1) >= "a" And bnox2.Substring(c, 1) <= "z" Then
                                                                                                                g.DrawString(bnox2.Substring(c, 1), fonttype3, Brushes.Black, xx + iti + 5 + 15 * c, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If bnox2.Substring(c, 1) = "^" Then
                                                                                                                    ' A ^ in the denominator is a small 2, 2 pixels
                                                                                                                    ' lower than plain denominator text.
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + iti + 5 + 15 * c, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    ' ß and á draw a root sign in the denominator, and
                                                                                                                    ' an overline 10 or 25 pixels long starting one slot
                                                                                                                    ' later. Both turn jnhj on, and it stays on for the
                                                                                                                    ' rest of this call, later fractions included.
                                                                                                                    If bnox2.Substring(c, 1) = "ß" Then
                                                                                                                        ' The root sign is drawn at yy + 15, the lowered
                                                                                                                        ' row. Its overline runs at yy + 16 and starts 10
                                                                                                                        ' pixels into the next slot. For c = 0, the sign's
                                                                                                                        ' slot starts 5 pixels past iti and the line runs
                                                                                                                        ' from 30 to 40 pixels past iti.
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + iti + 5 + 15 * c, 23 + yy - 8)
                                                                                                                        jnhj = True
                                                                                                                        g.DrawLine(pen1b, xx + iti + 15 + 15 * (c + 1), 25 + yy - 9, xx + iti + 15 + 15 * (c + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If bnox2.Substring(c, 1) = "á" Then
                                                                                                                            ' á differs from ß only in the overline length: 25
                                                                                                                            ' pixels instead of 10, starting at the same point
                                                                                                                            ' 10 pixels into the next slot.
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + iti + 5 + 15 * c, 23 + yy - 8)
                                                                                                                            jnhj = True
                                                                                                                            g.DrawLine(pen1b, xx + iti + 15 + 15 * (c + 1), 25 + yy - 9, xx + iti + 15 + 15 * (c + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            ' Plain denominator characters are drawn at yy + 11
                                                                                                                            ' while jnhj is off and at yy + 15 once it is on.
                                                                                                                            If jnhj = False Then
                                                                                                                                g.DrawString(bnox2.Substring(c, 1), fonttype1, Brushes.Black, xx + iti + 5 + 15 * c, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(bnox2.Substring(c, 1), fonttype1, Brushes.Black, xx + iti + 5 + 15 * c, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' In this branch the bar width follows the
                                                                                                        ' denominator: 13 pixels per character plus 5.
                                                                                                        ' Example: 1/12 gives ygoma = 2 * 13 + 5 = 31, a bar
                                                                                                        ' from 5 to 44 pixels past iti, and an advance of 31
                                                                                                        ' + 12 = 43. kosuu grows by the denominator length
                                                                                                        ' plus 1.
                                                                                                        Dim ygoma As Integer = bnox2.ToString.Length * 13 + 5
                                                                                                        ' The bar sits at yy + 13, between the numerator at
                                                                                                        ' yy - 12 and the denominator at yy + 11.
                                                                                                        g.DrawLine(pen1b, xx + iti + 5, 25 + yy - 12, xx + iti + ygoma + 13, 25 + yy - 12)
                                                                                                        ' The advance of ygoma + 12 stops 1 pixel short of
                                                                                                        ' the bar's right end at ygoma + 13. The next token
                                                                                                        ' therefore starts right against the bar.
                                                                                                        iti = iti + ygoma + 7 + 5
                                                                                                        kosuu = kosuu + bnox2.ToString.Length + 1
                                                                                                    Else
                                                                                                        ' When the numerator is at least as long as the
                                                                                                        ' denominator, it starts at the fraction's left edge
                                                                                                        ' and the denominator moves right by bb instead.
                                                                                                        ' Example: 12/3 gives bb = (2 - 1) * 7 = 7.
                                                                                                        Dim bb As Integer = (bnox1.ToString.Length - bnox2.ToString.Length) * 7
                                                                                                        ' gx starts 5 pixels past iti with no bb, because
                                                                                                        ' here the numerator is the wider part and sets the
                                                                                                        ' fraction's left edge.
                                                                                                        Dim gx As Integer = xx + iti + 5
                                                                                                        Dim gxx As Integer = 0
                                                                                                        Dim bgx1 As Integer = 0
                                                                                                        Dim bgx2 As Integer = 0
                                                                                                        Dim gbox1moji As Integer = 0
                                                                                                        Dim boxka As Integer = 0
                                                                                                        For c = 0 To bnox1.Length - 1
                                                                                                            ' Here the root sign is not offset by bb. bgx1 marks
                                                                                                            ' where the overline starts, 20 pixels after the
                                                                                                            ' sign's left edge. gxx = 6 widens both the bar and
                                                                                                            ' the advance by 6 pixels, and boxka pushes the
                                                                                                            ' denominator 2 pixels right.
                                                                                                            If bnox1.Substring(c, 1) = "√" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, gx, yy - 12)
                                                                                                                bgx1 = gx + 15 + 5
                                                                                                                ' The radicand starts 17 pixels after the sign's
                                                                                                                ' left edge, 3 pixels before bgx1, where the
                                                                                                                ' overline begins.
                                                                                                                gx = gx + 15 + 2
                                                                                                                gxx = 6
                                                                                                                boxka = 2
                                                                                                            Else
                                                                                                                If bnox1.Substring(c, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, gx, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, gx, yy - 4)
                                                                                                                    ' Here Æ is drawn without any bb shift, with + at yy
                                                                                                                    ' - 14 and - at yy - 4. It advances 14 like any
                                                                                                                    ' plain numerator character.
                                                                                                                    gx = gx + 14
                                                                                                                Else
                                                                                                                    If bnox1.Substring(c, 1) = "^" Then
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, gx + 4, yy - 12)
                                                                                                                        gx = gx + 10
                                                                                                                    Else
                                                                                                                        ' In this branch numerator letters sit 5 pixels
                                                                                                                        ' higher than other numerator characters.
                                                                                                                        If bnox1.Substring(c, 1) >= "a" And bnox1.Substring(c, 1) <= "z" Then
                                                                                                                            g.DrawString(bnox1.Substring(c, 1), fonttype3, Brushes.Black, gx, yy - 12 - 5)
                                                                                                                        Else
                                                                                                                            g.DrawString(bnox1.Substring(c, 1), fonttype1, Brushes.Black, gx, yy - 12)
                                                                                                                        End If
                                                                                                                        gx = gx + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                                ' Each + or - after the root sign overwrites
                                                                                                                ' gbox1moji, 5 pixels into its slot, so it ends up
                                                                                                                ' holding the last one. A ± written as Æ does not
                                                                                                                ' count.
                                                                                                                If gxx = 6 Then
                                                                                                                    If bnox1.Substring(c, 1) = "+" Or bnox1.Substring(c, 1) = "-" Then gbox1moji = gx + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The overline ends where the numerator ends, or at
                                                                                                        ' the last + or - after the root sign when there is
                                                                                                        ' one. Example: with the sign of √3+1 at gx0, the
                                                                                                        ' line starts at gx0 + 20. After the +, gx is gx0 +
                                                                                                        ' 45, so gbox1moji = gx0 + 36 and the line covers
                                                                                                        ' only the 3.
                                                                                                        If gxx = 6 Then
                                                                                                            ' bgx2 is 5 pixels past the pen position after the
                                                                                                            ' last numerator character, so a root with nothing
                                                                                                            ' after it is covered to the end.
                                                                                                            bgx2 = gx + 5
                                                                                                            ' gbox1moji is set 9 pixels behind the gx of its own
                                                                                                            ' moment, and bgx2 comes from a later or equal gx
                                                                                                            ' plus 5. Whenever a sign was seen, the first test
                                                                                                            ' passes and the line stops at the sign. With no
                                                                                                            ' sign, gbox1moji stays 0 and the line runs to bgx2.
                                                                                                            If bgx2 > gbox1moji And gbox1moji > 0 Then
                                                                                                                g.DrawLine(pen1b, bgx1, yy - 11, gbox1moji, yy - 11)
                                                                                                            Else
                                                                                                                g.DrawLine(pen1b, bgx1, yy - 11, bgx2, yy - 11)
                                                                                                            End If
                                                                                                        End If

                                                                                                        ' The denominator is shifted right by bb, and by
                                                                                                        ' boxka when the numerator holds a root; slots stay
                                                                                                        ' 15 pixels apart.
                                                                                                        For c = 0 To bnox2.Length - 1
                                                                                                            If bnox2.Substring(c, 1) >= "a" And bnox2.Substring(c, 1) <= "z" Then
                                                                                                                g.DrawString(bnox2.Substring(c, 1), fonttype3, Brushes.Black, xx + iti + 5 + bb + boxka + 15 * c, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If bnox2.Substring(c, 1) = "^" Then
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + iti + 5 + bb + boxka + 15 * c, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    ' ß and á in this branch are placed like the other
                                                                                                                    ' denominator characters, shifted by bb and boxka.
                                                                                                                    ' Their overlines start 10 pixels into the following
                                                                                                                    ' shifted slot.
                                                                                                                    If bnox2.Substring(c, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + iti + 5 + bb + boxka + 15 * c, 23 + yy - 8)
                                                                                                                        jnhj = True
                                                                                                                        g.DrawLine(pen1b, xx + iti + 15 + bb + boxka + 15 * (c + 1), 25 + yy - 9, xx + iti + 15 + bb + boxka + 15 * (c + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If bnox2.Substring(c, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + iti + 5 + bb + boxka + 15 * c, 23 + yy - 8)
                                                                                                                            jnhj = True
                                                                                                                            g.DrawLine(pen1b, xx + iti + 15 + bb + boxka + 15 * (c + 1), 25 + yy - 9, xx + iti + 15 + bb + boxka + 15 * (c + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If jnhj = False Then
                                                                                                                                g.DrawString(bnox2.Substring(c, 1), fonttype1, Brushes.Black, xx + iti + 5 + bb + boxka + 15 * c, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(bnox2.Substring(c, 1), fonttype1, Brushes.Black, xx + iti + 5 + bb + boxka + 15 * c, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        ' In this branch the bar width follows the
                                                                                                        ' numerator: 14 pixels per character plus 5, plus
                                                                                                        ' gxx when it holds a root. Example: 3/4 gives ygoma
                                                                                                        ' = 19, a bar from 5 to 26 pixels past iti, and an
                                                                                                        ' advance of 19 + 7 = 26 pixels; kosuu grows by 2.
                                                                                                        Dim ygoma As Integer = bnox1.ToString.Length * 14 + 5
                                                                                                        ' For 12/3, ygoma is 2 * 14 + 5 = 33, so the bar
                                                                                                        ' runs from 5 to 40 pixels past iti. A root in the
                                                                                                        ' numerator stretches the right end by gxx's 6
                                                                                                        ' pixels.
                                                                                                        g.DrawLine(pen1b, xx + iti + 5, 25 + yy - 12, xx + iti + ygoma + 7 + gxx, 25 + yy - 12)
                                                                                                        ' The + 5 and - 5 cancel, so the advance equals the
                                                                                                        ' bar's right end: ygoma + 7 + gxx. For 12/3, iti
                                                                                                        ' moves 40 pixels and kosuu 3 units.
                                                                                                        iti = iti + ygoma + 7 + 5 + gxx - 5
                                                                                                        kosuu = kosuu + bnox1.ToString.Length + 1
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        Else
                                                                                            ' Any other character is drawn in fonttype1 on the
                                                                                            ' line. Its width comes from its Shift_JIS byte
                                                                                            ' count: a one-byte character takes 14 pixels and 1
                                                                                            ' unit. A two-byte character takes 28 pixels and 2
                                                                                            ' units, except ° which gets 12 pixels while still
                                                                                            ' counting 2 units.
                                                                                            g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + iti, yy)
                                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                iti = iti + 14
                                                                                                kosuu = kosuu + 1
                                                                                            Else
                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    iti = iti + 12
                                                                                                Else
                                                                                                    iti = iti + 28
                                                                                                End If
                                                                                                kosuu = kosuu + 2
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

            ' The break test runs only after a whole token, so a fraction or paired-marker run is
            ' never split, and a line can pass the limit by that token's width. With su = 30 the
            ' pixel limit decides first: 29 full-width characters reach 812 pixels, as do 58
            ' half-width ones, both before the count reaches 60.
            If kosuu >= su * 2 Or iti > 27 * su Then
                ' When the character after the current one is a full stop or comma (full-width,
                ' half-width katakana or ASCII form), it is drawn at the end of this line instead
                ' of opening the next one.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The punctuation is drawn at the current iti, after the token that triggered
                    ' the wrap. It can therefore sit past the limit, and it adds nothing to iti
                    ' because iti is reset just below.
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + iti, yy)
                    ' A space is appended and the current character removed, so the punctuation
                    ' comes first and the Remove at the bottom of the loop takes it. This pass
                    ' consumes two characters, and the space keeps enough characters for the fixed
                    ' loop count.
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                Dim sinhen As Integer = iti
                kosuu = 0
                ' Continuation lines start again at xx, 40 pixels lower. Rows in Form125_Load are
                ' 50 pixels apart.
                yy = yy + gyoku
                iti = 0
            End If
            ' With no paired tokens, st holds exactly one character on the last pass, so this
            ' Remove leaves it empty just as the loop ends.
            st = st.Remove(0, 1)
        Next
        g22.Dispose()
        img22.Dispose()
    End Sub
    ''' <summary>
    ''' Uses the same token rules, widths and line breaking as gyou2, but draws into the 300
    ''' by 600 bitmap img3 through g3, so xx and yy are in that bitmap's coordinates. It has no Þ/Ý
    ''' switch and no ß/á roots in denominators. Inside roots, letters use fntcc and other
    ''' characters use fnt, whatever the bold choice.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        ' gyou23's scratch bitmap serves the same purpose as in gyou2: a white-filled 50 by 100
        ' block for brackets, pasted at double height, here into img3.
        Dim img22 = New Bitmap(50, 100)
        Dim g22 = Graphics.FromImage(img22)
        Dim gyoku As Integer = 40
        yy = yy + 12
        Dim iti As Integer = 0
        Dim kosuu As Integer = 0
        ' As in gyou2, the loop count is fixed here from the starting length, and the
        ' paired-marker tokens pad st with spaces to keep it supplied.
        For i = 1 To st.Length
            ' Only a to z take the letter branch here: m and w take 22 pixels, every other letter
            ' 15, and each counts one unit. Letters sit 4 pixels above the drawing row.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + iti, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    iti = iti + 22
                Else
                    iti = iti + 15
                End If
                kosuu = kosuu + 1
            Else
                ' The $ run is consumed in one pass exactly as in gyou2. The opening marker is
                ' dropped, spaces are added, and the closing marker stays for the bottom Remove.
                ' The run is drawn in fnti at 32 pixels per character, and a missing closing $
                ' throws.
                If Strings.Left(st, 1) = "$" Then
                    st = st.Remove(0, 1) & "   "
                    Dim le As Integer = st.IndexOf("$")
                    Dim box As String
                    box = Strings.Left(st, le)
                    Dim box03 As String = ""
                    For j = 1 To box.Length + 2
                        box03 &= " "
                    Next
                    st = st.Remove(0, le) & box03
                    g3.DrawString(box, fnti, Brushes.Black, xx + iti + 3, yy)
                    iti = iti + box.Length * 32
                    kosuu = kosuu + box.Length
                Else
                    ' Ò and Ó give a small 2 or 3 raised 12 pixels, and ~ and ¡ give a small 3 or
                    ' 4 on the line. All are in fonttype2, and each takes a 12-pixel slot and one
                    ' unit.
                    If Strings.Left(st, 1) = "Ò" Then
                        g3.DrawString("2", fonttype2, Brushes.Black, xx + iti + 3, yy - 12)
                        iti = iti + 12
                        kosuu = kosuu + 1
                    Else
                        If Strings.Left(st, 1) = "Ó" Then
                            g3.DrawString("3", fonttype2, Brushes.Black, xx + iti + 3, yy - 12)
                            iti = iti + 12
                            kosuu = kosuu + 1
                        Else
                            If Strings.Left(st, 1) = "~" Then
                                g3.DrawString("3", fonttype2, Brushes.Black, xx + iti + 3, yy)
                                iti = iti + 12
                                kosuu = kosuu + 1
                            Else
                                If Strings.Left(st, 1) = "¡" Then
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + iti + 3, yy)
                                    iti = iti + 12
                                    kosuu = kosuu + 1
                                Else
                                    ' Brackets are pasted into img3 at 50 by 200, starting 12
                                    ' pixels above the line. Any part past img3's 300-pixel width
                                    ' or 600-pixel height is clipped.
                                    If Strings.Left(st, 1) = "Í" Then
                                        g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        g22.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                        g3.DrawImage(img22, xx + iti + 5, yy - 12, 50, 200)
                                        iti = iti + 11
                                        kosuu = kosuu + 1
                                    Else
                                        If Strings.Left(st, 1) = "Ì" Then
                                            g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            g22.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                            g3.DrawImage(img22, xx + iti + 3, yy - 12, 50, 200)
                                            iti = iti + 14 - 5 + 3
                                            kosuu = kosuu + 1
                                        Else
                                            If Strings.Left(st, 1) = "Ú" Then
                                                g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g22.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                g3.DrawImage(img22, xx + iti + 5, yy - 12, 50, 200)
                                                iti = iti + 11
                                                kosuu = kosuu + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ù" Then
                                                    g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g22.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                    g3.DrawImage(img22, xx + iti + 3, yy - 12, 50, 200)
                                                    iti = iti + 14 - 5 + 3
                                                    kosuu = kosuu + 1
                                                Else
                                                    ' Root token: same widths and overline rule as
                                                    ' gyou2, drawn into img3.
                                                    If Strings.Left(st, 1) = "&" Then
                                                        ' The root token is parsed with the same marker
                                                        ' search and padding as in gyou2. The sign and the
                                                        ' non-letter radicand characters use fnt, so they
                                                        ' stay regular whatever the bold choice.
                                                        st = st.Remove(0, 1) & "   "
                                                        Dim le As Integer = st.IndexOf("&")
                                                        Dim box As String
                                                        box = Strings.Left(st, le)
                                                        Dim box03 As String = ""
                                                        For j = 1 To box.Length + 2
                                                            box03 &= " "
                                                        Next
                                                        st = st.Remove(0, le) & box03
                                                        g3.DrawString("√", fnt, Brushes.Black, xx + iti + 3, yy)
                                                        iti = iti + 19
                                                        kosuu = kosuu + 1
                                                        Dim strrule As String = box
                                                        For k = 1 To box.Length
                                                            If Strings.Left(strrule, 1) >= "a" And Strings.Left(strrule, i) < "{" Then
                                                                g3.DrawString(Strings.Left(strrule, 1), fntcc, Brushes.Black, xx + iti, yy - 6 + 3)
                                                                If Strings.Left(strrule, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                    iti = iti + 18
                                                                Else
                                                                    iti = iti + 18
                                                                End If
                                                                kosuu = kosuu + 1

                                                            Else
                                                                If Strings.Left(strrule, 1) = "^" Then
                                                                    ' fntt is named directly for a ^ inside a root, as
                                                                    ' in gyou2: a small regular 2 on the line taking 10
                                                                    ' pixels.
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + iti, yy)
                                                                    iti = iti + 10
                                                                    kosuu = kosuu + 1
                                                                Else
                                                                    If Strings.Left(strrule, 1) >= "'" And Strings.Left(strrule, 1) < ":" Then
                                                                        g3.DrawString(Strings.Left(strrule, 1), fnt, Brushes.Black, xx + iti, yy - 6 + 7)
                                                                        iti = iti + 15
                                                                        kosuu = kosuu + 1
                                                                    Else
                                                                        g3.DrawString(Strings.Left(strrule, 1), fnt, Brushes.Black, xx + iti, yy - 6 + 7)
                                                                        iti = iti + 23
                                                                        kosuu = kosuu + 1
                                                                    End If
                                                                End If
                                                            End If
                                                            strrule = strrule.Remove(0, 1)
                                                        Next
                                                        ' For &12&, the sign ends at 19 and each digit takes
                                                        ' 15, so iti ends 49 past the sign's start. The line
                                                        ' runs from 49 - 32 + 10 = 27 to 54, 27 pixels long,
                                                        ' beginning 8 pixels into the radicand.
                                                        g3.DrawLine(pen1b, xx + iti - box.Length * 16 + 10, yy + 1, xx + iti + 5, yy + 1)
                                                    Else
                                                        If Strings.Left(st, 1) = "@" Then
                                                            ' An @ run draws in fonttype1 as one string at 16
                                                            ' pixels per character, one unit each. The closing @
                                                            ' must exist, as with $.
                                                            st = st.Remove(0, 1) & "   "
                                                            Dim le As Integer = st.IndexOf("@")
                                                            Dim box As String
                                                            box = Strings.Left(st, le)
                                                            Dim box03 As String = ""
                                                            For j = 1 To box.Length + 2
                                                                box03 &= " "
                                                            Next
                                                            st = st.Remove(0, le) & box03
                                                            g3.DrawString(box, fonttype1, Brushes.Black, xx + iti + 3, yy)
                                                            iti = iti + box.Length * 16
                                                            kosuu = kosuu + box.Length
                                                        Else
                                                            If Strings.Left(st, 1) = "¢" Then
                                                                ' The ¢ run and its upward arc land in img3. The arc
                                                                ' is 24 pixels wide for a two-character run and 36
                                                                ' otherwise, starting 8 pixels past iti.
                                                                st = st.Remove(0, 1) & "   "
                                                                Dim le As Integer = st.IndexOf("¢")
                                                                Dim box As String
                                                                box = Strings.Left(st, le)
                                                                Dim box03 As String = ""
                                                                For j = 1 To box.Length + 2
                                                                    box03 &= " "
                                                                Next
                                                                st = st.Remove(0, le) & box03
                                                                g3.DrawString(box, fonttype1, Brushes.Black, xx + iti + 3, yy)
                                                                If box.Length = 2 Then
                                                                    g3.DrawArc(pen1b, xx + iti + 8, yy - 2, 24, 10, 185, 170)
                                                                Else
                                                                    g3.DrawArc(pen1b, xx + iti + 8, yy - 2, 36, 10, 185, 170)
                                                                End If
                                                                iti = iti + box.Length * 16
                                                                kosuu = kosuu + box.Length
                                                            Else
                                                                ' Æ draws + 2 pixels up and - 8 pixels down in one
                                                                ' 17-pixel slot.
                                                                If Strings.Left(st, 1) = "Æ" Then
                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + iti + 3, yy - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + iti + 3, yy + 8)
                                                                    iti = iti + 17
                                                                    kosuu = kosuu + 1
                                                                Else
                                                                    ' At the top level ^ gives a small 2 on the line in
                                                                    ' fonttype2, not raised, taking 12 pixels and one
                                                                    ' unit.
                                                                    If Strings.Left(st, 1) = "^" Then
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + iti + 3, yy)
                                                                        iti = iti + 12
                                                                        kosuu = kosuu + 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Ò" Then
                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + iti + 3, yy - 12)
                                                                            iti = iti + 12
                                                                            kosuu = kosuu + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "Ó" Then
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + iti + 3, yy - 12)
                                                                                iti = iti + 12
                                                                                kosuu = kosuu + 1
                                                                            Else
                                                                                ' Fraction token: same parsing, padding and widths
                                                                                ' as gyou2. A missing / or closing # throws.
                                                                                If Strings.Left(st, 1) = "#" Then
                                                                                    ' Fraction parsing and padding match gyou2: the
                                                                                    ' numerator runs up to /, the denominator up to the
                                                                                    ' closing #, and either index being -1 throws.
                                                                                    st = st.Remove(0, 1) & "  "
                                                                                    Dim lee As Integer = st.IndexOf("/")
                                                                                    Dim bnox1 As String
                                                                                    bnox1 = Strings.Left(st, lee)
                                                                                    st = st.Remove(0, lee + 1) & "                   　  "
                                                                                    lee = st.IndexOf("#")
                                                                                    Dim bnox2 As String
                                                                                    bnox2 = Strings.Left(st, lee)
                                                                                    st = st.Remove(0, lee) & "                    　 "
                                                                                    iti = iti + 2
                                                                                    ' The 0 test wins over the over-1 shortcut. #0/5#
                                                                                    ' draws only 0, at 2 + 15 = 17 pixels and one unit.
                                                                                    If bnox1 = "0" Then
                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + iti, yy)
                                                                                        iti = iti + 15
                                                                                        kosuu = kosuu + 1
                                                                                    Else
                                                                                        If bnox2 = "1" Then
                                                                                            g3.DrawString(bnox1, fonttype1, Brushes.Black, xx + iti, yy)
                                                                                            iti = iti + bnox1.Length * 15
                                                                                            kosuu = kosuu + bnox1.ToString.Length
                                                                                        Else
                                                                                            ' Numerator shorter: it is centred by bb = 7 pixels
                                                                                            ' per extra denominator character, and the bar takes
                                                                                            ' 13 pixels per denominator character plus 5.
                                                                                            If bnox1.ToString.Length < bnox2.ToString.Length Then
                                                                                                Dim bb As Integer = (bnox2.ToString.Length - bnox1.ToString.Length) * 7
                                                                                                Dim gx As Integer = xx + iti + 5
                                                                                                Dim gxx As Integer = 0
                                                                                                Dim bgx1 As Integer = 0
                                                                                                Dim bgx2 As Integer = 0
                                                                                                Dim gbox1moji As Integer = 0
                                                                                                Dim boxka As Integer = 0
                                                                                                For c = 0 To bnox1.Length - 1
                                                                                                    ' As in gyou2's shorter branch, the sign moves with
                                                                                                    ' the numerator by bb. bgx1 and gx are recorded
                                                                                                    ' without bb, and the overline below adds it back.
                                                                                                    If bnox1.Substring(c, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, gx + bb, yy - 12)
                                                                                                        bgx1 = gx + 15 + 5
                                                                                                        gx = gx + 15 + 2
                                                                                                        gxx = 6
                                                                                                        boxka = 2
                                                                                                    Else
                                                                                                        If bnox1.Substring(c, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, gx + bb, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, gx + bb, yy - 4)
                                                                                                            gx = gx + 14
                                                                                                        Else
                                                                                                            If bnox1.Substring(c, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, gx + bb + 4, yy - 12)
                                                                                                                gx = gx + 10
                                                                                                            Else
                                                                                                                If bnox1.Substring(c, 1) >= "a" And bnox1.Substring(c, 1) <= "z" Then
                                                                                                                    g3.DrawString(bnox1.Substring(c, 1), fonttype3, Brushes.Black, gx + bb, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(bnox1.Substring(c, 1), fonttype1, Brushes.Black, gx + bb, yy - 12)
                                                                                                                End If
                                                                                                                gx = gx + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                        If gxx = 6 Then
                                                                                                            If bnox1.Substring(c, 1) = "+" Or bnox1.Substring(c, 1) = "-" Then gbox1moji = gx + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' For √3 over a three-character denominator, bb is
                                                                                                ' 7. bgx1 is 20 past the fraction's pen start, and
                                                                                                ' gx ends at 31. The line therefore runs from 27 to
                                                                                                ' 43, 16 pixels long, over the 3 drawn at 24.
                                                                                                If gxx = 6 Then g3.DrawLine(pen1b, bgx1 + bb, yy - 11, If(gbox1moji > 0, gbox1moji, gx + 5) + bb, yy - 11)

                                                                                                ' Denominator characters here are either letters in
                                                                                                ' fonttype3, 3 pixels higher, or anything else in
                                                                                                ' fonttype1, in 15-pixel slots.
                                                                                                For c = 0 To bnox2.Length - 1
                                                                                                    If bnox2.Substring(c, 1) >= "a" And bnox2.Substring(c, 1) <= "z" Then
                                                                                                        g3.DrawString(bnox2.Substring(c, 1), fonttype3, Brushes.Black, xx + iti + 5 + 15 * c, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(bnox2.Substring(c, 1), fonttype1, Brushes.Black, xx + iti + 5 + 15 * c, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next
                                                                                                ' For 1/12, ygoma is 31, the bar runs from 5 to 44
                                                                                                ' pixels past iti, and iti moves 43 pixels and kosuu
                                                                                                ' 3 units.
                                                                                                Dim ygoma As Integer = bnox2.ToString.Length * 13 + 5
                                                                                                g3.DrawLine(pen1b, xx + iti + 5, 25 + yy - 12, xx + iti + ygoma + 13, 25 + yy - 12)
                                                                                                iti = iti + ygoma + 7 + 5
                                                                                                kosuu = kosuu + bnox2.ToString.Length + 1
                                                                                            Else
                                                                                                ' Numerator at least as long: the denominator moves
                                                                                                ' right by bb plus boxka, and the bar takes 14
                                                                                                ' pixels per numerator character plus 5, plus gxx.
                                                                                                Dim bb As Integer = (bnox1.ToString.Length - bnox2.ToString.Length) * 7
                                                                                                ' gx starts at the fraction's left edge with no bb,
                                                                                                ' since here the numerator is the wider part.
                                                                                                Dim gx As Integer = xx + iti + 5
                                                                                                Dim gxx As Integer = 0
                                                                                                Dim bgx1 As Integer = 0
                                                                                                Dim bgx2 As Integer = 0
                                                                                                Dim gbox1moji As Integer = 0
                                                                                                Dim boxka As Integer = 0
                                                                                                For c = 0 To bnox1.Length - 1
                                                                                                    If bnox1.Substring(c, 1) = "√" Then
                                                                                                        ' Unlike the shorter-numerator branch, the sign is
                                                                                                        ' drawn at gx with no bb, and the radicand begins 17
                                                                                                        ' pixels after it.
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, gx, yy - 12)
                                                                                                        bgx1 = gx + 15 + 5
                                                                                                        gx = gx + 15 + 2
                                                                                                        gxx = 6
                                                                                                        boxka = 2
                                                                                                    Else
                                                                                                        If bnox1.Substring(c, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, gx, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, gx, yy - 4)
                                                                                                            gx = gx + 14
                                                                                                        Else
                                                                                                            If bnox1.Substring(c, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, gx + 4, yy - 12)
                                                                                                                gx = gx + 10
                                                                                                            Else
                                                                                                                If bnox1.Substring(c, 1) >= "a" And bnox1.Substring(c, 1) <= "z" Then
                                                                                                                    ' Numerator letters here sit at yy - 15, 3 pixels
                                                                                                                    ' above the other numerator characters at yy - 12.
                                                                                                                    g3.DrawString(bnox1.Substring(c, 1), fonttype3, Brushes.Black, gx, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(bnox1.Substring(c, 1), fonttype1, Brushes.Black, gx, yy - 12)
                                                                                                                End If
                                                                                                                gx = gx + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                        If gxx = 6 Then
                                                                                                            If bnox1.Substring(c, 1) = "+" Or bnox1.Substring(c, 1) = "-" Then gbox1moji = gx + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' The overline stops at the last + or - after the
                                                                                                ' root sign, or at the end of the numerator, as in
                                                                                                ' gyou2.
                                                                                                If gxx = 6 Then
                                                                                                    bgx2 = gx + 5
                                                                                                    If bgx2 > gbox1moji And gbox1moji > 0 Then
                                                                                                        g3.DrawLine(pen1b, bgx1, yy - 11, gbox1moji, yy - 11)
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, bgx1, yy - 11, bgx2, yy - 11)
                                                                                                    End If
                                                                                                End If

                                                                                                ' Denominator slots are 15 pixels apart, shifted
                                                                                                ' right by bb and by boxka's 2 pixels when the
                                                                                                ' numerator holds a root. Letters sit 3 pixels
                                                                                                ' higher than other characters.
                                                                                                For c = 0 To bnox2.Length - 1
                                                                                                    If bnox2.Substring(c, 1) >= "a" And bnox2.Substring(c, 1) <= "z" Then
                                                                                                        g3.DrawString(bnox2.Substring(c, 1), fonttype3, Brushes.Black, xx + iti + 5 + bb + boxka + 15 * c, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(bnox2.Substring(c, 1), fonttype1, Brushes.Black, xx + iti + 5 + bb + boxka + 15 * c, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next

                                                                                                ' For √2 over 3, gxx is 6 and ygoma is 2 * 14 + 5 =
                                                                                                ' 33. The bar ends 33 + 7 + 6 = 46 pixels past iti,
                                                                                                ' and iti moves 46 pixels and kosuu 3 units.
                                                                                                Dim ygoma As Integer = bnox1.ToString.Length * 14 + 5
                                                                                                g3.DrawLine(pen1b, xx + iti + 5, 25 + yy - 12, xx + iti + ygoma + 7 + gxx, 25 + yy - 12)
                                                                                                iti = iti + ygoma + 7 + 5 + gxx - 5
                                                                                                kosuu = kosuu + bnox1.ToString.Length + 1
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Else
                                                                                    ' Plain characters use gyou2's widths. For example,
                                                                                    ' "12=3" is four one-byte characters, so iti moves
                                                                                    ' 56 pixels and kosuu 4 units.
                                                                                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + iti, yy)
                                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                        iti = iti + 14
                                                                                        kosuu = kosuu + 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "°" Then
                                                                                            iti = iti + 12
                                                                                        Else
                                                                                            iti = iti + 28
                                                                                        End If
                                                                                        kosuu = kosuu + 2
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

            ' Same break rule as gyou2: 2 * su units or 27 * su pixels, then 40 pixels down.
            If kosuu >= su * 2 Or iti > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The punctuation that follows a wrap point is drawn into img3 at the current
                    ' iti, past the token that caused the wrap. It is consumed with the current
                    ' character and adds no width.
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + iti, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                Dim sinhen As Integer = iti
                kosuu = 0
                yy = yy + gyoku
                iti = 0
            End If
            st = st.Remove(0, 1)
        Next
        g22.Dispose()
        img22.Dispose()
    End Sub

    ''' <summary>
    ''' Walks a string with the same token rules and line breaks as gyou2 but draws nothing on the
    ''' sheet. It returns iti at the last half-width comma, which is the comma's distance in pixels
    ''' from the start of the line it falls on. It returns 0 when there is no comma or when the
    ''' comma opens a line. xx and yy have no effect on the result.
    ''' </summary>
    Function GyouItiEnd(xx As Integer, yy As Integer, st As String, su As Integer) As Integer
        ' The bracket branches below draw only on this scratch bitmap, which is never pasted.
        ' Measuring therefore leaves img and img3 untouched.
        Dim img22 = New Bitmap(50, 100)
        Dim g22 = Graphics.FromImage(img22)
        ' Widths do not depend on jnhj. Þ and Ý add no pixels or units, and ß and á in a
        ' denominator count like any other denominator character.
        Dim jnhj As Boolean = False
        Dim gyoku As Integer = 40
        yy = yy + 12
        Dim iti As Integer = 0
        Dim kosuu As Integer = 0
        ' kinxi is first assigned at a half-width comma, and before that it holds the 0 that VB
        ' gives an Integer local. With no comma the function returns 0. A comma at the very start
        ' of st or of a wrapped line also gives 0, because iti is 0 there.
        Dim kinxi As Integer
        ' The loop count is fixed from the starting length, as in gyou2, and the same padding
        ' keeps st supplied.
        For i = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                jnhj = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    jnhj = False
                Else
                    ' Letter widths are gyou2's: 22 pixels for m and w, 15 for any other letter,
                    ' and one unit each.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            iti = iti + 22
                        Else
                            iti = iti + 15
                        End If
                        kosuu = kosuu + 1
                    Else
                        ' The comma records the current offset, then takes 14 pixels and 1 unit as
                        ' gyou2 gives it.
                        If Strings.Left(st, 1) = "," Then
                            kinxi = iti
                            iti = iti + 14
                            kosuu = kosuu + 1
                        Else
                            ' $ runs measure 32 pixels and one unit per enclosed character. The
                            ' same space padding keeps the fixed pass count supplied, and a
                            ' missing closing $ throws here as well.
                            If Strings.Left(st, 1) = "$" Then
                                st = st.Remove(0, 1) & "   "
                                Dim le As Integer = st.IndexOf("$")
                                Dim box As String
                                box = Strings.Left(st, le)
                                Dim box03 As String = ""
                                For j = 1 To box.Length + 2
                                    box03 &= " "
                                Next
                                st = st.Remove(0, le) & box03
                                iti = iti + box.Length * 32
                                kosuu = kosuu + box.Length
                            Else
                                ' Ò, Ó, ~ and ¡ each measure 12 pixels and one unit, whether gyou2
                                ' draws them raised or on the line.
                                If Strings.Left(st, 1) = "Ò" Then
                                    iti = iti + 12
                                    kosuu = kosuu + 1
                                Else
                                    If Strings.Left(st, 1) = "Ó" Then
                                        iti = iti + 12
                                        kosuu = kosuu + 1
                                    Else
                                        If Strings.Left(st, 1) = "~" Then
                                            iti = iti + 12
                                            kosuu = kosuu + 1
                                        Else
                                            If Strings.Left(st, 1) = "¡" Then
                                                iti = iti + 12
                                                kosuu = kosuu + 1
                                            Else
                                                ' Brackets measure 11 pixels for ( and { and 12 for
                                                ' ) and }, one unit each, matching gyou2's advances.
                                                If Strings.Left(st, 1) = "Í" Then
                                                    g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g22.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                                    iti = iti + 11
                                                    kosuu = kosuu + 1
                                                Else
                                                    If Strings.Left(st, 1) = "Ì" Then
                                                        g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                        g22.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                        iti = iti + 14 - 5 + 3
                                                        kosuu = kosuu + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ú" Then
                                                            g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                            g22.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                            iti = iti + 11
                                                            kosuu = kosuu + 1
                                                        Else
                                                            If Strings.Left(st, 1) = "Ù" Then
                                                                g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                                g22.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                                iti = iti + 14 - 5 + 3
                                                                kosuu = kosuu + 1

                                                            Else
                                                                ' The root adds 19 pixels for the sign plus the
                                                                ' radicand widths used by gyou2; no overline width
                                                                ' is added.
                                                                If Strings.Left(st, 1) = "&" Then
                                                                    st = st.Remove(0, 1) & "   "
                                                                    Dim le As Integer = st.IndexOf("&")
                                                                    Dim box As String
                                                                    box = Strings.Left(st, le)
                                                                    Dim box03 As String = ""
                                                                    For j = 1 To box.Length + 2
                                                                        box03 &= " "
                                                                    Next
                                                                    st = st.Remove(0, le) & box03
                                                                    iti = iti + 19
                                                                    kosuu = kosuu + 1
                                                                    Dim strrule As String = box
                                                                    For k = 1 To box.Length
                                                                        If Strings.Left(strrule, 1) >= "a" And Strings.Left(strrule, i) < "{" Then
                                                                            If Strings.Left(strrule, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                                iti = iti + 18
                                                                            Else
                                                                                iti = iti + 18
                                                                            End If
                                                                            kosuu = kosuu + 1

                                                                        Else
                                                                            If Strings.Left(strrule, 1) = "^" Then
                                                                                iti = iti + 10
                                                                                kosuu = kosuu + 1
                                                                            Else
                                                                                If Strings.Left(strrule, 1) >= "'" And Strings.Left(strrule, 1) < ":" Then
                                                                                    iti = iti + 15
                                                                                    kosuu = kosuu + 1
                                                                                Else
                                                                                    iti = iti + 23
                                                                                    kosuu = kosuu + 1
                                                                                End If
                                                                            End If
                                                                        End If
                                                                        strrule = strrule.Remove(0, 1)
                                                                    Next
                                                                Else
                                                                    ' @ runs measure 16 pixels and one unit per enclosed
                                                                    ' character.
                                                                    If Strings.Left(st, 1) = "@" Then
                                                                        st = st.Remove(0, 1) & "   "
                                                                        Dim le As Integer = st.IndexOf("@")
                                                                        Dim box As String
                                                                        box = Strings.Left(st, le)
                                                                        Dim box03 As String = ""
                                                                        For j = 1 To box.Length + 2
                                                                            box03 &= " "
                                                                        Next
                                                                        st = st.Remove(0, le) & box03
                                                                        iti = iti + box.Length * 16
                                                                        kosuu = kosuu + box.Length
                                                                    Else
                                                                        ' ¢ runs measure 16 pixels per enclosed character.
                                                                        ' The arc gyou2 draws over them adds nothing to the
                                                                        ' width.
                                                                        If Strings.Left(st, 1) = "¢" Then
                                                                            st = st.Remove(0, 1) & "   "
                                                                            Dim le As Integer = st.IndexOf("¢")
                                                                            Dim box As String
                                                                            box = Strings.Left(st, le)
                                                                            Dim box03 As String = ""
                                                                            For j = 1 To box.Length + 2
                                                                                box03 &= " "
                                                                            Next
                                                                            st = st.Remove(0, le) & box03
                                                                            If box.Length = 2 Then
                                                                            Else
                                                                            End If
                                                                            iti = iti + box.Length * 16
                                                                            kosuu = kosuu + box.Length
                                                                        Else
                                                                            ' Æ measures 17 pixels and one unit. The ^ checked
                                                                            ' next measures 12.
                                                                            If Strings.Left(st, 1) = "Æ" Then
                                                                                iti = iti + 17
                                                                                kosuu = kosuu + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "^" Then
                                                                                    iti = iti + 12
                                                                                    kosuu = kosuu + 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ò" Then
                                                                                        iti = iti + 12
                                                                                        kosuu = kosuu + 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "Ó" Then
                                                                                            iti = iti + 12
                                                                                            kosuu = kosuu + 1
                                                                                        Else
                                                                                            ' Fraction widths match gyou2: 2 pixels first, then
                                                                                            ' ygoma + 12 when the numerator is shorter, or ygoma
                                                                                            ' + 7 + gxx otherwise.
                                                                                            If Strings.Left(st, 1) = "#" Then
                                                                                                st = st.Remove(0, 1) & "  "
                                                                                                Dim lee As Integer = st.IndexOf("/")
                                                                                                Dim bnox1 As String
                                                                                                bnox1 = Strings.Left(st, lee)
                                                                                                st = st.Remove(0, lee + 1) & "                   　  "
                                                                                                lee = st.IndexOf("#")
                                                                                                Dim bnox2 As String
                                                                                                bnox2 = Strings.Left(st, lee)
                                                                                                st = st.Remove(0, lee) & "                    　 "
                                                                                                iti = iti + 2
                                                                                                ' #0/7# adds 2 + 15 = 17 pixels and one unit.
                                                                                                ' #12/1#, caught by the over-1 test, adds 2 + 30 =
                                                                                                ' 32 pixels and 2 units, measuring the numerator at
                                                                                                ' 15 per character.
                                                                                                If bnox1 = "0" Then
                                                                                                    iti = iti + 15
                                                                                                    kosuu = kosuu + 1
                                                                                                Else
                                                                                                    If bnox2 = "1" Then
                                                                                                        iti = iti + bnox1.Length * 15
                                                                                                        kosuu = kosuu + bnox1.ToString.Length
                                                                                                    Else
                                                                                                        ' In this branch the advance is ygoma + 12, computed
                                                                                                        ' from the denominator length alone. #1/12# adds 2 +
                                                                                                        ' 31 + 12 = 45 pixels and 3 units.
                                                                                                        If bnox1.ToString.Length < bnox2.ToString.Length Then
                                                                                                            Dim bb As Integer = (bnox2.ToString.Length - bnox1.ToString.Length) * 7
                                                                                                            Dim gx As Integer = xx + iti + 5
                                                                                                            Dim gxx As Integer = 0
                                                                                                            Dim bgx1 As Integer = 0
                                                                                                            Dim bgx2 As Integer = 0
                                                                                                            Dim gbox1moji As Integer = 0
                                                                                                            Dim boxka As Integer = 0
                                                                                                            For c = 0 To bnox1.Length - 1
                                                                                                                If bnox1.Substring(c, 1) = "√" Then
                                                                                                                    bgx1 = gx + 15 + 5
                                                                                                                    gx = gx + 15 + 2
                                                                                                                    gxx = 6
                                                                                                                    boxka = 2
                                                                                                                    Dim bx As Integer = gx
                                                                                                                    Dim kb As Integer = bnox1.Length - bnox1.IndexOf("√")
                                                                                                                Else
                                                                                                                    If bnox1.Substring(c, 1) = "Æ" Then
                                                                                                                        gx = gx + 14
                                                                                                                    Else
                                                                                                                        If bnox1.Substring(c, 1) = "^" Then
                                                                                                                            gx = gx + 10
                                                                                                                        Else
                                                                                                                            If bnox1.Substring(c, 1) >= "a" And bnox1.Substring(c, 1) <= "z" Then
                                                                                                                            Else
                                                                                                                            End If
                                                                                                                            gx = gx + 14
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                    If gxx = 6 Then
                                                                                                                        If bnox1.Substring(c, 1) = "+" Or bnox1.Substring(c, 1) = "-" Then gbox1moji = gx + 5 - 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next
                                                                                                            If bnox1.IndexOf("√") > 0 Then
                                                                                                            End If
                                                                                                            For c = 0 To bnox2.Length - 1
                                                                                                                If bnox2.Substring(c, 1) >= "a" And bnox2.Substring(c, 1) <= "z" Then
                                                                                                                Else
                                                                                                                    If bnox2.Substring(c, 1) = "^" Then
                                                                                                                    Else
                                                                                                                        If bnox2.Substring(c, 1) = "ß" Then
                                                                                                                            jnhj = True
                                                                                                                        Else
                                                                                                                            If bnox2.Substring(c, 1) = "á" Then
                                                                                                                                jnhj = True
                                                                                                                            Else
                                                                                                                                If jnhj = False Then
                                                                                                                                Else
                                                                                                                                End If
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next
                                                                                                            Dim ygoma As Integer = bnox2.ToString.Length * 13 + 5

                                                                                                            iti = iti + ygoma + 7 + 5
                                                                                                            kosuu = kosuu + bnox2.ToString.Length + 1
                                                                                                        Else
                                                                                                            ' The advance in this branch depends only on the two
                                                                                                            ' lengths and on gxx, which the walk below sets to 6
                                                                                                            ' when the numerator holds a root sign.
                                                                                                            Dim bb As Integer = (bnox1.ToString.Length - bnox2.ToString.Length) * 7
                                                                                                            Dim gx As Integer = xx + iti + 5
                                                                                                            Dim gxx As Integer = 0
                                                                                                            Dim bgx1 As Integer = 0
                                                                                                            Dim bgx2 As Integer = 0
                                                                                                            Dim gbox1moji As Integer = 0
                                                                                                            Dim boxka As Integer = 0
                                                                                                            For c = 0 To bnox1.Length - 1
                                                                                                                If bnox1.Substring(c, 1) = "√" Then
                                                                                                                    bgx1 = gx + 15 + 5
                                                                                                                    gx = gx + 15 + 2
                                                                                                                    gxx = 6
                                                                                                                    boxka = 2
                                                                                                                Else
                                                                                                                    If bnox1.Substring(c, 1) = "Æ" Then
                                                                                                                        gx = gx + 14
                                                                                                                    Else
                                                                                                                        If bnox1.Substring(c, 1) = "^" Then
                                                                                                                            gx = gx + 10
                                                                                                                        Else
                                                                                                                            If bnox1.Substring(c, 1) >= "a" And bnox1.Substring(c, 1) <= "z" Then
                                                                                                                            Else
                                                                                                                            End If
                                                                                                                            gx = gx + 14
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                    If gxx = 6 Then
                                                                                                                        If bnox1.Substring(c, 1) = "+" Or bnox1.Substring(c, 1) = "-" Then gbox1moji = gx + 5 - 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next
                                                                                                            If gxx = 6 Then
                                                                                                                bgx2 = gx + 5
                                                                                                                If bgx2 > gbox1moji And gbox1moji > 0 Then
                                                                                                                Else
                                                                                                                End If
                                                                                                            End If
                                                                                                            For c = 0 To bnox2.Length - 1
                                                                                                                If bnox2.Substring(c, 1) >= "a" And bnox2.Substring(c, 1) <= "z" Then
                                                                                                                Else
                                                                                                                    If bnox2.Substring(c, 1) = "^" Then
                                                                                                                    Else
                                                                                                                        If bnox2.Substring(c, 1) = "ß" Then
                                                                                                                            jnhj = True
                                                                                                                        Else
                                                                                                                            If bnox2.Substring(c, 1) = "á" Then
                                                                                                                                jnhj = True
                                                                                                                            Else
                                                                                                                                If jnhj = False Then
                                                                                                                                Else
                                                                                                                                End If
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Next
                                                                                                            Dim ygoma As Integer = bnox1.ToString.Length * 14 + 5
                                                                                                            ' #12/3# adds 2 + 33 + 7 = 42 pixels and 3 units.
                                                                                                            ' #√2/3# sets gxx to 6 and adds 2 + 46 = 48 pixels.
                                                                                                            iti = iti + ygoma + 7 + 5 + gxx - 5
                                                                                                            kosuu = kosuu + bnox1.ToString.Length + 1
                                                                                                        End If
                                                                                                    End If
                                                                                                End If
                                                                                            Else
                                                                                                ' Plain characters use gyou2's widths: 14 pixels for
                                                                                                ' one Shift_JIS byte, 28 for two, 12 for °.
                                                                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                    iti = iti + 14
                                                                                                    kosuu = kosuu + 1
                                                                                                Else
                                                                                                    If Strings.Left(st, 1) = "°" Then
                                                                                                        iti = iti + 12
                                                                                                    Else
                                                                                                        iti = iti + 28
                                                                                                    End If
                                                                                                    kosuu = kosuu + 2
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

            ' Same break rule as gyou2. iti returns to 0 on each new line, which is why the result
            ' is relative to its own line.
            If kosuu >= su * 2 Or iti > 27 * su Then
                ' When a half-width comma is the character right after a wrap point, this branch
                ' removes it together with the current character, so it never reaches the comma
                ' test. That comma is not recorded in kinxi.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                Dim sinhen As Integer = iti
                kosuu = 0
                yy = yy + gyoku
                iti = 0
            End If
            st = st.Remove(0, 1)
        Next
        g22.Dispose()
        img22.Dispose()
        ' kinxi is not cleared on a line break, so a comma on an earlier line stays the answer
        ' until a later comma replaces it.
        Return kinxi
    End Function
    ''' <summary>
    ''' Copies the quiz data from Form121, draws the whole answer sheet into img once, and shows it.
    ''' Form121's arrays must have at least 121 elements. The copy is taken only here, so later
    ''' edits on Form121 do not reach this sheet.
    ''' </summary>
    Private Sub Form125_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The four fonttype fields stay Nothing until set here, and every drawing call below uses
        ' them, so this choice must come before any gyou2 call. RadioButton1 picks the bold set;
        ' otherwise the regular set is used.
        If Form121.RadioButton1.Checked Then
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
        ' Indexes 0 to 120 are copied, matching the arrays' 121 elements.
        For ii = 0 To 120
            mondai(ii) = Form121.mondai(ii)
            moniti(ii) = Form121.moniti(ii)
            monstkota0(ii) = Form121.monstkota0(ii)
            monstkota1(ii) = Form121.monstkota1(ii)
            monstkota2(ii) = Form121.monstkota2(ii)
            monkotas(ii) = Form121.monkotas(ii)
        Next
        ' A new Bitmap starts fully transparent. Filling it white gives the printed and copied
        ' image a white background.
        g.FillRectangle(Brushes.White, 0, 0, 1310, 1940)
        ' First block: three columns at x = 0, 435 and 870 hold problems 1-8, 9-16 and 17-23, in
        ' rows 50 pixels apart from y = 0. Problem and answer share one string joined by =,
        ' labelled k + 514, so k = 1 reads "515. ". A Nothing entry joins as an empty string here.
        For k = 1 To 8
            ' For k = 3 the call draws at (0, 100), and the label "517. " alone takes 70 pixels
            ' and 5 units. With su = 30, a wrap comes at 60 units or past 810 pixels, and the
            ' second line lands 40 pixels down, 10 above the next row.
            gyou2(0, 50 * (k - 1), (k + 514).ToString & ". " & mondai(k) & "=" & monkotas(k), 30)
        Next
        For k = 9 To 16
            ' k = 9 starts the second column at (435, 0) with label 523. k = 16 ends it at y = 350
            ' with label 530.
            gyou2(435, 50 * (k - 9), (k + 514).ToString & ". " & mondai(k) & "=" & monkotas(k), 30)
        Next
        For k = 17 To 23
            ' k = 17 starts the third column at (870, 0) with label 531. Its seven rows end at y =
            ' 300 for k = 23, labelled 537.
            gyou2(870, 50 * (k - 17), (k + 514).ToString & ". " & mondai(k) & "=" & monkotas(k), 30)
        Next
        ' Second block: starts 600 pixels down, 14 rows on the left and 13 on the right.
        Dim gyu As Integer = 600
        ' Problem k + 30 goes at x = 0 or 650 with label k + 600, so k = 1 reads "601. " and shows
        ' mondai(31). Its answer is drawn separately, 400 pixels further right. monkotas is passed
        ' on its own, so entries 31 to 57 must not be Nothing, or gyou2 throws on st.Length.
        For k = 1 To 14
            ' k = 14 puts the last left row at y = 600 + 650 = 1250. That row is labelled 614 and
            ' shows mondai(44).
            gyou2(0, 50 * (k - 1) + gyu, (k + 600).ToString & ". " & mondai(k + 30), 30)
            ' Answers in the left half start at x = 400, so the label and problem text, which
            ' start at x = 0, have 400 pixels before the answer begins.
            gyou2(400, 50 * (k - 1) + gyu, monkotas(k + 30), 30)
        Next
        For k = 15 To 27
            ' k = 15 starts the right half at (650, 600) with label 615 and mondai(45). k = 27
            ' ends it at y = 1200 with label 627 and mondai(57).
            gyou2(650, 50 * (k - 15) + gyu, (k + 600).ToString & ". " & mondai(k + 30), 30)
            ' x = 1050 is 400 pixels right of the right half's problem column, the same gap as on
            ' the left.
            gyou2(1050, 50 * (k - 15) + gyu, monkotas(k + 30), 30)
        Next
        ' The PictureBox shows img itself. Printing and the clipboard copy take the image back
        ' from PictureBox1.Image.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks before copying the shown sheet to the clipboard.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' The question box has an empty caption and an information icon. Only Yes goes on to the
        ' copy and the confirmation message that follows it.
        Dim r As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If r = System.Windows.Forms.DialogResult.Yes Then
            With PictureBox1
                If Not (.Image Is Nothing) Then
                    ' True keeps the image on the clipboard after the program exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
