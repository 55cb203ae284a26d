' Lays out a two-half worksheet on one 1310 by 1940 bitmap. When the form loads it takes problem
' strings, the six chosen problem numbers and option settings from Form11. It draws the questions
' above y = 1040 and the same problems with their answers below, then shows the bitmap in
' PictureBox1. Problem strings carry single-character markers that gyou2 (onto the sheet) and
' gyou23 (onto img3) walk in order, drawing fractions, roots, exponents, tall brackets and spans
' and wrapping lines by width. Form16_Load must pick the fonttype fonts before any rendering.
' Button1 prints the picture on one page, and clicking the picture offers a clipboard copy.
Imports System.Drawing.Printing
Imports System.Windows.Forms

Public Class Form16

    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The worksheet itself. Every drawing call in Form16_Load, gyou2 and gkakko goes through g
    ''' onto this bitmap, which becomes PictureBox1.Image and so is what gets printed and copied.
    ''' Rows 0 to 1039 hold the question half and rows from 1040 down hold the answer half.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 (300 by 600) and its Graphics g3 are the target of gyou23 and kakko. Drawing there
    ''' leaves the worksheet bitmap and PictureBox1 unchanged.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fixed fonts. Form16_Load points the fonttype fields at some of these: the size 20 body font
    ''' (fnt or its bold fntb), the size 12 font for small exponent digits (fntt or fnttb), the size
    ''' 22 italic letter font (fntcc or fntccb) and the size 40 title font. The roots drawn by
    ''' gyou23 use fntcc and fnt directly, and the "$" spans use fnti.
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
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Italic Or FontStyle.Bold)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    Dim pen1b As Pen = New Pen(Color.Black, 1)
    Dim pen2b As Pen = New Pen(Color.Black, 2)
    Dim pen3b As Pen = New Pen(Color.Black, 3)
    Dim pen4b As Pen = New Pen(Color.Black, 4)
    Dim hpen As Pen = New Pen(Color.Black, 1)
    Dim npen As Pen = New Pen(Color.Black, 1)
    Dim pen1r As Pen = New Pen(Color.Red, 1)
    Dim rnd As New Random

    ''' <summary>
    ''' Filled from Form11 in Load, indices 0 to 100. Only moniti(1) and moniti(10) are read here.
    ''' moniti(1) selects the layout: 1 draws inline problems with "=" answer lines and 4 draws
    ''' three-part problems split on backslashes. For any other value only the titles and name boxes
    ''' appear. moniti(10) = 3 lengthens the layout-4 rule by 30 px.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Answer text for layout 4. It is indexed by the same problem numbers as mondai and drawn only
    ''' on the answer half, just under each problem's rule.
    ''' </summary>
    Public monkotas(100) As String

    ''' <summary>
    ''' Problem strings in the markup that gyou2 reads. Index 0 is a heading drawn above the six
    ''' problems, and the problems are picked by the numbers in sw. The array has 121 slots, but
    ''' Load copies only 0 to 100 from Form11.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Answer steps for layout 1. Slots n, n + 10 and n + 20 give up to three "=" lines for problem
    ''' n. A problem number above 80 therefore indexes past slot 100 and throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Set once in Form16_Load from Form11.RadioButton1: fonttype1 for body glyphs, fonttype2 for
    ''' small exponent digits, fonttype3 for italic letters and fonttype4 for the title. They are
    ''' Nothing until then, and DrawString with a Nothing font throws, so gyou2 and gyou23 must not
    ''' run before Load has chosen them.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font


    ''' <summary>
    ''' Byte count of the text in Shift_JIS. The renderers call it on one character at a time. A
    ''' result of 1, equal to the character count, marks a half-width character that takes one width
    ''' unit; a result of 2 marks a full-width character that takes two.
    ''' </summary>
    Public Shared Function LenB(stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter. For example,
    ''' sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab". A negative iLength makes the
    ''' Substring start past the end and throws; a Nothing string throws on .Length.
    ''' </summary>
    Public Shared Function sRight(stTarget As String, iLength As Integer) As String
        If iLength > stTarget.Length Then
            Return stTarget
        End If
        Return stTarget.Substring(stTarget.Length - iLength)

    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter, so
    ''' sLeft("abcde", 2) gives "ab". A negative iLength reaches Substring and throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sLeft(stTarget As String, iLength As Integer) As String
        If iLength > stTarget.Length Then
            Return stTarget
        End If
        Return stTarget.Substring(0, iLength)
    End Function

    ''' <summary>
    ''' Both dialogs are bound to the same PrintDocument, so the printer chosen in the first and the
    ''' page settings confirmed in the second apply to one job. pd_PrintPage is attached before any
    ''' dialog opens, so the job draws PictureBox1's image when Print runs.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        Dim pdl As New PrintDialog()
        pdl.Document = pd
        Dim psd As New PageSetupDialog
        psd.Document = pd
        ' Margins are in hundredths of an inch, so 150 is 1.5 inch on each side. They are set
        ' before the page-setup dialog opens, so they are the starting values it shows, and
        ' pd_PrintPage fits the image inside the MarginBounds that follow from them.
        psd.PageSettings.Margins.Top = 150
        psd.PageSettings.Margins.Bottom = 150
        psd.PageSettings.Margins.Right = 150
        psd.PageSettings.Margins.Left = 150

        ' The printer dialog comes first and page setup second. Print is reached only when both
        ' return OK; cancelling either one ends the handler without printing.
        If pdl.ShowDialog() = DialogResult.OK Then
            If psd.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        End If

    End Sub
    Private Sub pd_PrintPage(sender As Object, e As PrintPageEventArgs)
        ' The sheet is scaled to fit the margin rectangle, keeping its 1310:1940 shape. The whole
        ' image goes on a single page.
        Dim r As Rectangle = e.MarginBounds
        ' The image is read from the picture box, which holds the worksheet once Form16_Load has
        ' finished. If no image were set, pimg.Width would throw here.
        Dim pimg As Image = Me.PictureBox1.Image
        ' VB's / is floating-point division, so the ratios are not truncated. Example: margin
        ' bounds of 550 by 800 give 550/1310 ≈ 0.420 and 800/1940 ≈ 0.412. The smaller ratio wins,
        ' so the image is drawn 540 by 800 from the margin's top-left corner.
        Dim scale As Double = Math.Min(r.Width / pimg.Width, r.Height / pimg.Height)
        r = New Rectangle(r.X, r.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        e.Graphics.DrawImage(Me.PictureBox1.Image, r)
        e.HasMorePages = False
    End Sub


    ''' <summary>
    ''' Draws a curly brace stretched to height bai onto img3. The brace is rendered in fntc into a
    ''' white 30 by 60 scratch bitmap, then DrawImage scales it to 30 wide and bai tall, so bai =
    ''' 120 doubles it. The scratch bitmap's white background is copied too, covering whatever lay
    ''' under that 30 by bai box.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img1 As New Bitmap(30, 60)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        g1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g1.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The -10 and -13 shift puts the scaled box's top-left corner up and left of (xx, yy), so
        ' callers pass roughly where the glyph should appear rather than the box corner.
        g3.DrawImage(img1, xx - 10, yy - 13, 30, bai)
        g1.Dispose()
        img1.Dispose()

    End Sub
    ''' <summary>
    ''' Draws the same stretched brace as kakko, but through g onto the worksheet bitmap instead of
    ''' img3, with the same -10/-13 placement and white box.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img1 As New Bitmap(30, 60)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        g1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g1.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img1, xx - 10, yy - 13, 30, bai)
        g1.Dispose()
        img1.Dispose()

    End Sub


    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)

        ' kazu is the pixel offset from xx on the current line, kai the width count in half-width
        ' units and den the line pitch. tk, sa, ue, shita, mae, nsa, ad, sh and the heisura pair
        ' hold positions while one fraction is laid out; the fraction branches reset them to 0
        ' each time.
        Dim den, kazu, kai, ad, tk, ue, shita, mae, sa, sh, nsa As Integer
        Dim moji, moji1, moji2 As String
        Dim heisura1, heisura2 As Integer

        ' Scratch surface for the tall brackets. It is refilled with white before each use and
        ' disposed at the end of the call.
        Dim img As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img)
        ' ruiji is turned on by the Þ marker or by a root inside a denominator, and turned off by
        ' Ý. While it is on, plain denominator characters are drawn 4 px lower (yy + 15 instead of
        ' yy + 11). It is local to this call, so once set it stays on for every later fraction in
        ' the same string unless a Ý follows.
        Dim ruiji As Boolean = False
        ' Line pitch and start offset. The first line's text origin is y + 12 and each wrap adds
        ' 40, so a three-line string has origins at y + 12, y + 52 and y + 92.
        den = 40
        yy = 12 + yy
        kazu = 0
        kai = 0

        ' A VB For evaluates its limit once, so the pass count is fixed at the string's length on
        ' entry. Each pass handles the element at the front of st and removes it at the bottom.
        ' Markers that swallow a whole span append spaces, so st keeps enough characters for the
        ' remaining passes; any padding that is reached is drawn as blanks by the plain-character
        ' branch.
        For i = 1 To st.Length
            ' Þ and Ý draw nothing and do not advance kazu or kai. They only switch ruiji, so they
            ' take up no width on the line.
            If Strings.Left(st, 1) = "Þ" Then
                ruiji = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    ruiji = False
                Else
                    ' Letters a to z are drawn in the italic fonttype3, 4 px above the plain-text
                    ' baseline (yy - 4). Each has a fixed advance of 22 px for the wide m and w
                    ' and 15 px for the others, and counts one width unit.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + kazu, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            kazu = kazu + 22
                        Else
                            kazu = kazu + 15
                        End If
                        kai = kai + 1
                    Else
                        ' A "$...$" span is drawn in one DrawString call in the italic fnti,
                        ' advancing 32 px and one width unit per character; "$ab$" moves kazu by
                        ' 64 and kai by 2. If the closing $ is missing, IndexOf returns -1 and
                        ' Strings.Left throws.
                        If Strings.Left(st, 1) = "$" Then
                            st = st.Remove(0, 1) + "   "
                            tk = st.IndexOf("$")
                            moji = Strings.Left(st, tk)
                            moji1 = ""
                            For k = 1 To moji.Length + 2
                                moji1 = moji1 + " "
                            Next
                            ' After this cut the closing $ is at the front of st, and the removal
                            ' at the bottom of the pass takes it. Counting both paddings (3
                            ' spaces, then moji.Length + 2), st ends each span pass 3 characters
                            ' longer than before, even though the whole span was consumed.
                            st = st.Remove(0, tk) + moji1

                            g.DrawString(moji, fnti, Brushes.Black, xx + kazu + 3, yy)

                            kazu = kazu + moji.Length * 32
                            kai = kai + moji.Length

                        Else
                            ' Ò and Ó draw a small raised 2 or 3 (12 px above the line) as an
                            ' exponent, while ~ and ¡ draw a small 3 or 4 level with the line.
                            ' Each advances 12 px and counts one unit.
                            If Strings.Left(st, 1) = "Ò" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + kazu + 3, yy - 12)
                                kazu = kazu + 12
                                kai = kai + 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + kazu + 3, yy - 12)
                                    kazu = kazu + 12
                                    kai = kai + 1
                                Else
                                    If Strings.Left(st, 1) = "~" Then
                                        g.DrawString("3", fonttype2, Brushes.Black, xx + kazu + 3, yy)
                                        kazu = kazu + 12
                                        kai = kai + 1
                                    Else
                                        If Strings.Left(st, 1) = "¡" Then
                                            g.DrawString("4", fonttype2, Brushes.Black, xx + kazu + 3, yy)
                                            kazu = kazu + 12
                                            kai = kai + 1

                                        Else
                                            ' Í, Ì, Ú and Ù draw (, ), { and } at double height.
                                            ' The glyph is drawn into the white 50 by 100 scratch
                                            ' bitmap and stretched to 50 by 200, starting 12 px
                                            ' above the line. The -7 and -4 offsets move the glyph
                                            ' left inside the scratch image. Opening brackets
                                            ' advance 11 px and closing ones 12 (14 - 5 + 3). The
                                            ' white background comes along and covers a 50 by 200
                                            ' area.
                                            If Strings.Left(st, 1) = "Í" Then
                                                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                                g.DrawImage(img, xx + kazu + 5, yy - 12, 50, 200)
                                                kazu = kazu + 11
                                                kai = kai + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then
                                                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                    g.DrawImage(img, xx + kazu + 3, yy - 12, 50, 200)
                                                    kazu = kazu + 14 - 5 + 3
                                                    kai = kai + 1

                                                Else
                                                    If Strings.Left(st, 1) = "Ú" Then
                                                        g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                        g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                        g.DrawImage(img, xx + kazu + 5, yy - 12, 50, 200)
                                                        kazu = kazu + 11
                                                        kai = kai + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then
                                                            g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                            g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                            g.DrawImage(img, xx + kazu + 3, yy - 12, 50, 200)
                                                            kazu = kazu + 14 - 5 + 3
                                                            kai = kai + 1
                                                        Else

                                                            ' "&...&" draws a square root: a √ in fnt advancing
                                                            ' 19 px, then each radicand character drawn and
                                                            ' measured on its own, then a bar over the radicand.
                                                            ' A missing closing & makes Strings.Left throw, as
                                                            ' with the other spans.
                                                            If Strings.Left(st, 1) = "&" Then
                                                                st = st.Remove(0, 1) + "   "
                                                                tk = st.IndexOf("&")
                                                                moji = Strings.Left(st, tk)
                                                                moji1 = ""
                                                                For k = 1 To moji.Length + 2
                                                                    moji1 = moji1 + " "
                                                                Next
                                                                st = st.Remove(0, tk) + moji1

                                                                g.DrawString("√", fnt, Brushes.Black, xx + kazu + 3, yy)

                                                                kazu = kazu + 19
                                                                kai = kai + 1
                                                                moji2 = moji
                                                                ' Advances inside the root are 18 px for each letter
                                                                ' (both letter branches add 18), 10 px for ^ drawn
                                                                ' as a small 2, 15 px for characters from the
                                                                ' apostrophe up to 9 (digits, brackets, + - and
                                                                ' similar), and 23 px for anything else such as
                                                                ' full-width characters.
                                                                For k = 1 To moji.Length
                                                                    If Strings.Left(moji2, 1) >= "a" And Strings.Left(moji2, i) < "{" Then
                                                                        g.DrawString(Strings.Left(moji2, 1), fonttype3, Brushes.Black, xx + kazu, yy - 6 + 3)
                                                                        If Strings.Left(moji2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                            kazu = kazu + 18
                                                                        Else
                                                                            kazu = kazu + 18
                                                                        End If
                                                                        kai = kai + 1
                                                                    Else
                                                                        If Strings.Left(moji2, 1) = "^" Then
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + kazu, yy)
                                                                            kazu = kazu + 10
                                                                            kai = kai + 1
                                                                        Else
                                                                            If Strings.Left(moji2, 1) >= "'" And Strings.Left(moji2, 1) < ":" Then
                                                                                g.DrawString(Strings.Left(moji2, 1), fonttype1, Brushes.Black, xx + kazu, yy - 6 + 7)
                                                                                kazu = kazu + 15
                                                                                kai = kai + 1
                                                                            Else
                                                                                g.DrawString(Strings.Left(moji2, 1), fonttype1, Brushes.Black, xx + kazu, yy - 6 + 7)
                                                                                kazu = kazu + 23
                                                                                kai = kai + 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    moji2 = moji2.Remove(0, 1)
                                                                Next
                                                                ' The bar starts 16 px per radicand character back
                                                                ' from the final advance plus 10, and ends 5 px past
                                                                ' it, at yy + 1. Example "&2x&": √ adds 19, "2" adds
                                                                ' 15 and "x" adds 18, so kazu grows by 52 and the
                                                                ' bar runs from kazu - 22 to kazu + 5, relative to
                                                                ' xx.
                                                                g.DrawLine(pen1b, xx + kazu - (moji.Length * 16) + 10, yy + 1, xx + kazu + 5, yy + 1)

                                                            Else
                                                                ' An "@...@" span is drawn verbatim in fonttype1
                                                                ' with one call, advancing a flat 16 px and one unit
                                                                ' per character. Marker characters inside it are
                                                                ' printed rather than interpreted.
                                                                If Strings.Left(st, 1) = "@" Then
                                                                    st = st.Remove(0, 1) + "   "
                                                                    tk = st.IndexOf("@")
                                                                    moji = Strings.Left(st, tk)
                                                                    moji1 = ""
                                                                    For k = 1 To moji.Length + 2
                                                                        moji1 = moji1 + " "
                                                                    Next
                                                                    st = st.Remove(0, tk) + moji1

                                                                    g.DrawString(moji, fonttype1, Brushes.Black, xx + kazu + 3, yy)

                                                                    kazu = kazu + moji.Length * 16
                                                                    kai = kai + moji.Length
                                                                Else
                                                                    ' A "¢...¢" span is drawn with an arc over it.
                                                                    ' DrawArc from 185 degrees sweeping 170 traces the
                                                                    ' upper half of a 10 px high ellipse starting 2 px
                                                                    ' above yy. The arc is 24 px wide for a
                                                                    ' two-character span and 36 px for any other length.
                                                                    ' The advance is 16 px per character.
                                                                    If Strings.Left(st, 1) = "¢" Then
                                                                        st = st.Remove(0, 1) + "   "
                                                                        tk = st.IndexOf("¢")
                                                                        moji = Strings.Left(st, tk)
                                                                        moji1 = ""
                                                                        For k = 1 To moji.Length + 2
                                                                            moji1 = moji1 + " "
                                                                        Next
                                                                        st = st.Remove(0, tk) + moji1

                                                                        g.DrawString(moji, fonttype1, Brushes.Black, xx + kazu + 3, yy)
                                                                        If moji.Length = 2 Then
                                                                            g.DrawArc(pen1b, xx + kazu + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, xx + kazu + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If

                                                                        kazu = kazu + moji.Length * 16
                                                                        kai = kai + moji.Length
                                                                    Else
                                                                        ' Æ stacks + over - 10 px apart to form a plus-minus
                                                                        ' sign 17 px wide, counted as one unit.
                                                                        If Strings.Left(st, 1) = "Æ" Then
                                                                            g.DrawString("+", fonttype1, Brushes.Black, xx + kazu + 3, yy - 2)
                                                                            g.DrawString("-", fonttype1, Brushes.Black, xx + kazu + 3, yy + 8)
                                                                            kazu = kazu + 17
                                                                            kai = kai + 1
                                                                        Else

                                                                            ' Outside fractions and roots, ^ draws a small 2
                                                                            ' level with the line, not raised; Ò is the raised
                                                                            ' form.
                                                                            If Strings.Left(st, 1) = "^" Then
                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + kazu + 3, yy)
                                                                                kazu = kazu + 12
                                                                                kai = kai + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then
                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + kazu + 3, yy - 12)
                                                                                    kazu = kazu + 12
                                                                                    kai = kai + 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then
                                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + kazu + 3, yy - 12)
                                                                                        kazu = kazu + 12
                                                                                        kai = kai + 1
                                                                                    Else
                                                                                        ' "#numerator/denominator#" makes a fraction. The
                                                                                        ' numerator runs up to the first /, and the
                                                                                        ' denominator up to the next #. st is cut so that
                                                                                        ' closing # is at the front, then padded with spaces
                                                                                        ' (one of them full-width) for the fixed loop. If
                                                                                        ' the / or the closing # is missing, IndexOf returns
                                                                                        ' -1 and Strings.Left throws.
                                                                                        If Strings.Left(st, 1) = "#" Then
                                                                                            st = st.Remove(0, 1) + "  "
                                                                                            tk = st.IndexOf("/")
                                                                                            moji1 = Strings.Left(st, tk)

                                                                                            st = st.Remove(0, tk + 1) + "                   　  "
                                                                                            tk = st.IndexOf("#")
                                                                                            moji2 = Strings.Left(st, tk)

                                                                                            st = st.Remove(0, tk) + "                    　 "
                                                                                            ' Every fraction starts 2 px further right. A
                                                                                            ' numerator of exactly "0" is drawn as a plain 0. A
                                                                                            ' denominator of exactly "1" draws the numerator
                                                                                            ' inline as a whole number at 15 px per character.
                                                                                            ' Otherwise the stacked form is built, with the
                                                                                            ' branch chosen by which part is longer.
                                                                                            kazu = kazu + 2
                                                                                            If moji1 = "0" Then
                                                                                                g.DrawString("0", fonttype1, Brushes.Black, xx + kazu, yy)
                                                                                                kazu = kazu + 15
                                                                                                kai = kai + 1
                                                                                            Else
                                                                                                If moji2 = "1" Then
                                                                                                    g.DrawString(moji1, fonttype1, Brushes.Black, xx + kazu, yy)
                                                                                                    kazu = kazu + moji1.Length * 15
                                                                                                    kai = kai + moji1.ToString.Length
                                                                                                Else
                                                                                                    ' Denominator longer: the numerator is shifted right
                                                                                                    ' by sa = 7 px per extra denominator character to
                                                                                                    ' centre it. Example "#1/12#": sa = 7, so the 1 sits
                                                                                                    ' at xx + kazu + 12 and the denominator digits at +5
                                                                                                    ' and +20. The bar runs from +5 to +44 (sh = 2 × 13
                                                                                                    ' + 5 = 31, plus 13), kazu grows by 43 and kai by 3.
                                                                                                    If moji1.ToString.Length < moji2.ToString.Length Then
                                                                                                        sa = (moji2.ToString.Length - moji1.ToString.Length) * 7

                                                                                                        tk = xx + kazu + 5
                                                                                                        ue = 0
                                                                                                        shita = 0
                                                                                                        mae = 0
                                                                                                        nsa = 0
                                                                                                        ad = 0
                                                                                                        ' Numerator glyphs sit 12 px above the line, and tk
                                                                                                        ' advances by 17 px for √, 14 for ±, 10 for ^ (a
                                                                                                        ' small 2 nudged 4 px right) and 14 for anything
                                                                                                        ' else. Letters use fonttype3 and sit 3 px higher
                                                                                                        ' than other characters.
                                                                                                        For k = 0 To moji1.Length - 1
                                                                                                            ' For a √, heisura1 takes the x just after the sign
                                                                                                            ' and heisura2 the number of characters from the
                                                                                                            ' first √ to the end of the numerator. The overbar
                                                                                                            ' below uses both.
                                                                                                            If moji1.Substring(k, 1) = "√" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, tk + sa, yy - 12)

                                                                                                                shita = tk + 15 + 5
                                                                                                                tk = tk + 15 + 2
                                                                                                                ue = 6
                                                                                                                nsa = 2
                                                                                                                heisura1 = tk
                                                                                                                heisura2 = moji1.Length - moji1.IndexOf("√")
                                                                                                            Else
                                                                                                                If moji1.Substring(k, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, tk + sa, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, tk + sa, yy - 4)
                                                                                                                    tk = tk + 14
                                                                                                                Else
                                                                                                                    If moji1.Substring(k, 1) = "^" Then
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, tk + sa + 4, yy - 12)
                                                                                                                        tk = tk + 10
                                                                                                                    Else
                                                                                                                        If moji1.Substring(k, 1) >= "a" And moji1.Substring(k, 1) <= "z" Then
                                                                                                                            g.DrawString(moji1.Substring(k, 1), fonttype3, Brushes.Black, tk + sa, yy - 12 - 5 + 2)
                                                                                                                        Else

                                                                                                                            g.DrawString(moji1.Substring(k, 1), fonttype1, Brushes.Black, tk + sa, yy - 12)
                                                                                                                        End If
                                                                                                                        tk = tk + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            If ue = 6 Then
                                                                                                                If moji1.Substring(k, 1) = "+" Or moji1.Substring(k, 1) = "-" Then
                                                                                                                    ad = tk + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The overbar is drawn whenever the numerator holds
                                                                                                        ' a √, and it is 15 px per
                                                                                                        ' covered character minus 7. For "2√3", heisura2 = 3
                                                                                                        ' - 1 = 2, giving a 23 px bar shifted by sa like the
                                                                                                        ' numerator.
                                                                                                        If moji1.IndexOf("√") >= 0 Then
                                                                                                            g.DrawLine(pen1b, heisura1 + sa, yy - 11, heisura1 + sa + 15 * heisura2 - 7, yy - 11)
                                                                                                        End If
                                                                                                        ' Denominator characters go 23 px below the
                                                                                                        ' numerator row at a fixed 15 px pitch from xx +
                                                                                                        ' kazu + 5, with no centring shift in this branch.
                                                                                                        ' Letters use fonttype3 raised 3 px, and ^ becomes a
                                                                                                        ' small 2.
                                                                                                        For k = 0 To moji2.Length - 1
                                                                                                            If moji2.Substring(k, 1) >= "a" And moji2.Substring(k, 1) <= "z" Then
                                                                                                                g.DrawString(moji2.Substring(k, 1), fonttype3, Brushes.Black, xx + kazu + 5 + 15 * k, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If moji2.Substring(k, 1) = "^" Then
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + kazu + 5 + 15 * k, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    '分数
                                                                                                                    If moji2.Substring(k, 1) = "ß" Then
                                                                                                                        ' ß and á put a √ in the denominator with an overbar
                                                                                                                        ' starting 25 px right of it, 10 px long for ß and
                                                                                                                        ' 25 px for á. They also set ruiji, which lowers the
                                                                                                                        ' plain characters after them.
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + kazu + 5 + 15 * k, 23 + yy - 8)
                                                                                                                        ruiji = True
                                                                                                                        g.DrawLine(pen1b, xx + kazu + 15 + 15 * (k + 1), 25 + yy - 9, xx + kazu + 15 + 15 * (k + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If moji2.Substring(k, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + kazu + 5 + 15 * k, 23 + yy - 8)
                                                                                                                            ruiji = True
                                                                                                                            g.DrawLine(pen1b, xx + kazu + 15 + 15 * (k + 1), 25 + yy - 9, xx + kazu + 15 + 15 * (k + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If ruiji = False Then

                                                                                                                                g.DrawString(moji2.Substring(k, 1), fonttype1, Brushes.Black, xx + kazu + 5 + 15 * k, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(moji2.Substring(k, 1), fonttype1, Brushes.Black, xx + kazu + 5 + 15 * k, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        sh = moji2.ToString.Length * 13 + 5
                                                                                                        g.DrawLine(pen1b, xx + kazu + 5, 25 + yy - 12, xx + kazu + sh + 13, 25 + yy - 12)

                                                                                                        kazu = kazu + sh + 7 + 5
                                                                                                        kai = kai + moji2.ToString.Length + 1
                                                                                                    Else
                                                                                                        ' Numerator at least as long: now the denominator is
                                                                                                        ' shifted right by sa = 7 px per extra numerator
                                                                                                        ' character, and the numerator starts unshifted at
                                                                                                        ' xx + kazu + 5. When the numerator holds a √, nsa
                                                                                                        ' adds another 2 px to the denominator and ue
                                                                                                        ' lengthens the fraction bar by 6.
                                                                                                        sa = (moji1.ToString.Length - moji2.ToString.Length) * 7

                                                                                                        tk = xx + kazu + 5
                                                                                                        ue = 0
                                                                                                        shita = 0
                                                                                                        mae = 0
                                                                                                        nsa = 0
                                                                                                        ad = 0
                                                                                                        For k = 0 To moji1.Length - 1
                                                                                                            If moji1.Substring(k, 1) = "√" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, tk, yy - 12)

                                                                                                                shita = tk + 15 + 5
                                                                                                                tk = tk + 15 + 2
                                                                                                                ue = 6
                                                                                                                nsa = 2
                                                                                                            Else
                                                                                                                If moji1.Substring(k, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, tk, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, tk, yy - 4)
                                                                                                                    tk = tk + 14
                                                                                                                Else
                                                                                                                    If moji1.Substring(k, 1) = "^" Then
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, tk + 4, yy - 12)
                                                                                                                        tk = tk + 10
                                                                                                                    Else

                                                                                                                        If moji1.Substring(k, 1) >= "a" And moji1.Substring(k, 1) <= "z" Then
                                                                                                                            g.DrawString(moji1.Substring(k, 1), fonttype3, Brushes.Black, tk, yy - 12 - 5)
                                                                                                                        Else
                                                                                                                            g.DrawString(moji1.Substring(k, 1), fonttype1, Brushes.Black, tk, yy - 12)
                                                                                                                        End If
                                                                                                                        tk = tk + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            ' After a √ has been seen (ue = 6), a + or - in the
                                                                                                            ' numerator sets ad to that sign's x plus 5. A later
                                                                                                            ' sign overwrites it, so ad ends at the last sign.
                                                                                                            If ue = 6 Then
                                                                                                                If moji1.Substring(k, 1) = "+" Or moji1.Substring(k, 1) = "-" Then
                                                                                                                    ad = tk + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The overbar for a root in the numerator runs from
                                                                                                        ' shita, 20 px after the √'s left edge, to ad when a
                                                                                                        ' sign followed the root, or otherwise to 5 px past
                                                                                                        ' the last glyph. Once ad is set, mae > ad holds
                                                                                                        ' because ad comes from an earlier tk. Example
                                                                                                        ' "#√3+1/2#" with t = xx + kazu + 5: shita = t + 20,
                                                                                                        ' the + gives ad = t + 36 and mae = t + 64, so the
                                                                                                        ' bar covers only √3.
                                                                                                        If ue = 6 Then
                                                                                                            mae = tk + 5
                                                                                                            If mae > ad And ad > 0 Then
                                                                                                                g.DrawLine(pen1b, shita, yy - 11, ad, yy - 11)
                                                                                                            Else
                                                                                                                g.DrawLine(pen1b, shita, yy - 11, mae, yy - 11)
                                                                                                            End If
                                                                                                        End If

                                                                                                        ' Drawn the same way as the other branch's
                                                                                                        ' denominator, but each position is shifted right by
                                                                                                        ' sa + nsa to sit centred under the longer
                                                                                                        ' numerator. For "√3+1/2", sa = 21 and nsa = 2 put
                                                                                                        ' the 2 at xx + kazu + 28.
                                                                                                        For k = 0 To moji2.Length - 1
                                                                                                            If moji2.Substring(k, 1) >= "a" And moji2.Substring(k, 1) <= "z" Then
                                                                                                                g.DrawString(moji2.Substring(k, 1), fonttype3, Brushes.Black, xx + kazu + 5 + sa + nsa + 15 * k, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If moji2.Substring(k, 1) = "^" Then
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + kazu + 5 + sa + nsa + 15 * k, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    '分数
                                                                                                                    If moji2.Substring(k, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + kazu + 5 + sa + nsa + 15 * k, 23 + yy - 8)
                                                                                                                        ruiji = True
                                                                                                                        g.DrawLine(pen1b, xx + kazu + 15 + sa + nsa + 15 * (k + 1), 25 + yy - 9, xx + kazu + 15 + sa + nsa + 15 * (k + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If moji2.Substring(k, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + kazu + 5 + sa + nsa + 15 * k, 23 + yy - 8)
                                                                                                                            ruiji = True
                                                                                                                            g.DrawLine(pen1b, xx + kazu + 15 + sa + nsa + 15 * (k + 1), 25 + yy - 9, xx + kazu + 15 + sa + nsa + 15 * (k + 1) + 25, 25 + yy - 9)
                                                                                                                        Else

                                                                                                                            If ruiji = False Then
                                                                                                                                g.DrawString(moji2.Substring(k, 1), fonttype1, Brushes.Black, xx + kazu + 5 + sa + nsa + 15 * k, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(moji2.Substring(k, 1), fonttype1, Brushes.Black, xx + kazu + 5 + sa + nsa + 15 * k, 23 + yy - 8)
                                                                                                                            End If

                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The bar length follows the numerator: sh = 14 px
                                                                                                        ' per numerator character plus 5, and the bar is
                                                                                                        ' extended by ue when a root is present. kazu
                                                                                                        ' advances by sh + 7 + ue. For "√3+1/2", sh = 61,
                                                                                                        ' the bar ends at xx + kazu + 74, kazu grows by 74
                                                                                                        ' and kai by 5.
                                                                                                        sh = moji1.ToString.Length * 14 + 5
                                                                                                        g.DrawLine(pen1b, xx + kazu + 5, 25 + yy - 12, xx + kazu + sh + 7 + ue, 25 + yy - 12)

                                                                                                        kazu = kazu + sh + 7 + 5 + ue - 5
                                                                                                        kai = kai + moji1.ToString.Length + 1

                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        Else
                                                                                            ' Any other character is drawn in fonttype1 at the
                                                                                            ' line position. This includes spaces, full-width
                                                                                            ' text and the padding added by the span markers.
                                                                                            g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + kazu, yy)

                                                                                            ' The Shift_JIS byte length sets the width. One byte
                                                                                            ' means half-width: 14 px and one unit. Otherwise
                                                                                            ' the character takes 28 px and two units, except °
                                                                                            ' which advances only 12 px while still counting two
                                                                                            ' units.
                                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                kazu = kazu + 14
                                                                                                kai = kai + 1
                                                                                            Else
                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    kazu = kazu + 12
                                                                                                Else
                                                                                                    kazu = kazu + 28
                                                                                                End If
                                                                                                kai = kai + 2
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
            ' The line-break test runs after every element, markers included. su counts full-width
            ' characters and kai counts half-width units, so kai >= 2 × su fills a line by
            ' character count, while kazu > 27 × su catches lines that are wide in pixels, such as
            ' ones with many letters or fractions.
            If kai >= su * 2 Or kazu > 27 * su Then

                ' Mid(st, 2, 1) is the next character, because the current one is still at the
                ' front. If it is 。，,｡ it hangs at the end of this line instead of opening the
                ' next one. It is drawn at the current kazu, the current character is dropped
                ' early with one space appended, and the removal at the bottom then takes the
                ' punctuation, so st still shrinks by exactly one per pass.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then


                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + kazu, yy)

                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                ' kai and kazu restart at 0 for the new line and yy moves down by den. xx is
                ' untouched, so every wrapped line begins at the caller's left edge.
                ad = kazu
                kai = 0
                yy = yy + den
                kazu = 0
            End If
            st = st.Remove(0, 1)
        Next
        ' Only the scratch bitmap and its Graphics are disposed here. g belongs to the form and is
        ' used again by the next call.
        g1.Dispose()
        img.Dispose()

    End Sub

    ''' <summary>
    ''' Walks the same markup and wraps lines the same way as gyou2, but every glyph goes through g3
    ''' onto img3 instead of the worksheet. It has no Þ/Ý toggles and no ß/á roots in denominators.
    ''' Root radicands use the fixed fntcc and fnt rather than the chosen fonttype set, so the bold
    ''' option does not reach them.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim den, kazu, kai, ad, tk, ue, shita, mae, sh, nsa As Integer
        Dim moji, moji1, moji2 As String

        Dim img As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img)
        den = 40
        yy = 12 + yy
        kazu = 0
        kai = 0

        ' The pass count is again fixed at the entry length. Each pass consumes the front element
        ' and removes it at the bottom, and the span markers pad st with spaces so the remaining
        ' passes still find characters.
        For i = 1 To st.Length

            ' Letters are tested as a plain a-to-z range on the first character. They are drawn on
            ' g3 in fonttype3 4 px above the line, advancing 22 px for m and w and 15 px for the
            ' others.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + kazu, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    kazu = kazu + 22
                Else
                    kazu = kazu + 15
                End If
                kai = kai + 1
            Else
                ' The "$" span on img3 is one italic fnti call, 32 px and one unit per character,
                ' and the cut leaves the closing $ for the removal at the bottom.
                If Strings.Left(st, 1) = "$" Then
                    st = st.Remove(0, 1) + "   "
                    tk = st.IndexOf("$")
                    moji = Strings.Left(st, tk)
                    moji1 = ""
                    For k = 1 To moji.Length + 2
                        moji1 = moji1 + " "
                    Next
                    st = st.Remove(0, tk) + moji1

                    g3.DrawString(moji, fnti, Brushes.Black, xx + kazu + 3, yy)

                    kazu = kazu + moji.Length * 32
                    kai = kai + moji.Length

                Else
                    ' These exponent markers match gyou2's: Ò and Ó draw a raised 2 or 3, ~ and ¡
                    ' draw a 3 or 4 level with the line, and each takes 12 px and one unit.
                    If Strings.Left(st, 1) = "Ò" Then
                        g3.DrawString("2", fonttype2, Brushes.Black, xx + kazu + 3, yy - 12)
                        kazu = kazu + 12
                        kai = kai + 1
                    Else
                        If Strings.Left(st, 1) = "Ó" Then
                            g3.DrawString("3", fonttype2, Brushes.Black, xx + kazu + 3, yy - 12)
                            kazu = kazu + 12
                            kai = kai + 1
                        Else
                            If Strings.Left(st, 1) = "~" Then
                                g3.DrawString("3", fonttype2, Brushes.Black, xx + kazu + 3, yy)
                                kazu = kazu + 12
                                kai = kai + 1
                            Else
                                If Strings.Left(st, 1) = "¡" Then
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + kazu + 3, yy)
                                    kazu = kazu + 12
                                    kai = kai + 1

                                Else
                                    ' The tall brackets are drawn as in gyou2: a glyph in the 50
                                    ' by 100 white scratch image is stretched to 50 by 200 on
                                    ' img3, whose 600 px height fits three such brackets stacked.
                                    If Strings.Left(st, 1) = "Í" Then
                                        g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                        g3.DrawImage(img, xx + kazu + 5, yy - 12, 50, 200)
                                        kazu = kazu + 11
                                        kai = kai + 1
                                    Else
                                        If Strings.Left(st, 1) = "Ì" Then
                                            g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                            g3.DrawImage(img, xx + kazu + 3, yy - 12, 50, 200)
                                            kazu = kazu + 14 - 5 + 3
                                            kai = kai + 1

                                        Else
                                            If Strings.Left(st, 1) = "Ú" Then
                                                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                g3.DrawImage(img, xx + kazu + 5, yy - 12, 50, 200)
                                                kazu = kazu + 11
                                                kai = kai + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ù" Then
                                                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                    g3.DrawImage(img, xx + kazu + 3, yy - 12, 50, 200)
                                                    kazu = kazu + 14 - 5 + 3
                                                    kai = kai + 1
                                                Else
                                                    ' Inside this root, letters are drawn in fntcc and
                                                    ' every other character in fnt. The advances are the
                                                    ' same as gyou2's root: 18 px per letter, 10 for ^,
                                                    ' 15 for apostrophe-to-9 characters and 23 for the
                                                    ' rest.
                                                    If Strings.Left(st, 1) = "&" Then
                                                        st = st.Remove(0, 1) + "   "
                                                        tk = st.IndexOf("&")
                                                        moji = Strings.Left(st, tk)
                                                        moji1 = ""
                                                        For k = 1 To moji.Length + 2
                                                            moji1 = moji1 + " "
                                                        Next
                                                        st = st.Remove(0, tk) + moji1

                                                        g3.DrawString("√", fnt, Brushes.Black, xx + kazu + 3, yy)

                                                        kazu = kazu + 19
                                                        kai = kai + 1
                                                        moji2 = moji
                                                        For k = 1 To moji.Length
                                                            If Strings.Left(moji2, 1) >= "a" And Strings.Left(moji2, i) < "{" Then
                                                                g3.DrawString(Strings.Left(moji2, 1), fntcc, Brushes.Black, xx + kazu, yy - 6 + 3)
                                                                If Strings.Left(moji2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                    kazu = kazu + 18
                                                                Else
                                                                    kazu = kazu + 18
                                                                End If
                                                                kai = kai + 1
                                                            Else
                                                                If Strings.Left(moji2, 1) = "^" Then
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + kazu, yy)
                                                                    kazu = kazu + 10
                                                                    kai = kai + 1
                                                                Else
                                                                    If Strings.Left(moji2, 1) >= "'" And Strings.Left(moji2, 1) < ":" Then
                                                                        g3.DrawString(Strings.Left(moji2, 1), fnt, Brushes.Black, xx + kazu, yy - 6 + 7)
                                                                        kazu = kazu + 15
                                                                        kai = kai + 1
                                                                    Else
                                                                        g3.DrawString(Strings.Left(moji2, 1), fnt, Brushes.Black, xx + kazu, yy - 6 + 7)
                                                                        kazu = kazu + 23
                                                                        kai = kai + 1
                                                                    End If
                                                                End If
                                                            End If
                                                            moji2 = moji2.Remove(0, 1)
                                                        Next
                                                        ' The bar is placed by the same rule as gyou2's
                                                        ' root: from 16 px per radicand character back plus
                                                        ' 10, to 5 px past the last glyph, at yy + 1.
                                                        g3.DrawLine(pen1b, xx + kazu - (moji.Length * 16) + 10, yy + 1, xx + kazu + 5, yy + 1)

                                                    Else
                                                        ' The "@" span is drawn verbatim with a flat 16 px
                                                        ' per character, so any markers inside it show as
                                                        ' text.
                                                        If Strings.Left(st, 1) = "@" Then
                                                            st = st.Remove(0, 1) + "   "
                                                            tk = st.IndexOf("@")
                                                            moji = Strings.Left(st, tk)
                                                            moji1 = ""
                                                            For k = 1 To moji.Length + 2
                                                                moji1 = moji1 + " "
                                                            Next
                                                            st = st.Remove(0, tk) + moji1

                                                            g3.DrawString(moji, fonttype1, Brushes.Black, xx + kazu + 3, yy)

                                                            kazu = kazu + moji.Length * 16
                                                            kai = kai + moji.Length
                                                        Else
                                                            ' The "¢" span is drawn with an upper half-ellipse
                                                            ' arc over it, 24 px wide for two characters and 36
                                                            ' px otherwise, and advances 16 px per character.
                                                            If Strings.Left(st, 1) = "¢" Then
                                                                st = st.Remove(0, 1) + "   "
                                                                tk = st.IndexOf("¢")
                                                                moji = Strings.Left(st, tk)
                                                                moji1 = ""
                                                                For k = 1 To moji.Length + 2
                                                                    moji1 = moji1 + " "
                                                                Next
                                                                st = st.Remove(0, tk) + moji1

                                                                g3.DrawString(moji, fonttype1, Brushes.Black, xx + kazu + 3, yy)
                                                                If moji.Length = 2 Then
                                                                    g3.DrawArc(pen1b, xx + kazu + 8, yy - 2, 24, 10, 185, 170)
                                                                Else
                                                                    g3.DrawArc(pen1b, xx + kazu + 8, yy - 2, 36, 10, 185, 170)
                                                                End If

                                                                kazu = kazu + moji.Length * 16
                                                                kai = kai + moji.Length
                                                            Else
                                                                ' A stacked plus-minus sign, + above -, 17 px wide.
                                                                If Strings.Left(st, 1) = "Æ" Then
                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + kazu + 3, yy - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + kazu + 3, yy + 8)

                                                                    kazu = kazu + 17
                                                                    kai = kai + 1
                                                                Else

                                                                    If Strings.Left(st, 1) = "^" Then
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + kazu + 3, yy)
                                                                        kazu = kazu + 12
                                                                        kai = kai + 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Ò" Then
                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + kazu + 3, yy - 12)
                                                                            kazu = kazu + 12
                                                                            kai = kai + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "Ó" Then
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + kazu + 3, yy - 12)
                                                                                kazu = kazu + 12
                                                                                kai = kai + 1
                                                                            Else
                                                                                ' The fraction is parsed as in gyou2: numerator up
                                                                                ' to the first /, denominator up to the closing #,
                                                                                ' then padding. A missing / or # makes Strings.Left
                                                                                ' throw. After the 2 px lead-in, "0" and denominator
                                                                                ' "1" are drawn inline and the rest stacked.
                                                                                If Strings.Left(st, 1) = "#" Then
                                                                                    st = st.Remove(0, 1) + "  "
                                                                                    tk = st.IndexOf("/")
                                                                                    moji1 = Strings.Left(st, tk)

                                                                                    st = st.Remove(0, tk + 1) + "                   　  "
                                                                                    tk = st.IndexOf("#")
                                                                                    moji2 = Strings.Left(st, tk)

                                                                                    st = st.Remove(0, tk) + "                    　 "
                                                                                    kazu = kazu + 2
                                                                                    If moji1 = "0" Then
                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + kazu, yy)
                                                                                        kazu = kazu + 15
                                                                                        kai = kai + 1
                                                                                    Else
                                                                                        If moji2 = "1" Then
                                                                                            g3.DrawString(moji1, fonttype1, Brushes.Black, xx + kazu, yy)
                                                                                            kazu = kazu + moji1.Length * 15
                                                                                            kai = kai + moji1.ToString.Length
                                                                                        Else
                                                                                            ' Shorter-numerator case on img3, with the numerator
                                                                                            ' centred by sa = 7 px per extra denominator
                                                                                            ' character. sa is declared inside each branch here
                                                                                            ' rather than at the top of the method.
                                                                                            If moji1.ToString.Length < moji2.ToString.Length Then
                                                                                                Dim sa As Integer
                                                                                                sa = (moji2.ToString.Length - moji1.ToString.Length) * 7

                                                                                                tk = xx + kazu + 5
                                                                                                ue = 0
                                                                                                shita = 0
                                                                                                mae = 0
                                                                                                nsa = 0
                                                                                                ad = 0
                                                                                                For k = 0 To moji1.Length - 1
                                                                                                    If moji1.Substring(k, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, tk + sa, yy - 12)

                                                                                                        shita = tk + 15 + 5
                                                                                                        tk = tk + 15 + 2
                                                                                                        ue = 6
                                                                                                        nsa = 2
                                                                                                    Else
                                                                                                        If moji1.Substring(k, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, tk + sa, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, tk + sa, yy - 4)
                                                                                                            tk = tk + 14
                                                                                                        Else
                                                                                                            If moji1.Substring(k, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, tk + sa + 4, yy - 12)
                                                                                                                tk = tk + 10
                                                                                                            Else
                                                                                                                If moji1.Substring(k, 1) >= "a" And moji1.Substring(k, 1) <= "z" Then
                                                                                                                    g3.DrawString(moji1.Substring(k, 1), fonttype3, Brushes.Black, tk + sa, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(moji1.Substring(k, 1), fonttype1, Brushes.Black, tk + sa, yy - 12)
                                                                                                                End If
                                                                                                                tk = tk + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If ue = 6 Then
                                                                                                        If moji1.Substring(k, 1) = "+" Or moji1.Substring(k, 1) = "-" Then
                                                                                                            ad = tk + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' The overbar starts at shita - 3 + sa, which is the
                                                                                                ' x just after the √ plus the centring shift. It
                                                                                                ' spans 15 px per character from the first √ to the
                                                                                                ' end, minus 7, so it lands where gyou2's
                                                                                                ' heisura1/heisura2 bar does.
                                                                                                If moji1.IndexOf("√") >= 0 Then
                                                                                                    g3.DrawLine(pen1b, shita - 3 + sa, yy - 11, shita - 3 + sa + 15 * (moji1.Length - moji1.IndexOf("√")) - 7, yy - 11)
                                                                                                End If

                                                                                                ' This denominator has no ß/á roots and no ruiji
                                                                                                ' shift. Letters are drawn in fonttype3 raised 3 px
                                                                                                ' and everything else in fonttype1, at a 15 px pitch
                                                                                                ' from xx + kazu + 5.
                                                                                                For k = 0 To moji2.Length - 1
                                                                                                    If moji2.Substring(k, 1) >= "a" And moji2.Substring(k, 1) <= "z" Then
                                                                                                        g3.DrawString(moji2.Substring(k, 1), fonttype3, Brushes.Black, xx + kazu + 5 + 15 * k, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(moji2.Substring(k, 1), fonttype1, Brushes.Black, xx + kazu + 5 + 15 * k, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next
                                                                                                sh = moji2.ToString.Length * 13 + 5
                                                                                                g3.DrawLine(pen1b, xx + kazu + 5, 25 + yy - 12, xx + kazu + sh + 13, 25 + yy - 12)

                                                                                                kazu = kazu + sh + 7 + 5
                                                                                                kai = kai + moji2.ToString.Length + 1
                                                                                            Else
                                                                                                ' Longer-or-equal numerator case: the denominator
                                                                                                ' moves right by sa = 7 px per extra numerator
                                                                                                ' character, plus nsa when the numerator has a root.
                                                                                                Dim sa As Integer
                                                                                                sa = (moji1.ToString.Length - moji2.ToString.Length) * 7

                                                                                                tk = xx + kazu + 5
                                                                                                ue = 0
                                                                                                shita = 0
                                                                                                mae = 0
                                                                                                nsa = 0
                                                                                                ad = 0
                                                                                                For k = 0 To moji1.Length - 1
                                                                                                    If moji1.Substring(k, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, tk, yy - 12)

                                                                                                        shita = tk + 15 + 5
                                                                                                        tk = tk + 15 + 2
                                                                                                        ue = 6
                                                                                                        nsa = 2
                                                                                                    Else
                                                                                                        If moji1.Substring(k, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, tk, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, tk, yy - 4)
                                                                                                            tk = tk + 14
                                                                                                        Else
                                                                                                            If moji1.Substring(k, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, tk + 4, yy - 12)
                                                                                                                tk = tk + 10
                                                                                                            Else

                                                                                                                If moji1.Substring(k, 1) >= "a" And moji1.Substring(k, 1) <= "z" Then
                                                                                                                    g3.DrawString(moji1.Substring(k, 1), fonttype3, Brushes.Black, tk, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(moji1.Substring(k, 1), fonttype1, Brushes.Black, tk, yy - 12)
                                                                                                                End If
                                                                                                                tk = tk + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If ue = 6 Then
                                                                                                        If moji1.Substring(k, 1) = "+" Or moji1.Substring(k, 1) = "-" Then
                                                                                                            ad = tk + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' As in gyou2, the root overbar stops at the last +
                                                                                                ' or - after the √ (ad) when there is one, and
                                                                                                ' otherwise runs to 5 px past the numerator's last
                                                                                                ' glyph.
                                                                                                If ue = 6 Then
                                                                                                    mae = tk + 5
                                                                                                    If mae > ad And ad > 0 Then
                                                                                                        g3.DrawLine(pen1b, shita, yy - 11, ad, yy - 11)
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, shita, yy - 11, mae, yy - 11)
                                                                                                    End If
                                                                                                End If

                                                                                                ' Denominator glyphs are offset by sa + nsa so they
                                                                                                ' sit centred under the longer numerator. Letters
                                                                                                ' use fonttype3 and other characters fonttype1.
                                                                                                For k = 0 To moji2.Length - 1
                                                                                                    If moji2.Substring(k, 1) >= "a" And moji2.Substring(k, 1) <= "z" Then
                                                                                                        g3.DrawString(moji2.Substring(k, 1), fonttype3, Brushes.Black, xx + kazu + 5 + sa + nsa + 15 * k, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(moji2.Substring(k, 1), fonttype1, Brushes.Black, xx + kazu + 5 + sa + nsa + 15 * k, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next
                                                                                                ' The bar is 14 px per numerator character plus 5,
                                                                                                ' extended by ue (6) when a root is present, and
                                                                                                ' kazu moves past it by sh + 7 + ue.
                                                                                                sh = moji1.ToString.Length * 14 + 5
                                                                                                g3.DrawLine(pen1b, xx + kazu + 5, 25 + yy - 12, xx + kazu + sh + 7 + ue, 25 + yy - 12)

                                                                                                kazu = kazu + sh + 7 + 5 + ue - 5
                                                                                                kai = kai + moji1.ToString.Length + 1

                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Else
                                                                                    ' A plain character drawn on img3. Its Shift_JIS
                                                                                    ' byte length gives 14 px and one unit for
                                                                                    ' half-width, or 28 px and two units for full-width,
                                                                                    ' with ° taking 12 px.
                                                                                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + kazu, yy)

                                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                        kazu = kazu + 14
                                                                                        kai = kai + 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "°" Then
                                                                                            kazu = kazu + 12
                                                                                        Else
                                                                                            kazu = kazu + 28
                                                                                        End If
                                                                                        kai = kai + 2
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
            ' Same wrap rule as gyou2: a new line once kai reaches 2 × su or kazu passes 27 × su.
            ' A following 。，,｡ is hung at the end of the current line.
            If kai >= su * 2 Or kazu > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then

                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + kazu, yy)

                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                ad = kazu
                kai = 0
                yy = yy + den
                kazu = 0
            End If
            st = st.Remove(0, 1)
        Next
        ' Frees the scratch bracket bitmap. g3 stays usable for later calls.
        g1.Dispose()
        img.Dispose()

    End Sub

    ''' <summary>
    ''' Builds the whole sheet once when the form opens, from Form11's state: the font set, the data
    ''' arrays, the six chosen problem numbers, and the title and name-box options. The top half
    ''' gets the questions. The bottom half repeats the title with an answer suffix and shows the
    ''' same problems with their answers. Each layout block runs only for its moniti(1) value, and
    ''' the finished bitmap goes to PictureBox1 last.
    ''' </summary>
    Private Sub Form16_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' sw(1) to sw(6) hold the problem numbers for slots (1) to (6); index 0 is not used. Each
        ' value indexes mondai, and for layout 1 it also indexes monstkota at +10 and +20.
        Dim sw(6) As Integer
        ' RadioButton1 selects the bold set (fntb, fnttb, fntccb, fntTaitol2); otherwise the
        ' regular counterparts are used. Every later DrawString in this class that uses a fonttype
        ' field depends on this choice.
        If Form11.RadioButton1.Checked Then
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
        ' Copies indices 0 to 100 of the four Form11 arrays, which matches the 101 slots of
        ' moniti, monstkota and monkotas. mondai's slots above 100 are not touched.
        For i = 0 To 100
            mondai(i) = Form11.mondai(i)
            moniti(i) = Form11.moniti(i)
            monstkota(i) = Form11.monstkota(i)
            monkotas(i) = Form11.monkotas(i)
        Next
        ' CInt turns the six text boxes into problem numbers. Text that is not a number throws
        ' InvalidCastException, and a number outside the array bounds fails later when it is used
        ' as an index.
        sw(1) = CInt(Form11.TextBox3.Text)
        sw(2) = CInt(Form11.TextBox4.Text)
        sw(3) = CInt(Form11.TextBox5.Text)
        sw(4) = CInt(Form11.TextBox6.Text)
        sw(5) = CInt(Form11.TextBox7.Text)
        sw(6) = CInt(Form11.TextBox8.Text)
        ' Paints the white background first. A new Bitmap starts fully transparent, and all text
        ' and lines are then drawn in black over the white.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' Title: with RadioButton40 checked, the fixed prefix plus TextBox1 is drawn at x = 190;
        ' otherwise TextBox2 alone is drawn at x = 100. Both are 10 px from the top in fonttype4.
        If Form11.RadioButton40.Checked Then
            g.DrawString("小テスト" + Form11.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form11.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' With RadioButton3 checked, a name box is drawn at the top right: the label at (800, 50)
        ' inside a 550 by 60 rectangle from (740, 30), which reaches x = 1290 on the 1310-wide
        ' sheet.
        If Form11.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)

            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        Dim basey As Integer = 1040
        Dim ywx As Integer = 70

        ' The answer-half heading repeats the chosen title with a suffix, shifted down by basey.
        ' The name box below is repeated the same way.
        If Form11.RadioButton40.Checked Then
            g.DrawString("小テスト" + Form11.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + basey)
        Else
            g.DrawString(Form11.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + basey)
        End If
        If Form11.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + basey)

            g.DrawRectangle(pen1b, 740, 30 + basey, 550, 60)
        End If


        ' Layout 1: mondai(0) is a heading at y = 90 that wraps at 20 full-width characters.
        ' Problems pair up in three rows, odd slots at x = 0 with y = 125i + 25 and even slots at
        ' x = 650 with y = 125i - 100. That gives rows at 150, 400 and 650 for (1)(2), (3)(4) and
        ' (5)(6). mondai(0) must not be Nothing, or gyou2 throws on st.Length.
        If moniti(1) = 1 Then  '与式 
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    ' StrConv with VbStrConv.Wide turns the slot digit into its full-width form,
                    ' which gyou2 then counts as two width units. The question side wraps at 30
                    ' full-width characters.
                    gyou2(650, 125 * i - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(sw(i)), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(sw(i)), 30)
                End If
            Next
        End If

        ' The answer side of layout 1 draws the problems again, wrapping at 35, then up to three
        ' "=" lines from monstkota slots n, n + 10 and n + 20. These sit 50, 100 and 150 px below
        ' the problem and are indented by ywx. That leaves room for one line of problem text
        ' before the first step.
        If moniti(1) = 1 Then  '与式 
            gyou2(0, 90 + basey, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + basey - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(sw(i)), 35)
                    ' A slot left Nothing also counts as empty, because VB string comparison
                    ' treats Nothing as "". Each step has a fixed offset, so a skipped step leaves
                    ' a blank gap instead of moving later steps up.
                    If monstkota(sw(i)) <> "" Then
                        gyou2(ywx + 650, 125 * i + basey - 100 + 50, "=" + monstkota(sw(i)), 35)
                    End If
                    If monstkota(sw(i) + 10) <> "" Then
                        gyou2(ywx + 650, 125 * i + basey + 50 - 100 + 50, "=" + monstkota(sw(i) + 10), 35)
                    End If
                    If monstkota(sw(i) + 20) <> "" Then
                        gyou2(ywx + 650, 125 * i + basey + 100 - 100 + 50, "=" + monstkota(sw(i) + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * i + 125 + basey - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(sw(i)), 35)
                    If monstkota(sw(i)) <> "" Then
                        gyou2(ywx, 125 * i + 125 + basey - 100 + 50, "=" + monstkota(sw(i)), 35)
                    End If
                    If monstkota(sw(i) + 10) <> "" Then
                        gyou2(ywx, 125 * i + 125 + basey + 50 - 100 + 50, "=" + monstkota(sw(i) + 10), 35)
                    End If
                    If monstkota(sw(i) + 20) <> "" Then
                        gyou2(ywx, 125 * i + 125 + basey + 100 - 100 + 50, "=" + monstkota(sw(i) + 20), 35)
                    End If
                End If
            Next
        End If

        ' When moniti(10) is 3, sa widens the rule under each layout-4 problem by 30 px. The same
        ' value applies to all six slots on both halves.
        Dim sa As Integer
        basey = 0
        If moniti(10) = 3 Then
            sa = 30
        Else
            sa = 0
        End If

        ' Layout 4: each problem string holds three parts separated by backslashes. They are split
        ' into bun1 (before the first), bun2 (between) and bun4 (after the second); "a\b\c" gives
        ' "a", "b" and "c", and anything after a third backslash stays in bun4. With fewer than
        ' two backslashes, IndexOf returns -1 and Substring throws.
        If moniti(1) = 4 Then  '与式 
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                Dim bun1, bun2, bun4 As String

                bun1 = ""
                bun2 = ""
                bun4 = ""
                Dim bun3 As String = mondai(sw(i))
                Dim ri As Integer = bun3.IndexOf("\")
                bun1 = bun3.Substring(0, ri)
                bun3 = bun3.Substring(ri + 1)
                ri = bun3.IndexOf("\")
                bun2 = bun3.Substring(0, ri)
                bun4 = bun3.Substring(ri + 1)

                ' Within a slot at (x, y), the number label goes at (x, y), bun2 at (x + 100, y +
                ' 30), bun1 at (x + 140, y) and bun4 at (x + 140, y + 30), each wrapping at 15
                ' full-width characters. A rule is drawn at y + 72 from x + 100 to x + 280 + sa.
                ' The rows match layout 1's.
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + basey - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")", 35)
                    gyou2(650 + 100, 125 * i + basey - 100 + 30, bun2, 15)
                    gyou2(650 + 100 + 40, 125 * i + basey - 100, bun1, 15)
                    gyou2(650 + 100 + 40, 125 * i + basey - 100 + 30, bun4, 15)
                    g.DrawLine(pen1b, 650 + 100, 125 * i + basey - 100 + 72, 650 + 100 + 180 + sa, 125 * i + basey - 100 + 72)
                Else
                    gyou2(0, 125 * i + 125 + basey - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")", 35)
                    gyou2(0 + 100, 125 * i + 125 - 100 + basey + 30, bun2, 15)
                    gyou2(0 + 100 + 40, 125 * i + 125 - 100 + basey, bun1, 15)
                    gyou2(0 + 100 + 40, 125 * i + 125 - 100 + basey + 30, bun4, 15)
                    g.DrawLine(pen1b, 0 + 100, 125 * i + 125 - 100 + 72, 0 + 100 + 180 + sa, 125 * i + 125 - 100 + 72)
                End If
            Next

        End If
        ' =======================================================
        Dim den As Integer = 0
        ' The answer half of layout 4 repeats the parts and the rule shifted down by basey, then
        ' adds the answer text. den moves the whole block horizontally; at 0 it lines up with the
        ' question side.
        basey = 1040
        If moniti(1) = 4 Then  '与式 
            gyou2(0, 90 + basey, mondai(0), 20)
            For i = 1 To 6
                Dim bun1, bun2, bun4 As String
                bun1 = ""
                bun2 = ""
                bun4 = ""
                Dim bun3 As String = mondai(sw(i))
                Dim ri As Integer = bun3.IndexOf("\")
                bun1 = bun3.Substring(0, ri)
                bun3 = bun3.Substring(ri + 1)
                ri = bun3.IndexOf("\")
                bun2 = bun3.Substring(0, ri)
                bun4 = bun3.Substring(ri + 1)
                If i Mod 2 = 0 Then
                    gyou2(650 + den, 125 * i + basey - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")", 35)
                    gyou2(650 + den + 100, 125 * i + basey - 100 + 30, bun2, 15)
                    gyou2(650 + den + 100 + 40, 125 * i + basey - 100, bun1, 15)
                    gyou2(650 + den + 100 + 40, 125 * i + basey - 100 + 30, bun4, 15)
                    g.DrawLine(pen1b, 650 + den + 100, 125 * i + basey - 100 + 72, 650 + den + 100 + 180 + sa, 125 * i + basey - 100 + 72)

                    ' monkotas for the problem is drawn at (x + 140, y + 60). gyou2 adds 12 to y,
                    ' so the text begins at y + 72, just under the rule.
                    gyou2(650 + den + 100 + 40, 125 * i + basey - 100 + 60, monkotas(sw(i)), 15)
                Else
                    gyou2(0 + den, 125 * i + 125 + basey - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")", 35)
                    gyou2(0 + den + 100, 125 * i + 125 - 100 + basey + 30, bun2, 15)
                    gyou2(0 + den + 100 + 40, 125 * i + 125 - 100 + basey, bun1, 15)
                    gyou2(0 + den + 100 + 40, 125 * i + 125 - 100 + basey + 30, bun4, 15)
                    g.DrawLine(pen1b, 0 + den + 100, 125 * i + 125 + basey - 100 + 72, 0 + den + 100 + 180 + sa, 125 * i + 125 + basey - 100 + 72)

                    gyou2(0 + den + 100 + 40, 125 * i + 125 + basey - 100 + 60, monkotas(sw(i)), 15)

                End If
            Next
        End If


        ' The printing and clipboard handlers read the image from PictureBox1, so they see the
        ' finished sheet only after this assignment.
        PictureBox1.Image = img

    End Sub


    ''' <summary>
    ''' Asks for confirmation before copying. Only a Yes answer leads to the clipboard copy and the
    ''' follow-up message.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim ret As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If ret = DialogResult.Yes Then
            With Me.PictureBox1
                If .Image IsNot Nothing Then
                    ' Passing True to SetDataObject keeps the image on the clipboard after the
                    ' application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub

End Class
