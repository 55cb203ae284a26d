' Builds a printable worksheet image from problem data held by Form31. On load it copies Form31's
' arrays and options, picks regular or bold fonts, and draws titles, problems and answers onto one
' 1310×1940 bitmap. The top part holds the questions, and from y 1040 down the same problems
' repeat with their answers. gyou2 and gyou23 each render one marked-up string, expanding marker
' characters into superscripts, tall brackets, roots, arcs and stacked fractions, and they wrap
' lines by a width budget; gyou2 writes to img and gyou23 to img3. The font slots must be assigned
' before either renderer runs. The finished bitmap goes into PictureBox1, and the print and
' clipboard handlers read it back from there.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Drawing.Printing
Public Class Form32
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Worksheet bitmap: questions in the top part, the answer copy starting at y 1040. gyou2,
    ''' gkakko and the load-time layout draw on it through g, and PictureBox1 displays it, so
    ''' printed and copied output both come from this image.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Narrow 300×600 bitmap that gyou23 and kakko draw on through g3, kept apart from the
    ''' worksheet image.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fonts are created once per form instance. Japanese faces carry body text and symbols, and
    ''' Times New Roman italic is used for Latin letters. Most are reached only through the fonttype
    ''' slots that Form32_Load fills.
    ''' </summary>
    Dim fntcm As Font = New Font("Times New Roman", 23)
    Dim fnts As Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As Font = New System.Drawing.Font("ＭＳ 明朝", 20)
    ''' <summary>
    ''' Bold twins of the 20-point and 40-point faces. Form32_Load puts them into fonttype1 and
    ''' fonttype4 when Form31.RadioButton1 is checked.
    ''' </summary>
    Dim fntb As Font = New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As Font = New System.Drawing.Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As Font = New System.Drawing.Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As Font = New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As Font = New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As Font = New Font("Times New Roman", 26)
    Dim fntcc As Font = New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As Font = New Font("Times New Roman", 22, FontStyle.Italic Or FontStyle.Bold)
    Dim fntg As Font = New System.Drawing.Font("ＭＳ 明朝", 16)
    Dim fntgi As Font = New System.Drawing.Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As Font = New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As Font = New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As Font = New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As Font = New System.Drawing.Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b, a 1-pixel black pen, draws every rule in this form: root overbars, fraction bars,
    ''' arcs, the layout-4 lines and the name box.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(System.Drawing.Color.Black, 1)
    Dim npen As New Pen(System.Drawing.Color.Black, 1)
    Dim pen1r As New Pen(System.Drawing.Color.Red, 1)

    Dim rnd As New Random()
    ''' <summary>
    ''' Layout switches copied from Form31 in Form32_Load. Index 1 picks the layout (1, 2 or 4; any
    ''' other value leaves only the titles). Index 10 tunes answer placement: 2, 3 and 4 set the
    ''' answer column offset, 6 moves layout 1's answers below each problem, and 3 also lengthens
    ''' the layout-4 rules.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Extra answer line for each problem in layout 4. It is drawn 60 px below the problem's row,
    ''' in the answer half only, and indices 1 to 10 are read.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' Marked-up problem strings: index 0 is the heading and 1 to 10 are the problems. In layout 4
    ''' each problem holds three parts separated by backslashes. Only indices 0 to 100 are filled
    ''' from Form31.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Answers for the answer half. For problem n the code reads n, n+10 and n+20 as up to three
    ''' answer lines and skips empty entries, so indices 1 to 30 are the ones that matter.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Font slots used by gyou2 and gyou23: 1 for body text, 2 for small digits, 3 for italic
    ''' letters and 4 for titles. They stay Nothing until Form32_Load assigns them, so the renderers
    ''' must not run before the form has loaded.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Counts Shift_JIS bytes. gyou2 and gyou23 compare this with a character's length to tell
    ''' half-width from full-width: one byte for "a", two for "あ". That choice gives a 14 px or a 28
    ''' px advance.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        'バイト数を返す
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length;
    ''' sRight("abcde", 2) gives "de". A negative iLength makes Substring throw, and a Nothing
    ''' target throws on .Length.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, _
   ByVal iLength As Integer) As String
        If iLength > stTarget.Length Then
            sRight = stTarget
        Else
            sRight = stTarget.Substring(stTarget.Length - iLength)
        End If
    End Function
    ''' <summary>
    ''' Counterpart of sRight taken from the start: sLeft("abcde", 2) gives "ab", an oversized
    ''' length returns the whole string, and a negative length throws from Substring.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, _
   ByVal iLength As Integer) As String
        If iLength > stTarget.Length Then
            sLeft = stTarget
        Else
            sLeft = stTarget.Substring(0, iLength)
        End If
    End Function
    ''' <summary>
    ''' Prints the worksheet. A fresh PrintDocument is built on each click and wired to
    ''' pd_PrintPage, which draws whatever PictureBox1 currently shows.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click


        Dim PrintDocument1 = New PrintDocument
        AddHandler PrintDocument1.PrintPage, AddressOf pd_PrintPage
        Dim pdlg As New PrintDialog
        pdlg.Document = PrintDocument1
        Dim psdlg As New PageSetupDialog
        psdlg.Document = PrintDocument1
        ' Margins are in hundredths of an inch, so 150 is 1.5 inches on every side. They are set
        ' before the setup dialog opens, and pd_PrintPage fits the image into the MarginBounds
        ' that result.
        psdlg.PageSettings.Margins.Top = 150
        psdlg.PageSettings.Margins.Bottom = 150
        psdlg.PageSettings.Margins.Right = 150
        psdlg.PageSettings.Margins.Left = 150
        ' The printer dialog comes first and the page setup dialog second; cancelling either one
        ' leaves the job unprinted.
        If pdlg.ShowDialog = DialogResult.OK Then
            If psdlg.ShowDialog = DialogResult.OK Then
                PrintDocument1.Print()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Scales the whole bitmap to fit MarginBounds, keeping its shape. For example, A4 (827×1169)
    ''' with 150 margins gives a 527×869 box for a 1310×1940 image, so the sheet prints 527 wide.
    ''' HasMorePages is always False, so this is always a single page.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        '印刷範囲
        Dim bounds As Rectangle = e.MarginBounds
        ' Reads the image back from the picture box rather than from img. If PictureBox1.Image is
        ' Nothing, pimg.Width throws.
        Dim pimg As Image = PictureBox1.Image
        ' Math.Min takes the tighter of the two ratios so that both sides fit. On Letter paper
        ' (850×1100) with 150 margins the box is 550×800. 550/1310 ≈ 0.420 and 800/1940 ≈ 0.412,
        ' so 0.412 wins and the image prints at about 540×800.
        Dim scale As Double = Math.Min(bounds.Width / pimg.Width, bounds.Height / pimg.Height)
        ' Keeps the margin's top-left corner and replaces only the size, so any spare room ends up
        ' to the right or below. CInt rounds to the nearest integer, and halves go to the even
        ' value.
        bounds = New Rectangle(bounds.X, bounds.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        '画像の印刷
        e.Graphics.DrawImage(PictureBox1.Image, bounds)
        '印刷するページがまだあるか
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a stretched opening brace on g3 (img3). The brace is rendered into a 30×60 white tile,
    ''' then scaled to 30 wide and bai tall, so bai = 120 doubles its height. The tile's white
    ''' background is copied too and blanks whatever already lay under that 30×bai area.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img9 As New Bitmap(30, 60)
        Dim g9 As Graphics = Graphics.FromImage(img9)
        ' A new Bitmap starts transparent. Without this fill the stretched copy would leave the
        ' pixels beneath it showing instead of painting a white box.
        g9.FillRectangle(System.Drawing.Brushes.White, 0, 0, 30, 60)

        g9.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img9, xx - 10, yy - 13, 30, bai)
        ' A new tile and Graphics are allocated on every call, so both are released here before
        ' returning.
        g9.Dispose()
        img9.Dispose()
    End Sub
    ''' <summary>
    ''' Same stretched brace as kakko, but drawn onto g, the worksheet bitmap, with the same white
    ''' box over the covered area.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img9 As New Bitmap(30, 60)
        Dim g9 As Graphics = Graphics.FromImage(img9)
        g9.FillRectangle(System.Drawing.Brushes.White, 0, 0, 30, 60)

        g9.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img9, xx - 10, yy - 13, 30, bai)
        g9.Dispose()
        img9.Dispose()
    End Sub
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim imgz As New Bitmap(50, 100)
        Dim gz As Graphics = Graphics.FromImage(imgz)


        Dim rukot1 As Integer
        Dim rukot2 As Integer
        Dim i As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim i4 As Integer
        Dim i5 As Integer
        Dim ii1 As Integer
        Dim jj As Integer
        Dim bunsi As Integer
        Dim bunmo As Integer
        Dim wx As Integer
        Dim haba As Integer
        Dim rootx As Integer
        Dim rootn As Integer
        Dim bunsino As Integer
        Dim bunmono As Integer
        Dim bunsih As String
        Dim bunmoh As String
        Dim bunsis As String
        Dim bunmos As String
        Dim bunsiF As Boolean = False
        Dim ex1 As Integer
        ' Line pitch: each wrap moves yy down 40 px.
        ex1 = 40
        ' The extra 12 px lets raised items, such as superscripts and numerators drawn at yy−12,
        ' land at the caller's y, with ordinary text 12 px lower.
        yy = 12 + yy

        ' rukot1 is the pixel offset within the current line. rukot2 counts the half-width columns
        ' used, with full-width glyphs counting two. Both reset on each wrap.
        rukot1 = 0
        rukot2 = 0
        ' The bound st.Length is read once, at loop entry. Tokens that consume several characters
        ' in one pass therefore pad st with spaces, so the Remove at the bottom still has a
        ' character to take on every later pass. The leftover passes draw those spaces, which
        ' advance the pen and count toward wrapping.
        For i = 1 To st.Length
            ' Þ and Ý draw nothing and take no width. They only switch bunsiF, which lowers plain
            ' denominator characters by 4 px in later fractions. ß and á inside a denominator also
            ' set the flag, and it stays set until a Ý appears, even across fractions.
            If Strings.Left(st, 1) = "Þ" Then
                bunsiF = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    bunsiF = False
                Else
                    ' A first character in the a–z range is an italic Latin letter in fonttype3,
                    ' nudged 4 px up from the text line.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then

                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + rukot1, yy - 6 + 2)
                        ' m and w are wider, so they advance 22 px instead of 15.
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            rukot1 = rukot1 + 22
                        Else
                            rukot1 = rukot1 + 15
                        End If
                        rukot2 = rukot2 + 1
                    Else
                        ' $…$ draws its body in 20-point italic as one string. Trace st = "$ab$x":
                        ' after the $ is dropped, st is "ab$x   " and the body is "ab". st then
                        ' becomes "$x" plus seven spaces, and the closing $ is removed at the
                        ' bottom of the loop. Without a closing $, IndexOf gives −1 and
                        ' Strings.Left throws.
                        If Strings.Left(st, 1) = "$" Then
                            st = st.Remove(0, 1) + "   "
                            i1 = st.IndexOf("$")
                            bunsih = Strings.Left(st, i1)
                            bunsis = ""
                            ' Body length + 2 spaces, plus the three added above, exceed the len +
                            ' 1 extra characters this pass consumes. That keeps st at least as
                            ' long as the passes still to run.
                            For i3 = 1 To bunsih.Length + 2 Step 1
                                bunsis = bunsis + " "
                            Next
                            st = st.Remove(0, i1) + bunsis
                            g.DrawString(bunsih, fnti, Brushes.Black, xx + rukot1 + 3, yy)
                            ' Each italic body character advances 32 px and one column, so "ab"
                            ' moves the pen 64 px.
                            rukot1 = rukot1 + bunsih.Length * 32
                            rukot2 = rukot2 + bunsih.Length

                        Else
                            ' Ò and Ó draw a small 2 or 3 raised to yy−12. ~ and ¡ below draw 3
                            ' and 4 in the same small font but on the text line. Each of these
                            ' takes 12 px and one column.
                            If Strings.Left(st, 1) = "Ò" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + rukot1 + 3, yy - 12)
                                rukot1 = rukot1 + 12
                                rukot2 = rukot2 + 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + rukot1 + 3, yy - 12)
                                    rukot1 = rukot1 + 12
                                    rukot2 = rukot2 + 1
                                Else
                                    If Strings.Left(st, 1) = "~" Then
                                        g.DrawString("3", fonttype2, Brushes.Black, xx + rukot1 + 3, yy)
                                        rukot1 = rukot1 + 12
                                        rukot2 = rukot2 + 1
                                    Else
                                        If Strings.Left(st, 1) = "¡" Then
                                            g.DrawString("4", fonttype2, Brushes.Black, xx + rukot1 + 3, yy)
                                            rukot1 = rukot1 + 12
                                            rukot2 = rukot2 + 1
                                        Else

                                            ' Í, Ì, Ú and Ù draw (, ), { and } at double height.
                                            ' The glyph goes into the 50×100 scratch bitmap imgz,
                                            ' which is cleared to white each time, and is then
                                            ' stretched to 50×200 on the worksheet, reaching from
                                            ' yy−12 down 200 px.
                                            If Strings.Left(st, 1) = "Í" Then
                                                gz.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                                                gz.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                                ' The white scratch background is copied as well, so
                                                ' anything already drawn in that 50×200 area is
                                                ' painted over, including output of earlier calls
                                                ' lying below. Text drawn afterwards lands on top.
                                                ' Only 11 or 12 px of that width counts as advance.
                                                g.DrawImage(imgz, xx + rukot1 + 5, yy - 12, 50, 200)
                                                rukot1 = rukot1 + 11
                                                rukot2 = rukot2 + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then
                                                    gz.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                                                    gz.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                    g.DrawImage(imgz, xx + rukot1 + 3, yy - 12, 50, 200)
                                                    ' 14 − 5 + 3 nets a 12 px advance for closing
                                                    ' brackets, one more than the 11 px for opening
                                                    ' ones.
                                                    rukot1 = rukot1 + 14 - 5 + 3
                                                    rukot2 = rukot2 + 1
                                                Else
                                                    If Strings.Left(st, 1) = "Ú" Then
                                                        gz.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                                                        gz.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                        g.DrawImage(imgz, xx + rukot1 + 5, yy - 12, 50, 200)
                                                        rukot1 = rukot1 + 11
                                                        rukot2 = rukot2 + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then
                                                            gz.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                                                            gz.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                            g.DrawImage(imgz, xx + rukot1 + 3, yy - 12, 50, 200)
                                                            rukot1 = rukot1 + 14 - 5 + 3
                                                            rukot2 = rukot2 + 1

                                                        Else
                                                            ' &…& draws a root over its body: a √, then each
                                                            ' body character on its own, then an overbar.
                                                            ' Parsing and padding follow the same steps as $…$,
                                                            ' including the throw when the closing & is missing.
                                                            If Strings.Left(st, 1) = "&" Then
                                                                st = st.Remove(0, 1) + "   "
                                                                i1 = st.IndexOf("&")
                                                                bunsih = Strings.Left(st, i1)
                                                                bunsis = ""

                                                                For i3 = 1 To bunsih.Length + 2 Step 1
                                                                    bunsis = bunsis + " "
                                                                Next
                                                                st = st.Remove(0, i1) + bunsis
                                                                ' The √ sign uses fnt rather than fonttype1, so it
                                                                ' keeps regular weight in the bold setting. It takes
                                                                ' 19 px and one column.
                                                                g.DrawString("√", fnt, Brushes.Black, xx + rukot1 + 3, yy)
                                                                rukot1 = rukot1 + 19
                                                                rukot2 = rukot2 + 1
                                                                bunmos = bunsih
                                                                ' Walks a copy of the body one character at a time,
                                                                ' trimming bunmos after each, so that widths can
                                                                ' differ per character. Letters take 18 px (both
                                                                ' branches add 18), a ^ gives a small 2 taking 10,
                                                                ' characters from ' through 9 take 15, and anything
                                                                ' else takes 23.
                                                                For i5 = 1 To bunsih.Length
                                                                    If Strings.Left(bunmos, 1) >= "a" And Strings.Left(bunmos, i) < "{" Then

                                                                        g.DrawString(Strings.Left(bunmos, 1), fonttype3, Brushes.Black, xx + rukot1, yy - 6 + 3)
                                                                        If Strings.Left(bunmos, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                            rukot1 = rukot1 + 18
                                                                        Else
                                                                            rukot1 = rukot1 + 18
                                                                        End If
                                                                        rukot2 = rukot2 + 1
                                                                    Else
                                                                        If Strings.Left(bunmos, 1) = "^" Then
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + rukot1, yy)
                                                                            rukot1 = rukot1 + 10
                                                                            rukot2 = rukot2 + 1
                                                                        Else
                                                                            ' In character-code order this range runs from '
                                                                            ' through 9, so it covers the digits, parentheses, +
                                                                            ' − . / and a few other signs.
                                                                            If Strings.Left(bunmos, 1) >= "'" And Strings.Left(bunmos, 1) < ":" Then

                                                                                g.DrawString(Strings.Left(bunmos, 1), fonttype1, Brushes.Black, xx + rukot1, yy - 6 + 7)
                                                                                rukot1 = rukot1 + 15
                                                                                rukot2 = rukot2 + 1
                                                                            Else

                                                                                g.DrawString(Strings.Left(bunmos, 1), fonttype1, Brushes.Black, xx + rukot1, yy - 6 + 7)
                                                                                rukot1 = rukot1 + 23
                                                                                rukot2 = rukot2 + 1
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    bunmos = bunmos.Remove(0, 1)
                                                                Next
                                                                ' The overbar sits at yy+1. It ends 5 px past the
                                                                ' pen and starts len·16 − 10 px back from it. For
                                                                ' "&3&" from offset 0, the √ moves the pen to 19 and
                                                                ' the 3 to 34, so the bar runs from 28 to 39.
                                                                g.DrawLine(pen1b, xx + rukot1 - bunsih.Length * 16 + 10, yy + 1, xx + rukot1 + 5, yy + 1)
                                                            Else
                                                                ' @…@ prints its body upright in fonttype1 as one
                                                                ' string, at 16 px and one column per character. It
                                                                ' parses and pads as $…$ does.
                                                                If Strings.Left(st, 1) = "@" Then
                                                                    st = st.Remove(0, 1) + "   "
                                                                    i1 = st.IndexOf("@")
                                                                    bunsih = Strings.Left(st, i1)
                                                                    bunsis = ""
                                                                    For i3 = 1 To bunsih.Length + 2 Step 1
                                                                        bunsis = bunsis + " "
                                                                    Next
                                                                    st = st.Remove(0, i1) + bunsis
                                                                    g.DrawString(bunsih, fonttype1, Brushes.Black, xx + rukot1 + 3, yy)
                                                                    rukot1 = rukot1 + bunsih.Length * 16
                                                                    rukot2 = rukot2 + bunsih.Length
                                                                Else
                                                                    ' ¢…¢ prints its body like @…@ and adds an arc over
                                                                    ' it. DrawArc starts at 185° and sweeps 170°,
                                                                    ' passing 270°, the top of the ellipse, so the curve
                                                                    ' bows upward from yy−2.
                                                                    If Strings.Left(st, 1) = "¢" Then
                                                                        st = st.Remove(0, 1) + "   "
                                                                        i1 = st.IndexOf("¢")
                                                                        bunsih = Strings.Left(st, i1)
                                                                        bunsis = ""
                                                                        For i3 = 1 To bunsih.Length + 2 Step 1
                                                                            bunsis = bunsis + " "
                                                                        Next
                                                                        st = st.Remove(0, i1) + bunsis
                                                                        g.DrawString(bunsih, fonttype1, Brushes.Black, xx + rukot1 + 3, yy)
                                                                        ' A two-character body gets an arc 24 px wide; every
                                                                        ' other length, one included, gets 36 px.
                                                                        If bunsih.Length = 2 Then
                                                                            g.DrawArc(pen1b, xx + rukot1 + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, xx + rukot1 + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If
                                                                        rukot1 = rukot1 + bunsih.Length * 16
                                                                        rukot2 = rukot2 + bunsih.Length

                                                                    Else
                                                                        ' Æ stacks + over − to form a ± sign, with the − 10
                                                                        ' px lower. It takes 17 px and one column.
                                                                        If Strings.Left(st, 1) = "Æ" Then
                                                                            g.DrawString("+", fonttype1, Brushes.Black, xx + rukot1 + 3, yy - 2)
                                                                            g.DrawString("-", fonttype1, Brushes.Black, xx + rukot1 + 3, yy + 8)
                                                                            rukot1 = rukot1 + 17
                                                                            rukot2 = rukot2 + 1
                                                                        Else
                                                                            ' ^ gives a small 2 on the text line, not raised
                                                                            ' like Ò.
                                                                            If Strings.Left(st, 1) = "^" Then
                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + rukot1 + 3, yy)
                                                                                rukot1 = rukot1 + 12
                                                                                rukot2 = rukot2 + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then

                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + rukot1 + 3, yy - 12)
                                                                                    rukot1 = rukot1 + 12
                                                                                    rukot2 = rukot2 + 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then
                                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + rukot1 + 3, yy - 12)
                                                                                        rukot1 = rukot1 + 12
                                                                                        rukot2 = rukot2 + 1
                                                                                    Else
                                                                                        ' #num/den# is a stacked fraction. Trace st =
                                                                                        ' "#2/3#x": after the # goes, st is "2/3#x  " and
                                                                                        ' "/" sits at index 1, so the numerator is "2". The
                                                                                        ' rest becomes "3#x…", and the next # gives the
                                                                                        ' denominator "3". st then starts with the closing
                                                                                        ' #, which is removed at the bottom of the loop. A
                                                                                        ' missing / or closing # leaves IndexOf at −1, and
                                                                                        ' Strings.Left throws.
                                                                                        If Strings.Left(st, 1) = "#" Then
                                                                                            st = st.Remove(0, 1) + "  "
                                                                                            i1 = st.IndexOf("/")
                                                                                            bunsih = Strings.Left(st, i1)
                                                                                            ' The padding is fixed at 2 + 22 + 22 characters,
                                                                                            ' each run ending in a full-width U+3000 space,
                                                                                            ' whatever the fraction's length. A pass consumes
                                                                                            ' num + den + 3 characters, so this padding covers
                                                                                            ' fractions whose two parts total up to 44
                                                                                            ' characters.
                                                                                            st = st.Remove(0, i1 + 1) + "                   " + ChrW(12288) + "  "
                                                                                            i1 = st.IndexOf("#")
                                                                                            bunmoh = Strings.Left(st, i1)
                                                                                            st = st.Remove(0, i1) + "                    " + ChrW(12288) + " "
                                                                                            ' A 2 px gap comes before every fraction, including
                                                                                            ' the collapsed 0 and n/1 forms.
                                                                                            rukot1 = rukot1 + 2
                                                                                            ' A zero numerator collapses the fraction to a
                                                                                            ' single 0 and ignores the denominator: "#0/5#"
                                                                                            ' prints 0.
                                                                                            If bunsih = "0" Then
                                                                                                g.DrawString("0", fonttype1, Brushes.Black, xx + rukot1, yy)
                                                                                                rukot1 = rukot1 + 15
                                                                                                rukot2 = rukot2 + 1
                                                                                            Else
                                                                                                ' A denominator of 1 prints the numerator inline at
                                                                                                ' 15 px per character: "#7/1#" prints 7.
                                                                                                If bunmoh = "1" Then
                                                                                                    g.DrawString(bunsih, fonttype1, Brushes.Black, xx + rukot1, yy)
                                                                                                    rukot1 = rukot1 + bunsih.Length * 15
                                                                                                    rukot2 = rukot2 + bunsih.ToString.Length
                                                                                                Else
                                                                                                    ' Numerator shorter than denominator: the numerator
                                                                                                    ' is shifted right by wx = 7 px per character of
                                                                                                    ' difference, and the denominator starts at the left
                                                                                                    ' edge. For "#1/12#", wx = 7.
                                                                                                    If bunsih.ToString.Length < bunmoh.ToString.Length Then
                                                                                                        wx = (bunmoh.ToString.Length - bunsih.ToString.Length) * 7
                                                                                                        ' bunsino is the numerator's running pen, starting 5
                                                                                                        ' px in from the fraction's left edge. The root
                                                                                                        ' counters are locals shared by every fraction in
                                                                                                        ' the string, so they are reset for each one.
                                                                                                        bunsino = xx + rukot1 + 5
                                                                                                        ii1 = 0
                                                                                                        i2 = 0
                                                                                                        bunmono = 0
                                                                                                        i4 = 0
                                                                                                        jj = 0
                                                                                                        For bunsi = 0 To bunsih.Length - 1 Step 1
                                                                                                            ' A √ in the numerator records where its overbar
                                                                                                            ' starts and how far it runs. rootx is the pen just
                                                                                                            ' after the sign. rootn counts from the first √ to
                                                                                                            ' the end, so "2√3" gives 3 − 1 = 2.
                                                                                                            If bunsih.Substring(bunsi, 1) = "√" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, bunsino + wx, yy - 12)
                                                                                                                i2 = bunsino + 15 + 5
                                                                                                                bunsino = bunsino + 15 + 2
                                                                                                                ii1 = 6
                                                                                                                i4 = 2
                                                                                                                rootx = bunsino
                                                                                                                rootn = bunsih.Length - bunsih.IndexOf("√")
                                                                                                            Else
                                                                                                                If bunsih.Substring(bunsi, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, bunsino + wx, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, bunsino + wx, yy - 4)
                                                                                                                    bunsino = bunsino + 14
                                                                                                                Else
                                                                                                                    If bunsih.Substring(bunsi, 1) = "^" Then
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, bunsino + 4 + wx, yy - 12)
                                                                                                                        bunsino = bunsino + 10
                                                                                                                    Else
                                                                                                                        ' Letters go in italic fonttype3, 3 px above the
                                                                                                                        ' numerator row; other characters go in fonttype1.
                                                                                                                        ' Both advance 14 px.
                                                                                                                        If bunsih.Substring(bunsi, 1) >= "a" And bunsih.Substring(bunsi, 1) <= "z" Then
                                                                                                                            g.DrawString(bunsih.Substring(bunsi, 1), fonttype3, Brushes.Black, bunsino + wx, yy - 12 + (-5 + 2))
                                                                                                                        Else
                                                                                                                            g.DrawString(bunsih.Substring(bunsi, 1), fonttype1, Brushes.Black, bunsino + wx, yy - 12)
                                                                                                                        End If
                                                                                                                        bunsino = bunsino + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                                If ii1 = 6 Then
                                                                                                                    If bunsih.Substring(bunsi, 1) = "+" Or bunsih.Substring(bunsi, 1) = "-" Then
                                                                                                                        jj = bunsino + 5 - 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' Root bar for this branch: from rootx + wx, running
                                                                                                        ' 15·rootn − 7 px. For example, rootn = 2 gives 23
                                                                                                        ' px, drawn whenever the numerator holds a √.
                                                                                                        If bunsih.IndexOf("√") >= 0 Then
                                                                                                            g.DrawLine(pen1b, rootx + wx, yy - 12 + 1, rootx + wx + 15 * rootn - 7, yy - 12 + 1)
                                                                                                        End If
                                                                                                        ' The denominator row sits 23 px below the numerator
                                                                                                        ' row, at yy+11, with a fixed 15 px pitch starting 5
                                                                                                        ' px in. Letters rise 3 px, ^ becomes a small 2 set
                                                                                                        ' 2 px lower, and ß and á are roots.
                                                                                                        For i1 = 0 To bunmoh.Length - 1
                                                                                                            If bunmoh.Substring(i1, 1) >= "a" And bunmoh.Substring(i1, 1) <= "z" Then
                                                                                                                g.DrawString(bunmoh.Substring(i1, 1), fonttype3, Brushes.Black, xx + rukot1 + 5 + 15 * i1, 23 + yy - 12 + (-5) + 2)
                                                                                                            Else
                                                                                                                If bunmoh.Substring(i1, 1) = "^" Then
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + rukot1 + 5 + 15 * i1, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    ' ß draws a √ 4 px lower, then a 10 px overbar at
                                                                                                                    ' yy+16 that starts 25 px right of the sign's x; á
                                                                                                                    ' does the same with a 25 px bar. Both set bunsiF,
                                                                                                                    ' so the plain characters that follow drop 4 px to
                                                                                                                    ' match.
                                                                                                                    If bunmoh.Substring(i1, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + rukot1 + 5 + 15 * i1, 23 + yy - 12 + 4)
                                                                                                                        bunsiF = True
                                                                                                                        g.DrawLine(pen1b, xx + rukot1 + 15 + 15 * (i1 + 1), 25 + yy - 9, xx + rukot1 + 15 + 15 * (i1 + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If bunmoh.Substring(i1, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + rukot1 + 5 + 15 * i1, 23 + yy - 12 + 4)
                                                                                                                            bunsiF = True
                                                                                                                            g.DrawLine(pen1b, xx + rukot1 + 15 + 15 * (i1 + 1), 25 + yy - 9, xx + rukot1 + 15 + 15 * (i1 + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            ' With bunsiF set, by a Þ earlier in the string or
                                                                                                                            ' by a root earlier in some denominator, plain
                                                                                                                            ' characters drop 4 px to the root's baseline.
                                                                                                                            If bunsiF = False Then
                                                                                                                                g.DrawString(bunmoh.Substring(i1, 1), fonttype1, Brushes.Black, xx + rukot1 + 5 + 15 * i1, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(bunmoh.Substring(i1, 1), fonttype1, Brushes.Black, xx + rukot1 + 5 + 15 * i1, 23 + yy - 12 + 4)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        ' Here the fraction bar's width follows the longer
                                                                                                        ' denominator: haba = 13·len + 5. For "#1/12#", haba
                                                                                                        ' = 31, the bar runs from 5 to 44 px past the pen,
                                                                                                        ' rukot1 grows by 43 (plus the 2 px gap) and rukot2
                                                                                                        ' grows by 3.
                                                                                                        haba = bunmoh.ToString.Length * 13 + 5
                                                                                                        g.DrawLine(pen1b, xx + rukot1 + 5, 25 + yy - 12, xx + rukot1 + haba + 13, 25 + yy - 12)
                                                                                                        rukot1 = rukot1 + haba + 7 + 5
                                                                                                        rukot2 = rukot2 + bunmoh.ToString.Length + 1
                                                                                                    Else
                                                                                                        ' Numerator at least as long as the denominator: the
                                                                                                        ' numerator starts at the left edge, and the
                                                                                                        ' denominator is shifted by wx = 7 px per character
                                                                                                        ' of difference. Unlike the branch above, a root
                                                                                                        ' here gets an overbar that can stop before a
                                                                                                        ' trailing + or −.
                                                                                                        wx = (bunsih.ToString.Length - bunmoh.ToString.Length) * 7
                                                                                                        bunsino = xx + rukot1 + 5
                                                                                                        ii1 = 0
                                                                                                        i2 = 0
                                                                                                        bunmono = 0
                                                                                                        i4 = 0
                                                                                                        jj = 0
                                                                                                        For bunsi = 0 To bunsih.Length - 1 Step 1
                                                                                                            ' i2 marks where the overbar will start, 20 px after
                                                                                                            ' the √. ii1 = 6 later widens the fraction bar, and
                                                                                                            ' i4 = 2 nudges the denominator right whenever a
                                                                                                            ' root is present.
                                                                                                            If bunsih.Substring(bunsi, 1) = "√" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, bunsino, yy - 12)
                                                                                                                i2 = bunsino + 15 + 5
                                                                                                                bunsino = bunsino + 15 + 2
                                                                                                                ii1 = 6
                                                                                                                i4 = 2
                                                                                                            Else
                                                                                                                If bunsih.Substring(bunsi, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, bunsino, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, bunsino, yy - 4)
                                                                                                                    bunsino = bunsino + 14
                                                                                                                Else
                                                                                                                    If bunsih.Substring(bunsi, 1) = "^" Then
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, bunsino + 4, yy - 12)
                                                                                                                        bunsino = bunsino + 10
                                                                                                                    Else
                                                                                                                        If bunsih.Substring(bunsi, 1) >= "a" And bunsih.Substring(bunsi, 1) <= "z" Then
                                                                                                                            g.DrawString(bunsih.Substring(bunsi, 1), fonttype3, Brushes.Black, bunsino + 0, yy - 12 + (-5))
                                                                                                                        Else
                                                                                                                            g.DrawString(bunsih.Substring(bunsi, 1), fonttype1, Brushes.Black, bunsino + 0, yy - 12)
                                                                                                                        End If
                                                                                                                        bunsino = bunsino + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                                ' After a root, each + or − moves the bar's end jj
                                                                                                                ' to 5 px past that sign's left edge; a later sign
                                                                                                                ' pushes jj further right.
                                                                                                                If ii1 = 6 Then
                                                                                                                    If bunsih.Substring(bunsi, 1) = "+" Or bunsih.Substring(bunsi, 1) = "-" Then
                                                                                                                        jj = bunsino + 5 - 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The overbar runs from i2 to jj when a sign
                                                                                                        ' followed the root, and otherwise to 5 px past the
                                                                                                        ' numerator. Trace "√2+1" from pen B: the √ puts i2
                                                                                                        ' at B+20 and the pen at B+17, the 2 moves the pen
                                                                                                        ' to B+31, the + is drawn there so jj = B+36, and
                                                                                                        ' the 1 ends at B+59. bunmono = B+64 > jj, so the
                                                                                                        ' bar covers B+20 to B+36, over the 2 only.
                                                                                                        If ii1 = 6 Then
                                                                                                            bunmono = bunsino + 5
                                                                                                            If bunmono > jj And jj > 0 Then
                                                                                                                g.DrawLine(pen1b, i2, yy - 12 + 1, jj, yy - 12 + 1)
                                                                                                            Else
                                                                                                                g.DrawLine(pen1b, i2, yy - 12 + 1, bunmono, yy - 12 + 1)
                                                                                                            End If
                                                                                                        End If


                                                                                                        ' The denominator is shifted right by wx, plus i4 =
                                                                                                        ' 2 when the numerator holds a root, and keeps a 15
                                                                                                        ' px pitch. For "#√2+1/3#", wx = (4 − 1)·7 = 21, so
                                                                                                        ' the 3 sits 28 px in.
                                                                                                        For i1 = 0 To bunmoh.Length - 1
                                                                                                            If bunmoh.Substring(i1, 1) >= "a" And bunmoh.Substring(i1, 1) <= "z" Then
                                                                                                                g.DrawString(bunmoh.Substring(i1, 1), fonttype3, Brushes.Black, xx + rukot1 + 5 + wx + i4 + 0 + 15 * i1, 23 + yy - 12 + (-5) + 2)
                                                                                                            Else
                                                                                                                If bunmoh.Substring(i1, 1) = "^" Then
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + rukot1 + 5 + wx + i4 + 0 + 15 * i1, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If bunmoh.Substring(i1, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + rukot1 + 5 + wx + i4 + 0 + 15 * i1, 23 + yy - 12 + 4)
                                                                                                                        bunsiF = True
                                                                                                                        g.DrawLine(pen1b, xx + rukot1 + 15 + wx + i4 + 0 + 15 * (i1 + 1), 25 + yy - 9, xx + rukot1 + 15 + wx + i4 + 0 + 15 * (i1 + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If bunmoh.Substring(i1, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + rukot1 + 5 + wx + i4 + 0 + 15 * i1, 23 + yy - 12 + 4)
                                                                                                                            bunsiF = True
                                                                                                                            g.DrawLine(pen1b, xx + rukot1 + 15 + wx + i4 + 0 + 15 * (i1 + 1), 25 + yy - 9, xx + rukot1 + 15 + wx + i4 + 0 + 15 * (i1 + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If bunsiF = False Then
                                                                                                                                g.DrawString(bunmoh.Substring(i1, 1), fonttype1, Brushes.Black, xx + rukot1 + 5 + wx + i4 + 0 + 15 * i1, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(bunmoh.Substring(i1, 1), fonttype1, Brushes.Black, xx + rukot1 + 5 + wx + i4 + 0 + 15 * i1, 23 + yy - 12 + 4)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        ' Here the bar width follows the numerator: haba =
                                                                                                        ' 14·len + 5, plus ii1 when a root is present. For
                                                                                                        ' "#3/4#" the bar runs from 5 to 26 px and the pen
                                                                                                        ' moves 26. For "#√2+1/3#", haba = 61, and both the
                                                                                                        ' bar end and the advance are 74.
                                                                                                        haba = bunsih.ToString.Length * 14 + 5
                                                                                                        g.DrawLine(pen1b, xx + rukot1 + 5, 25 + yy - 12, xx + rukot1 + haba + 7 + ii1, 25 + yy - 12)
                                                                                                        rukot1 = rukot1 + haba + 7 + 5 + ii1 - 5
                                                                                                        rukot2 = rukot2 + bunsih.ToString.Length + 1
                                                                                                    End If

                                                                                                End If

                                                                                            End If
                                                                                        Else
                                                                                            ' Any other character is drawn as itself in
                                                                                            ' fonttype1. A half-width one (one Shift_JIS byte)
                                                                                            ' advances 14 px and one column; a full-width one
                                                                                            ' advances 28 px and two columns.
                                                                                            g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + rukot1, yy)
                                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                rukot1 = rukot1 + 14
                                                                                                rukot2 = rukot2 + 1
                                                                                            Else
                                                                                                ' A ° that counts as two bytes is drawn full-width
                                                                                                ' but advances only 12 px, though it still uses two
                                                                                                ' columns.
                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    rukot1 = rukot1 + 28 - 16
                                                                                                Else
                                                                                                    rukot1 = rukot1 + 28
                                                                                                End If
                                                                                                rukot2 = rukot2 + 2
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
            ' The wrap test runs after every pass. For su = 30 the line breaks at 60 columns or
            ' past 810 px, whichever comes first. The current character is still st's first, so
            ' Mid(st, 2, 1) is the next one.
            If rukot2 >= su * 2 Or rukot1 > 27 * su Then

                ' A comma or full stop due next is pulled onto the end of this line instead of
                ' starting the next one. It is drawn here. Then the current character is dropped,
                ' with a space appended to keep the length, so the punctuation becomes first and
                ' the Remove below discards it.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + rukot1, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                bunmo = rukot1
                rukot2 = 0
                ' The next line is 40 px lower and starts again at xx, with rukot1 and rukot2 back
                ' at zero.
                yy = yy + ex1
                rukot1 = 0
            End If
            ' Each pass ends by dropping one character: the one just handled, a token's closing
            ' marker, or pulled-up punctuation.
            st = st.Remove(0, 1)

        Next
        ' The scratch bitmap for tall brackets is freed once per call, after the last pass.
        gz.Dispose()
        imgz.Dispose()

    End Sub
    ''' <summary>
    ''' Lays out a string as gyou2 does, but onto g3, img3's surface. It differs in the details:
    ''' there is no Þ/Ý toggle, √ bodies use the fixed fntcc for letters and fnt for other
    ''' characters, and denominators handle only letters and plain characters, without ^, ß, á or
    ''' the 4 px root drop.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim imgz As New Bitmap(50, 100)
        Dim gz As Graphics = Graphics.FromImage(imgz)


        Dim rukot1 As Integer
        Dim rukot2 As Integer
        Dim i As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim i4 As Integer
        Dim i5 As Integer
        Dim ii1 As Integer
        Dim jj As Integer
        Dim bunsi As Integer
        Dim bunmo As Integer
        Dim wx As Integer
        Dim haba As Integer
        Dim rootx As Integer
        Dim rootn As Integer
        Dim bunsino As Integer
        Dim bunmono As Integer
        Dim bunsih As String
        Dim bunmoh As String
        Dim bunsis As String
        Dim bunmos As String
        Dim ex1 As Integer
        ex1 = 40
        yy = 12 + yy

        rukot1 = 0
        rukot2 = 0
        For i = 1 To st.Length
            ' Letters are tested directly against a to z here; m and w advance 22 px and the
            ' others 15.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then

                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + rukot1, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    rukot1 = rukot1 + 22
                Else
                    rukot1 = rukot1 + 15
                End If
                rukot2 = rukot2 + 1
            Else
                If Strings.Left(st, 1) = "$" Then
                    ' $…$ parses and pads exactly as in gyou2, and throws the same way when the
                    ' closing marker is missing.
                    st = st.Remove(0, 1) + "   "
                    i1 = st.IndexOf("$")
                    bunsih = Strings.Left(st, i1)
                    bunsis = ""
                    For i3 = 1 To bunsih.Length + 2 Step 1
                        bunsis = bunsis + " "
                    Next
                    st = st.Remove(0, i1) + bunsis
                    g3.DrawString(bunsih, fnti, Brushes.Black, xx + rukot1 + 3, yy)
                    rukot1 = rukot1 + bunsih.Length * 32
                    rukot2 = rukot2 + bunsih.Length

                Else
                    If Strings.Left(st, 1) = "Ò" Then

                        g3.DrawString("2", fonttype2, Brushes.Black, xx + rukot1 + 3, yy - 12)
                        rukot1 = rukot1 + 12
                        rukot2 = rukot2 + 1
                    Else
                        If Strings.Left(st, 1) = "Ó" Then
                            g3.DrawString("3", fonttype2, Brushes.Black, xx + rukot1 + 3, yy - 12)
                            rukot1 = rukot1 + 12
                            rukot2 = rukot2 + 1
                        Else
                            If Strings.Left(st, 1) = "~" Then
                                g3.DrawString("3", fonttype2, Brushes.Black, xx + rukot1 + 3, yy)
                                rukot1 = rukot1 + 12
                                rukot2 = rukot2 + 1
                            Else
                                If Strings.Left(st, 1) = "¡" Then
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + rukot1 + 3, yy)
                                    rukot1 = rukot1 + 12
                                    rukot2 = rukot2 + 1
                                Else

                                    If Strings.Left(st, 1) = "Í" Then
                                        gz.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                                        gz.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                        g3.DrawImage(imgz, xx + rukot1 + 5, yy - 12, 50, 200)
                                        rukot1 = rukot1 + 11
                                        rukot2 = rukot2 + 1
                                    Else
                                        If Strings.Left(st, 1) = "Ì" Then
                                            gz.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                                            gz.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                            g3.DrawImage(imgz, xx + rukot1 + 3, yy - 12, 50, 200)
                                            rukot1 = rukot1 + 14 - 5 + 3
                                            rukot2 = rukot2 + 1
                                        Else
                                            If Strings.Left(st, 1) = "Ú" Then
                                                gz.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                                                gz.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                g3.DrawImage(imgz, xx + rukot1 + 5, yy - 12, 50, 200)
                                                rukot1 = rukot1 + 11
                                                rukot2 = rukot2 + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ù" Then
                                                    gz.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                                                    gz.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                    g3.DrawImage(imgz, xx + rukot1 + 3, yy - 12, 50, 200)
                                                    rukot1 = rukot1 + 14 - 5 + 3
                                                    rukot2 = rukot2 + 1

                                                Else
                                                    If Strings.Left(st, 1) = "&" Then
                                                        st = st.Remove(0, 1) + "   "
                                                        i1 = st.IndexOf("&")
                                                        bunsih = Strings.Left(st, i1)
                                                        bunsis = ""

                                                        For i3 = 1 To bunsih.Length + 2 Step 1
                                                            bunsis = bunsis + " "
                                                        Next
                                                        st = st.Remove(0, i1) + bunsis
                                                        g3.DrawString("√", fnt, Brushes.Black, xx + rukot1 + 3, yy)
                                                        rukot1 = rukot1 + 19
                                                        rukot2 = rukot2 + 1
                                                        bunmos = bunsih
                                                        For i5 = 1 To bunsih.Length
                                                            If Strings.Left(bunmos, 1) >= "a" And Strings.Left(bunmos, i) < "{" Then

                                                                ' fntcc is regular italic whatever Form31's bold
                                                                ' option says, unlike the fonttype3 used elsewhere.
                                                                g3.DrawString(Strings.Left(bunmos, 1), fntcc, Brushes.Black, xx + rukot1, yy - 6 + 3)
                                                                If Strings.Left(bunmos, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                    rukot1 = rukot1 + 18
                                                                Else
                                                                    rukot1 = rukot1 + 18
                                                                End If
                                                                rukot2 = rukot2 + 1
                                                            Else
                                                                If Strings.Left(bunmos, 1) = "^" Then
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + rukot1, yy)
                                                                    rukot1 = rukot1 + 10
                                                                    rukot2 = rukot2 + 1
                                                                Else
                                                                    If Strings.Left(bunmos, 1) >= "'" And Strings.Left(bunmos, 1) < ":" Then

                                                                        g3.DrawString(Strings.Left(bunmos, 1), fnt, Brushes.Black, xx + rukot1, yy - 6 + 7)
                                                                        rukot1 = rukot1 + 15
                                                                        rukot2 = rukot2 + 1
                                                                    Else

                                                                        g3.DrawString(Strings.Left(bunmos, 1), fnt, Brushes.Black, xx + rukot1, yy - 6 + 7)
                                                                        rukot1 = rukot1 + 23
                                                                        rukot2 = rukot2 + 1
                                                                    End If
                                                                End If
                                                            End If

                                                            bunmos = bunmos.Remove(0, 1)
                                                        Next
                                                        g3.DrawLine(pen1b, xx + rukot1 - bunsih.Length * 16 + 10, yy + 1, xx + rukot1 + 5, yy + 1)
                                                    Else
                                                        If Strings.Left(st, 1) = "@" Then
                                                            st = st.Remove(0, 1) + "   "
                                                            i1 = st.IndexOf("@")
                                                            bunsih = Strings.Left(st, i1)
                                                            bunsis = ""
                                                            For i3 = 1 To bunsih.Length + 2 Step 1
                                                                bunsis = bunsis + " "
                                                            Next
                                                            st = st.Remove(0, i1) + bunsis
                                                            g3.DrawString(bunsih, fonttype1, Brushes.Black, xx + rukot1 + 3, yy)
                                                            rukot1 = rukot1 + bunsih.Length * 16
                                                            rukot2 = rukot2 + bunsih.Length
                                                        Else
                                                            If Strings.Left(st, 1) = "¢" Then
                                                                st = st.Remove(0, 1) + "   "
                                                                i1 = st.IndexOf("¢")
                                                                bunsih = Strings.Left(st, i1)
                                                                bunsis = ""
                                                                For i3 = 1 To bunsih.Length + 2 Step 1
                                                                    bunsis = bunsis + " "
                                                                Next
                                                                st = st.Remove(0, i1) + bunsis
                                                                g3.DrawString(bunsih, fonttype1, Brushes.Black, xx + rukot1 + 3, yy)
                                                                If bunsih.Length = 2 Then
                                                                    g3.DrawArc(pen1b, xx + rukot1 + 8, yy - 2, 24, 10, 185, 170)
                                                                Else
                                                                    g3.DrawArc(pen1b, xx + rukot1 + 8, yy - 2, 36, 10, 185, 170)
                                                                End If
                                                                rukot1 = rukot1 + bunsih.Length * 16
                                                                rukot2 = rukot2 + bunsih.Length

                                                            Else
                                                                If Strings.Left(st, 1) = "Æ" Then
                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + rukot1 + 3, yy - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + rukot1 + 3, yy + 8)
                                                                    rukot1 = rukot1 + 17
                                                                    rukot2 = rukot2 + 1
                                                                Else
                                                                    If Strings.Left(st, 1) = "^" Then
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + rukot1 + 3, yy)
                                                                        rukot1 = rukot1 + 12
                                                                        rukot2 = rukot2 + 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Ò" Then

                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + rukot1 + 3, yy - 12)
                                                                            rukot1 = rukot1 + 12
                                                                            rukot2 = rukot2 + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "Ó" Then
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + rukot1 + 3, yy - 12)
                                                                                rukot1 = rukot1 + 12
                                                                                rukot2 = rukot2 + 1
                                                                            Else
                                                                                ' Fractions parse and pad exactly as in gyou2,
                                                                                ' including the collapsed 0 and n/1 forms and the
                                                                                ' fixed 46-character padding.
                                                                                If Strings.Left(st, 1) = "#" Then
                                                                                    st = st.Remove(0, 1) + "  "
                                                                                    i1 = st.IndexOf("/")
                                                                                    bunsih = Strings.Left(st, i1)
                                                                                    st = st.Remove(0, i1 + 1) + "                   " + ChrW(12288) + "  "
                                                                                    i1 = st.IndexOf("#")
                                                                                    bunmoh = Strings.Left(st, i1)
                                                                                    st = st.Remove(0, i1) + "                    " + ChrW(12288) + " "
                                                                                    rukot1 = rukot1 + 2
                                                                                    If bunsih = "0" Then
                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + rukot1, yy)
                                                                                        rukot1 = rukot1 + 15
                                                                                        rukot2 = rukot2 + 1
                                                                                    Else
                                                                                        If bunmoh = "1" Then
                                                                                            g3.DrawString(bunsih, fonttype1, Brushes.Black, xx + rukot1, yy)
                                                                                            rukot1 = rukot1 + bunsih.Length * 15
                                                                                            rukot2 = rukot2 + bunsih.ToString.Length
                                                                                        Else
                                                                                            If bunsih.ToString.Length < bunmoh.ToString.Length Then
                                                                                                wx = (bunmoh.ToString.Length - bunsih.ToString.Length) * 7
                                                                                                bunsino = xx + rukot1 + 5
                                                                                                ii1 = 0
                                                                                                i2 = 0
                                                                                                bunmono = 0
                                                                                                i4 = 0
                                                                                                jj = 0
                                                                                                For bunsi = 0 To bunsih.Length - 1 Step 1
                                                                                                    If bunsih.Substring(bunsi, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, bunsino + wx, yy - 12)
                                                                                                        i2 = bunsino + 15 + 5
                                                                                                        bunsino = bunsino + 15 + 2
                                                                                                        ii1 = 6
                                                                                                        i4 = 2
                                                                                                        rootx = bunsino
                                                                                                        rootn = bunsih.Length - bunsih.IndexOf("√")
                                                                                                    Else
                                                                                                        If bunsih.Substring(bunsi, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, bunsino + wx, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, bunsino + wx, yy - 4)
                                                                                                            bunsino = bunsino + 14
                                                                                                        Else
                                                                                                            If bunsih.Substring(bunsi, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, bunsino + 4 + wx, yy - 12)
                                                                                                                bunsino = bunsino + 10
                                                                                                            Else
                                                                                                                If bunsih.Substring(bunsi, 1) >= "a" And bunsih.Substring(bunsi, 1) <= "z" Then
                                                                                                                    g3.DrawString(bunsih.Substring(bunsi, 1), fonttype3, Brushes.Black, bunsino + wx, yy - 12 + (-5 + 2))
                                                                                                                Else
                                                                                                                    g3.DrawString(bunsih.Substring(bunsi, 1), fonttype1, Brushes.Black, bunsino + wx, yy - 12)
                                                                                                                End If
                                                                                                                bunsino = bunsino + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                        If ii1 = 6 Then
                                                                                                            If bunsih.Substring(bunsi, 1) = "+" Or bunsih.Substring(bunsi, 1) = "-" Then
                                                                                                                jj = bunsino + 5 - 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' The root overbar starts at rootx + wx and runs
                                                                                                ' 15·rootn − 7 px, as in gyou2's matching branch.
                                                                                                If bunsih.IndexOf("√") >= 0 Then
                                                                                                    g3.DrawLine(pen1b, rootx + wx, yy - 12 + 1, rootx + wx + 15 * rootn - 7, yy - 12 + 1)
                                                                                                End If

                                                                                                ' Denominator characters here are either letters
                                                                                                ' (italic, 3 px higher) or anything else in
                                                                                                ' fonttype1. There are no ^, ß or á cases and no 4
                                                                                                ' px drop.
                                                                                                For i1 = 0 To bunmoh.Length - 1
                                                                                                    If bunmoh.Substring(i1, 1) >= "a" And bunmoh.Substring(i1, 1) <= "z" Then
                                                                                                        g3.DrawString(bunmoh.Substring(i1, 1), fonttype3, Brushes.Black, xx + rukot1 + 5 + 15 * i1, 23 + yy - 12 + (-5) + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(bunmoh.Substring(i1, 1), fonttype1, Brushes.Black, xx + rukot1 + 5 + 15 * i1, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next

                                                                                                haba = bunmoh.ToString.Length * 13 + 5
                                                                                                g3.DrawLine(pen1b, xx + rukot1 + 5, 25 + yy - 12, xx + rukot1 + haba + 13, 25 + yy - 12)
                                                                                                rukot1 = rukot1 + haba + 7 + 5
                                                                                                rukot2 = rukot2 + bunmoh.ToString.Length + 1
                                                                                            Else
                                                                                                wx = (bunsih.ToString.Length - bunmoh.ToString.Length) * 7
                                                                                                bunsino = xx + rukot1 + 5
                                                                                                ii1 = 0
                                                                                                i2 = 0
                                                                                                bunmono = 0
                                                                                                i4 = 0
                                                                                                jj = 0
                                                                                                For bunsi = 0 To bunsih.Length - 1 Step 1
                                                                                                    If bunsih.Substring(bunsi, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, bunsino, yy - 12)
                                                                                                        i2 = bunsino + 15 + 5
                                                                                                        bunsino = bunsino + 15 + 2
                                                                                                        ii1 = 6
                                                                                                        i4 = 2
                                                                                                    Else
                                                                                                        If bunsih.Substring(bunsi, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, bunsino, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, bunsino, yy - 4)
                                                                                                            bunsino = bunsino + 14
                                                                                                        Else
                                                                                                            If bunsih.Substring(bunsi, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, bunsino + 4, yy - 12)
                                                                                                                bunsino = bunsino + 10
                                                                                                            Else
                                                                                                                If bunsih.Substring(bunsi, 1) >= "a" And bunsih.Substring(bunsi, 1) <= "z" Then
                                                                                                                    ' Letters in this numerator sit 3 px above the row,
                                                                                                                    ' 2 px lower than in gyou2's matching branch.
                                                                                                                    g3.DrawString(bunsih.Substring(bunsi, 1), fonttype3, Brushes.Black, bunsino + 0, yy - 12 + (-5) + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(bunsih.Substring(bunsi, 1), fonttype1, Brushes.Black, bunsino + 0, yy - 12)
                                                                                                                End If
                                                                                                                bunsino = bunsino + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                        If ii1 = 6 Then
                                                                                                            If bunsih.Substring(bunsi, 1) = "+" Or bunsih.Substring(bunsi, 1) = "-" Then
                                                                                                                jj = bunsino + 5 - 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' The overbar runs from i2 to jj, or to 5 px past
                                                                                                ' the numerator, by the same rule as traced for
                                                                                                ' gyou2.
                                                                                                If ii1 = 6 Then
                                                                                                    bunmono = bunsino + 5
                                                                                                    If bunmono > jj And jj > 0 Then
                                                                                                        g3.DrawLine(pen1b, i2, yy - 12 + 1, jj, yy - 12 + 1)
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, i2, yy - 12 + 1, bunmono, yy - 12 + 1)
                                                                                                    End If
                                                                                                End If


                                                                                                For i1 = 0 To bunmoh.Length - 1
                                                                                                    If bunmoh.Substring(i1, 1) >= "a" And bunmoh.Substring(i1, 1) <= "z" Then
                                                                                                        g3.DrawString(bunmoh.Substring(i1, 1), fonttype3, Brushes.Black, xx + rukot1 + 5 + wx + i4 + 0 + 15 * i1, 23 + yy - 12 + (-5) + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(bunmoh.Substring(i1, 1), fonttype1, Brushes.Black, xx + rukot1 + 5 + wx + i4 + 0 + 15 * i1, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next

                                                                                                haba = bunsih.ToString.Length * 14 + 5
                                                                                                g3.DrawLine(pen1b, xx + rukot1 + 5, 25 + yy - 12, xx + rukot1 + haba + 7 + ii1, 25 + yy - 12)
                                                                                                rukot1 = rukot1 + haba + 7 + 5 + ii1 - 5
                                                                                                rukot2 = rukot2 + bunsih.ToString.Length + 1
                                                                                            End If

                                                                                        End If

                                                                                    End If
                                                                                Else
                                                                                    ' Default glyphs: half-width characters take 14 px
                                                                                    ' and one column, full-width ones 28 px and two, and
                                                                                    ' a double-byte ° takes 12 px.
                                                                                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + rukot1, yy)
                                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                        rukot1 = rukot1 + 14
                                                                                        rukot2 = rukot2 + 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "°" Then
                                                                                            rukot1 = rukot1 + 28 - 16
                                                                                        Else
                                                                                            rukot1 = rukot1 + 28
                                                                                        End If
                                                                                        rukot2 = rukot2 + 2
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
            ' Same wrap rule as gyou2: 2·su columns, or more than 27·su pixels, with trailing
            ' punctuation pulled up.
            If rukot2 >= su * 2 Or rukot1 > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + rukot1, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                bunmo = rukot1
                rukot2 = 0
                yy = yy + ex1
                rukot1 = 0
            End If
            st = st.Remove(0, 1)

        Next
        gz.Dispose()
        imgz.Dispose()

    End Sub
    ''' <summary>
    ''' Builds the whole worksheet when the form loads. Fonts are chosen first because every gyou2
    ''' call draws with them. Then Form31's data is copied, the bitmap is cleared, and titles,
    ''' problems and answers are drawn. Last, the image is handed to PictureBox1.
    ''' </summary>
    Private Sub Form32_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Form31.RadioButton1 selects the bold family: bold body text, bold small digits, bold
        ' italic letters and bold titles.
        If Form31.RadioButton1.Checked = True Then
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
        Dim inte As Integer = 0
        Dim inteB As Integer
        Dim seikath As String
        Dim monh As String
        Dim ledha2 As String
        Dim mos As String
        Dim i1 As Integer
        Dim ledha3 As Integer
        Dim wxx As Integer
        ' Copies entries 0 to 100 from Form31's four arrays; mondai(101) to mondai(120) stay
        ' Nothing.
        For inte = 0 To 100 Step 1
            mondai(inte) = Form31.mondai(inte)
            moniti(inte) = Form31.moniti(inte)
            monstkota(inte) = Form31.monstkota(inte)
            monkotas(inte) = Form31.monkotas(inte)
        Next

        ' Clears the whole sheet to white, since a fresh Bitmap starts transparent.
        g.FillRectangle(System.Drawing.Brushes.White, 0, 0, 1310, 1940)
        ' Title at the top. With RadioButton40 checked it is a fixed prefix followed by TextBox1's
        ' text at x 190; otherwise it is TextBox2's text alone at x 100.
        If Form31.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form31.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form31.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds a 550×60 name box at the top right with its label inside, and it is
        ' repeated for the answer half below.
        If Form31.RadioButton3.Checked = True Then

            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)

        End If
        ' i1 = 1040 is the answer half's vertical offset. Every answer-half element is drawn 1040
        ' px below its question-half twin, leaving 900 px of the 1940 px sheet. The title repeats
        ' there with a suffix.
        i1 = 1040
        ' wxx is the x offset of the answer lines beside each problem in layout 1: 350 by default
        ' and for moniti(10) = 4, 400 for 2, and 300 for 3.
        wxx = 350
        If moniti(10) = 2 Then wxx = 400
        If moniti(10) = 3 Then wxx = 300
        If moniti(10) = 4 Then wxx = 350
        If Form31.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form31.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + i1)
        Else
            g.DrawString(Form31.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + i1)
        End If
        If Form31.RadioButton3.Checked = True Then

            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + i1)
            g.DrawRectangle(pen1b, 740, 30 + i1, 550, 60)

        End If


        ' Layout 1, question half: the heading at y 90 with su 20, then the problems in two
        ' columns. Odd problems go left at y = 75n + 75, and even ones go right at x 650 and y =
        ' 75n. So 1 and 2 share y 150, 3 and 4 share y 300, and so on down to y 600.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For ledha As Integer = 1 To 9
                If ledha Mod 2 = 0 Then
                    ' Problem numbers are turned into full-width digits by StrConv and wrapped in
                    ' half-width parentheses.
                    gyou2(650, 75 * ledha, "(" + StrConv(ledha.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(ledha), 30)
                Else
                    gyou2(0, 75 * ledha + 75, "(" + StrConv(ledha.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(ledha), 30)
                End If
            Next
            ' Problem 10 is drawn after the loop with half-width digits, at x 650 and y 750,
            ' beside problem 9.
            gyou2(650, 750, "(10)  " + mondai(10), 30)

        End If
        ' Layout 1, answer half: the same problems with su 35, each followed by its answers
        ' prefixed with =. Problem n reads monstkota(n), (n + 10) and (n + 20), so problem 10
        ' reaches monstkota(30).
        If moniti(1) = 1 Then
            gyou2(0, 90 + i1, mondai(0), 20)
            For ledha As Integer = 1 To 10
                If ledha Mod 2 = 0 Then
                    If ledha = 10 Then
                        gyou2(650, 750 + i1, "(10)  " + mondai(10), 35)
                    Else
                        gyou2(650, 75 * ledha + i1, "(" + StrConv(ledha.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(ledha), 35)
                    End If
                    ' moniti(10) = 6 moves the answers under the problem at x offset 70, with two
                    ' lines at +50 and +100. wxx stays 70 for the rest of the loop.
                    If moniti(10) = 6 Then
                        wxx = 70
                        ' An empty or Nothing entry is skipped, because VB string comparison
                        ' treats Nothing as equal to the empty string.
                        If monstkota(ledha) <> "" Then
                            gyou2(wxx + 650, 75 * ledha + i1 + 50, "=" + monstkota(ledha), 35)
                        End If
                        If monstkota(ledha + 10) <> "" Then
                            gyou2(wxx + 650, 75 * ledha + i1 + 100, "=" + monstkota(ledha + 10), 35)
                        End If
                    Else
                        ' Otherwise up to three answers stack at +0, +50 and +100. The first
                        ' shares the problem's own row, wxx px right of the problem's x.
                        If monstkota(ledha) <> "" Then
                            gyou2(wxx + 650, 75 * ledha + i1, "=" + monstkota(ledha), 35)
                        End If
                        If monstkota(ledha + 10) <> "" Then
                            gyou2(wxx + 650, 75 * ledha + i1 + 50, "=" + monstkota(ledha + 10), 35)
                        End If
                        If monstkota(ledha + 20) <> "" Then
                            gyou2(wxx + 650, 75 * ledha + i1 + 100, "=" + monstkota(ledha + 20), 35)
                        End If
                    End If

                Else
                    ' Left column: the same answer rules apply at x = wxx instead of wxx + 650.
                    gyou2(0, 75 * ledha + 75 + i1, "(" + StrConv(ledha.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(ledha), 35)
                    If moniti(10) = 6 Then
                        wxx = 70
                        If monstkota(ledha) <> "" Then
                            gyou2(wxx, 75 * ledha + 75 + i1 + 50, "=" + monstkota(ledha), 35)
                        End If
                        If monstkota(ledha + 10) <> "" Then
                            gyou2(wxx, 75 * ledha + 75 + i1 + 100, "=" + monstkota(ledha + 10), 35)
                        End If
                    Else


                        If monstkota(ledha) <> "" Then
                            gyou2(wxx, 75 * ledha + 75 + i1, "=" + monstkota(ledha), 35)
                        End If
                        If monstkota(ledha + 10) <> "" Then
                            gyou2(wxx, 75 * ledha + 75 + i1 + 50, "=" + monstkota(ledha + 10), 35)
                        End If
                        If monstkota(ledha + 20) <> "" Then
                            gyou2(wxx, 75 * ledha + 75 + i1 + 100, "=" + monstkota(ledha + 20), 35)
                        End If
                    End If
                End If
            Next
        End If
        ' Layout 2's question half is drawn exactly as layout 1's.
        If moniti(1) = 2 Then
            gyou2(0, 90, mondai(0), 20)
            For ledha As Integer = 1 To 9
                If ledha Mod 2 = 0 Then
                    gyou2(650, 75 * ledha, "(" + StrConv(ledha.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(ledha), 30)
                Else
                    gyou2(0, 75 * ledha + 75, "(" + StrConv(ledha.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(ledha), 30)
                End If
            Next
            gyou2(650, 750, "(10)  " + mondai(10), 30)
        End If
        ' Layout 2, answer half: the answers always start at x offset 70 and stack below the
        ' problem at +37, +74 and +111.
        If moniti(1) = 2 Then
            wxx = 70
            gyou2(0, 90 + i1, mondai(0), 20)
            For ledha As Integer = 1 To 10
                If ledha Mod 2 = 0 Then
                    If ledha = 10 Then
                        gyou2(650, 750 + i1, "(10)  " + mondai(10), 35)
                    Else
                        gyou2(650, 75 * ledha + i1, "(" + StrConv(ledha.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(ledha), 35)
                    End If
                    If monstkota(ledha) <> "" Then
                        gyou2(wxx + 650, 75 * ledha + i1 + 37, "=" + monstkota(ledha), 35)
                    End If
                    If monstkota(ledha + 10) <> "" Then
                        gyou2(wxx + 650, 75 * ledha + i1 + 37 + 37, "=" + monstkota(ledha + 10), 35)
                    End If
                    If monstkota(ledha + 20) <> "" Then
                        gyou2(wxx + 650, 75 * ledha + i1 + 37 + 37 + 37, "=" + monstkota(ledha + 20), 35)
                    End If
                Else
                    gyou2(0, 75 * ledha + 75 + i1, "(" + StrConv(ledha.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(ledha), 35)
                    If monstkota(ledha) <> "" Then
                        gyou2(wxx, 75 * ledha + 75 + i1 + 37, "=" + monstkota(ledha), 35)
                    End If
                    If monstkota(ledha + 10) <> "" Then
                        gyou2(wxx, 75 * ledha + 75 + i1 + 37 + 37, "=" + monstkota(ledha + 10), 35)
                    End If
                    If monstkota(ledha + 20) <> "" Then
                        gyou2(wxx, 75 * ledha + 75 + i1 + 37 + 37 + 37, "=" + monstkota(ledha + 20), 35)
                    End If
                End If
            Next
        End If

        ' ledha3 lengthens layout 4's rules by 30 px when moniti(10) = 3.
        If moniti(10) = 3 Then
            ledha3 = 30
        Else
            ledha3 = 0
        End If

        ' Layout 4, question half: each problem is split into three parts and placed as a small
        ' block beside its number.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For ledha As Integer = 1 To 10
                seikath = ""
                monh = ""
                mos = ""
                ledha2 = mondai(ledha)
                ' Splits at the first two backslashes: "A\B\C" gives seikath "A", monh "B" and mos
                ' "C", and mos keeps any further backslashes. With fewer than two backslashes
                ' IndexOf returns −1 and Substring throws; a Nothing entry throws on IndexOf.
                inteB = ledha2.IndexOf("\")
                seikath = ledha2.Substring(0, inteB)
                ledha2 = ledha2.Substring(inteB + 1)
                inteB = ledha2.IndexOf("\")
                monh = ledha2.Substring(0, inteB)
                mos = ledha2.Substring(inteB + 1)

                ' Block layout relative to the number at (x, y): seikath at x + 140, y; monh at x
                ' + 100 and mos at x + 140, both at y + 30. Odd problems use x 0 and y = 75n + 75,
                ' even ones x 650 and y = 75n, and problem 10's number keeps half-width digits.
                If ledha Mod 2 = 0 Then
                    If ledha = 10 Then
                        gyou2(650, 75 * ledha, "(" + ledha.ToString() + ")", 30)
                    Else
                        gyou2(650, 75 * ledha, "(" + StrConv(ledha.ToString(), VbStrConv.Wide, 0) + ")", 30)
                    End If
                    gyou2(650 + 100, 75 * ledha + 30, monh, 15)
                    gyou2(650 + 140, 75 * ledha, seikath, 15)
                    gyou2(650 + 140, 75 * ledha + 30, mos, 15)
                    ' The rule is 72 px below the number's y and runs from x + 100 to x + 280 +
                    ' ledha3.
                    g.DrawLine(pen1b, 650 + 100, 75 * ledha + 30 + 42, 650 + 100 + 180 + ledha3, 75 * ledha + 30 + 42)
                Else
                    gyou2(0, 75 * ledha + 75, "(" + StrConv(ledha.ToString(), VbStrConv.Wide, 0) + ")", 30)
                    gyou2(0 + 100, 75 * ledha + 75 + 30, monh, 15)
                    gyou2(0 + 140, 75 * ledha + 75, seikath, 15)
                    gyou2(0 + 140, 75 * ledha + 75 + 30, mos, 15)
                    g.DrawLine(pen1b, 0 + 100, 75 * ledha + 75 + 30 + 42, 0 + 100 + 180 + ledha3, 75 * ledha + 75 + 30 + 42)
                End If
            Next
        End If
        ' wxx is reset to 0 so that layout 4's answer blocks line up with their question blocks.
        wxx = 0
        If moniti(1) = 4 Then
            ' The answer half repeats the same split and block layout, 1040 px lower.
            gyou2(0, 90 + i1, mondai(0), 20)
            For ledha As Integer = 1 To 10
                seikath = ""
                monh = ""
                mos = ""
                ledha2 = mondai(ledha)
                inteB = ledha2.IndexOf("\")
                seikath = ledha2.Substring(0, inteB)
                ledha2 = ledha2.Substring(inteB + 1)
                inteB = ledha2.IndexOf("\")
                monh = ledha2.Substring(0, inteB)
                mos = ledha2.Substring(inteB + 1)

                If ledha Mod 2 = 0 Then
                    If ledha = 10 Then
                        gyou2(650, 75 * ledha + i1, "(" + ledha.ToString() + ")", 30)
                    Else
                        gyou2(650, 75 * ledha + i1, "(" + StrConv(ledha.ToString(), VbStrConv.Wide, 0) + ")", 30)
                    End If
                    gyou2(650 + wxx + 100, 75 * ledha + 30 + i1, monh, 15)
                    gyou2(650 + wxx + 140, 75 * ledha + i1, seikath, 15)
                    gyou2(650 + wxx + 140, 75 * ledha + 30 + i1, mos, 15)
                    g.DrawLine(pen1b, 650 + wxx + 100, 75 * ledha + 30 + 42 + i1, 650 + wxx + 100 + 180 + ledha3, 75 * ledha + 30 + 42 + i1)

                    ' The answer half adds monkotas(n) at x + 140, 60 px below the number's y.
                    gyou2(650 + wxx + 140, 75 * ledha + 30 + 30 + i1, monkotas(ledha), 15)
                Else
                    gyou2(0 + wxx, 75 * ledha + 75 + i1, "(" + StrConv(ledha.ToString(), VbStrConv.Wide, 0) + ")", 30)
                    gyou2(0 + wxx + 100, 75 * ledha + 75 + 30 + i1, monh, 15)
                    gyou2(0 + wxx + 140, 75 * ledha + 75 + i1, seikath, 15)
                    gyou2(0 + wxx + 140, 75 * ledha + 75 + 30 + i1, mos, 15)
                    g.DrawLine(pen1b, 0 + wxx + 100, 75 * ledha + 75 + 30 + 42 + i1, 0 + wxx + 100 + 180 + ledha3, 75 * ledha + 75 + 30 + 42 + i1)
                    gyou2(0 + wxx + 140, 75 * ledha + 75 + 30 + 30 + i1, monkotas(ledha), 15)
                End If
            Next
        End If
        ' Hands the finished sheet to the picture box. pd_PrintPage and PictureBox1_Click both
        ' read the image back from there.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Clicking the picture asks for a yes/no confirmation, then copies the displayed image to the
    ''' clipboard.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim ReturnValue As DialogResult

        'メッセージボックスを表示する 
        ReturnValue = MessageBox.Show("クリックボードにコピーしますか？", _
                        "", _
                        MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Information)

        If ReturnValue = DialogResult.Yes Then
            'PictureBox 1での現在の表示イメージのコピー
            With PictureBox1
                If .Image IsNot Nothing Then
                    ' The True argument keeps the image on the clipboard after the application
                    ' exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With


            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

End Class
