' Builds a worksheet image with six problems in the upper part and the same six problems with
' their answers from y 1040 down, then lets the user print it or copy it to the clipboard. When
' the form loads, Form36_Load copies the problem arrays and choices from Form31 and picks a
' regular or bold font group. It then calls gyou2 once per text line. gyou2 walks a marked-up
' string one character at a time and draws plain text, exponents, roots, fractions and tall
' brackets onto the shared bitmap img through g. The finished img goes into PictureBox1, which
' pd_PrintPage scales onto one printed page and PictureBox1_Click puts on the clipboard. gyou23
' and kakko draw the same way onto the smaller img3 surface.
Option Strict On
Option Explicit On

Public Class Form36
    Dim memoryImage As Bitmap
    ''' <summary>
    ''' Public 1310x1940 surface with its own Graphics gc, the same size as the sheet bitmap img
    ''' below.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The sheet itself: Form36_Load, gyou2 and gkakko draw on it through g, and PictureBox1 shows
    ''' it. Printing and clipboard copying read it back from PictureBox1. Its 1940 px height holds
    ''' the question block starting at y 0 and the answer block starting at y 1040.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' gyou23 and kakko draw onto this 300x600 surface through g3, not onto the sheet.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fixed font and pen set. Form36_Load copies one of two groups of these into fonttype1 to
    ''' fonttype4, and the drawing routines use those four fields rather than these directly, except
    ''' for fnti, fnt, fntt, fntcc and pen1b.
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
    Private pen1b As New Pen(Color.Black, 1)
    Private pen2b As New Pen(Color.Black, 2)
    Private pen3b As New Pen(Color.Black, 3)
    Private pen4b As New Pen(Color.Black, 4)
    Private hpen As New Pen(Color.Black, 1)
    Private npen As New Pen(Color.Black, 1)
    Private pen1r As New Pen(Color.Red, 1)
    Private rnd As New Random()
    ''' <summary>
    ''' Copies of Form31's arrays, filled for indexes 0 to 100 by Form36_Load; mondai is declared up
    ''' to 120 but only 0 to 100 are copied.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Assigned only in Form36_Load, to either the bold or the regular group. gyou2 and gyou23 read
    ''' fonttype1 to fonttype3 and the titles use fonttype4, so those routines need the Load handler
    ''' to have run first.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Counts the bytes the text takes in Shift_JIS. gyou2 compares this with the character count
    ''' to tell half-width characters (one byte each) from full-width ones (two bytes), for example
    ''' 1 for "a" but 2 for a kanji.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is larger than its
    ''' length. For "abcde" and 2 this gives "de". A negative iLength reaches Substring with a start
    ''' past the end and throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        'stTargetが指定寸法より短い時は、そのまま表示
        If iLength > stTarget.Length Then
            sRight = stTarget
        Else
            sRight = stTarget.Substring(stTarget.Length - iLength)
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is larger. For
    ''' "abcde" and 2 this gives "ab". A negative length makes Substring throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        'stTargetが指定寸法より短い時は、そのまま表示
        If iLength > stTarget.Length Then
            sLeft = stTarget
        Else
            sLeft = stTarget.Substring(0, iLength)
        End If
    End Function
    ''' <summary>
    ''' Printing flow: one PrintDocument is shared by both dialogs, so the printer chosen and the
    ''' margins set reach the same document. Each page is produced by pd_PrintPage.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim doc As New Printing.PrintDocument()
        AddHandler doc.PrintPage, AddressOf pd_PrintPage
        ' プリンタダイアログボックスの生成
        Dim dialog = New PrintDialog()
        ' プリントダイアログボックスプリントドキュメントを割り当て
        dialog.Document = doc
        ' プリントページダイアログボックスの生成
        Dim ps_dialog = New PageSetupDialog()
        ' プリントページダイアログボックスにプリントドキュメントを割り当て
        ps_dialog.Document = doc
        '上下左右のページ余白を150にする
        ps_dialog.PageSettings.Margins.Top = 150
        ' PageSettings margins are in hundredths of an inch, so 150 gives 1.5 inches on each side
        ' before the page setup dialog opens; the user may still change them there.
        ps_dialog.PageSettings.Margins.Bottom = 150
        ps_dialog.PageSettings.Margins.Right = 150
        ps_dialog.PageSettings.Margins.Left = 150
        ' プリンタダイアログを表示する。
        If dialog.ShowDialog() = DialogResult.OK Then
            ' プリントページダイアログを表示する
            If ps_dialog.ShowDialog() = DialogResult.OK Then
                ' The document is printed only when both dialogs are confirmed with OK, in this
                ' order; cancelling either one prints nothing.
                doc.Print()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The whole sheet is scaled to fit the margin rectangle, keeping the image's proportions. It
    ''' always prints as one page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' The margin rectangle comes from the page settings chosen in the page setup dialog in
        ' Button1_Click. PictureBox1.Image is the sheet that Form36_Load assigns at its end.
        Dim rect As Rectangle = e.MarginBounds ' get margines from pagesetupdialog
        Dim pimg As Image = PictureBox1.Image
        ' The smaller of the two ratios keeps the whole image inside the margins. On a letter page
        ' with 1.5 inch margins the bounds are 550x800. For the 1310x1940 sheet that gives
        ' 550/1310 ≈ 0.420 and 800/1940 ≈ 0.412, so 0.412 is used.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        ' The rectangle keeps the margin's top-left corner but takes the scaled size. In the
        ' letter example the sheet becomes about 540x800, touching the bottom margin and leaving a
        ' strip at the right.
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        e.Graphics.DrawImage(PictureBox1.Image, rect)
        ' Setting HasMorePages to False ends the print job after this single call.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Renders a "{" in fntc into a 30x60 white scratch bitmap, then stretches it onto g3 so it is
    ''' 30 px wide and bai px tall. The -10 and -13 offsets move the glyph so its visible part
    ''' starts near (xx, yy). For example, bai 120 doubles the brace's height. The scratch bitmap
    ''' and its Graphics are disposed on each call.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img0 As New Bitmap(30, 60)
        Dim g0 As Graphics = Graphics.FromImage(img0)
        g0.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g0.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img0, xx - 10, yy - 13, 30, bai)
        g0.Dispose()
        img0.Dispose()
    End Sub
    ''' <summary>
    ''' Same as kakko, but the stretched brace is drawn onto the sheet through g instead of onto
    ''' img3.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img0 As New Bitmap(30, 60)
        Dim g0 As Graphics = Graphics.FromImage(img0)
        g0.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g0.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img0, xx - 10, yy - 13, 30, bai)
        g0.Dispose()
        img0.Dispose()
    End Sub
    ''' <summary>
    ''' Draws st at (xx, yy) on the sheet, laying out one marker or character per pass and wrapping
    ''' onto new lines. su sets the line width in full-width characters: a line ends after su*2
    ''' half-width units or past 27*su pixels. xp is the pen's x offset and yp counts half-width
    ''' units on the current line. Marker characters switch to special layouts such as exponents,
    ''' roots, fractions and tall brackets, and a paired marker swallows everything up to its
    ''' partner in one pass.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim ss1 As String
        Dim ss2 As String
        Dim ss4 As Integer
        Dim img0 As New Bitmap(50, 100)
        Dim g0 As Graphics = Graphics.FromImage(img0)
        Dim bunsu As Boolean
        bunsu = False

        Dim xst As Integer
        Dim c As Integer
        Dim n As Integer
        Dim xp As Integer
        Dim i As Integer
        Dim yp As Integer
        Dim pitch As Integer
        Dim len As Integer
        Dim s3 As String
        Dim s4 As String
        Dim s5 As String
        ' Lines are 40 px apart. yy is moved down 12 px so that raised items, which are drawn at
        ' yy-12 such as numerators and superscripts, start at the caller's y.
        pitch = 40
        yy = 12 + yy
        xp = 0
        yp = 0
        Dim xx1 As Integer
        Dim xx2 As Integer
        Dim xx3 As Integer
        Dim rootw As Integer
        Dim rootx As Integer
        Dim rootlen As Integer

        ' The loop count is fixed from st's starting length, and every pass removes st's first
        ' character at the end. Paired markers remove a whole run at once, so they append spaces
        ' to keep st from running out. The remaining passes then draw those spaces, each moving xp
        ' by 14.
        For i = 1 To st.Length
            ' Þ and Ý draw nothing and do not move the pen. They only switch bunsu, which lowers
            ' later plain denominator characters from yy-12 to yy-8 inside fractions.
            If Strings.Left(st, 1) = "Þ" Then
                bunsu = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                bunsu = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + xp, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xp = xp + 22
                Else
                    xp = xp + 15
                End If
                yp = yp + 1

            ElseIf Strings.Left(st, 1) = "$" Then
                ' "$text$": cuts out the text between the two dollar signs and draws it in one
                ' call with the italic fnti. For example, st "$ab$c" becomes "$c" followed by
                ' padding, and "ab" is drawn. The closing "$" is then removed by the Remove at the
                ' end of the pass.
                st = st.Remove(0, 1) + "   "
                c = st.IndexOf("$")
                s3 = Strings.Left(st, c)
                s5 = ""
                For i3 = 1 To s3.Length + 2
                    s5 = s5 + " "
                Next
                st = st.Remove(0, c) + s5
                g.DrawString(s3, fnti, Brushes.Black, xx + xp + 3, yy)
                ' The run advances 32 px per character and counts one unit per character in yp,
                ' whatever its byte width.
                xp = xp + s3.Length * 32

                yp = yp + s3.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 in fonttype2 raised 12 px, as a superscript
                ' exponent. Each takes 12 px and one unit.
                g.DrawString("2", fonttype2, Brushes.Black, xx + xp + 3, yy - 12)
                xp = xp + 12
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + xp + 3, yy - 12)
                xp = xp + 12
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ' "~" and "¡" draw a small 3 or 4 in fonttype2 at the text line's height rather
                ' than raised.
                g.DrawString("3", fonttype2, Brushes.Black, xx + xp + 3, yy)
                xp = xp + 12
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + xp + 3, yy)
                xp = xp + 12
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Tall parenthesis: "(" is drawn into the 50x100 scratch bitmap and then stretched
                ' to 50x200. This doubles its height so it spans both the numerator and
                ' denominator rows of a fraction that starts 12 px higher. The scratch image is
                ' cleared to white first, so only the new glyph is copied.
                g0.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g0.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img0, xx + xp + 5, yy - 12, 50, 200)
                xp = xp + 11
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g0.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g0.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img0, xx + xp + 3, yy - 12, 50, 200)
                ' The closing bracket advances 14 - 5 + 3 = 12 px, one more than the opening one.
                xp = xp + 14 - 5 + 3
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                ' Ú and Ù make tall braces in the same way as the tall parentheses above.
                g0.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g0.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img0, xx + xp + 5, yy - 12, 50, 200)
                xp = xp + 11
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g0.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g0.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img0, xx + xp + 3, yy - 12, 50, 200)
                xp = xp + 14 - 5 + 3
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' "&text&": a square root. The marker run is cut out as for "$", a "√" is drawn in
                ' fnt, and then each character of the radicand is laid out below with its own
                ' width.
                st = st.Remove(0, 1) + "   "
                c = st.IndexOf("&")
                s3 = Strings.Left(st, c)
                s5 = ""
                For i3 = 1 To s3.Length + 2
                    s5 = s5 + " "
                Next
                st = st.Remove(0, c) + s5
                g.DrawString("√", fnt, Brushes.Black, xx + xp + 3, yy)
                xp = xp + 19
                yp = yp + 1
                s4 = s3
                ' Radicand characters: letters take 18 px, "^" draws a small 2, characters from
                ' "'" up to "9" take 15 px, and anything else takes 23 px. Each adds one unit to
                ' yp.
                For ii As Integer = 1 To s3.Length
                    If Strings.Left(s4, 1) >= "a" And Strings.Left(s4, i) < "{" Then
                        g.DrawString(Strings.Left(s4, 1), fonttype3, Brushes.Black, xx + xp, yy - 6 + 3)
                        If Strings.Left(s4, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            xp = xp + 18
                        Else
                            xp = xp + 18
                        End If
                        yp = yp + 1
                    ElseIf Strings.Left(s4, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + xp, yy)
                        xp = xp + 10
                        yp = yp + 1

                    ElseIf Strings.Left(s4, 1) >= "'" And Strings.Left(s4, 1) < ":" Then
                        g.DrawString(Strings.Left(s4, 1), fonttype1, Brushes.Black, xx + xp, yy - 6 + 7)
                        xp = xp + 15
                        yp = yp + 1
                    Else
                        g.DrawString(Strings.Left(s4, 1), fonttype1, Brushes.Black, xx + xp, yy - 6 + 7)
                        xp = xp + 23
                        yp = yp + 1

                    End If
                    s4 = s4.Remove(0, 1)
                Next
                ' The vinculum runs along yy+1, from about 16 px per radicand character back from
                ' the pen to 5 px past it. For a two-character radicand it starts 22 px left of
                ' the final xp.
                g.DrawLine(pen1b, xx + xp - s3.Length * 16 + 10, yy + 1, xx + xp + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                ' "@text@": draws the run in fonttype1 as one string, advancing 16 px per
                ' character.
                st = st.Remove(0, 1) + "   "
                c = st.IndexOf("@")
                s3 = Strings.Left(st, c)
                s5 = ""
                For i3 = 1 To s3.Length + 2
                    s5 = s5 + " "
                Next
                st = st.Remove(0, c) + s5
                g.DrawString(s3, fonttype1, Brushes.Black, xx + xp + 3, yy)
                xp = xp + s3.Length * 16

                yp = yp + s3.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' "¢text¢": draws the run and then an arc above it. In GDI+, starting at 185
                ' degrees with a 170 degree sweep traces the upper edge of a 10 px tall ellipse.
                ' The ellipse is 24 px wide for a two-character run and 36 px otherwise.
                st = st.Remove(0, 1) + "   "
                c = st.IndexOf("¢")
                s3 = Strings.Left(st, c)
                s5 = ""
                For i3 = 1 To s3.Length + 2
                    s5 = s5 + " "
                Next
                st = st.Remove(0, c) + s5
                g.DrawString(s3, fonttype1, Brushes.Black, xx + xp + 3, yy)
                If s3.Length = 2 Then
                    g.DrawArc(pen1b, xx + xp + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + xp + 8, yy - 2, 36, 10, 185, 170)
                End If
                xp = xp + s3.Length * 16

                yp = yp + s3.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks "+" over "-", 10 px apart, to form a plus-or-minus sign 17 px wide.
                g.DrawString("+", fonttype1, Brushes.Black, xx + xp + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + xp + 3, yy + 8)
                xp = xp + 17
                yp = yp + 1

            ElseIf Strings.Left(st, 1) = "^" Then

                ' "^" draws a small 2 at the text line's height.
                g.DrawString("2", fonttype2, Brushes.Black, xx + xp + 3, yy)
                xp = xp + 12
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + xp + 3, yy - 12)
                xp = xp + 12
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + xp + 3, yy - 12)
                xp = xp + 12
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "#" Then

                ' "#num/den#": a fraction. ss1 is the text before "/" and ss2 is the text between
                ' "/" and the closing "#". Both searches need their delimiter, otherwise IndexOf
                ' gives -1 and Strings.Left or Remove fails. Spaces are appended each time st is
                ' cut, so later passes always have characters to remove.
                st = st.Remove(0, 1) + "  "
                c = st.IndexOf("/")
                ss1 = Strings.Left(st, c)
                st = st.Remove(0, c + 1) + "                   　  "
                c = st.IndexOf("#")
                ss2 = Strings.Left(st, c)
                st = st.Remove(0, c) + "                    　 "
                xp = xp + 2
                ' A numerator of "0" is drawn as a plain 0, and the denominator is ignored.
                If ss1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + xp, yy)
                    xp = xp + 15
                    yp = yp + 1
                    GoTo mm
                End If
                ' A denominator of "1" is dropped, and the numerator is drawn on the text line as
                ' ordinary text at 15 px per character.
                If ss2 = "1" Then
                    g.DrawString(ss1, fonttype1, Brushes.Black, xx + xp, yy)
                    xp = xp + ss1.Length * 15
                    yp = yp + ss1.ToString.Length
                    GoTo mm
                End If

                ' Numerator shorter than denominator: the numerator is pushed right by 7 px per
                ' missing character, about half a character width, to center it over the
                ' denominator. For "#1/12#" len is 7.
                If ss1.ToString.Length < ss2.ToString.Length Then
                    len = (ss2.ToString.Length - ss1.ToString.Length) * 7
                    xst = xx + xp + 5
                    rootw = 0
                    xx1 = 0
                    xx2 = 0
                    n = 0
                    xx3 = 0
                    For i2 As Integer = 0 To ss1.Length - 1
                        ' A root sign inside the numerator is drawn raised. The remaining
                        ' characters are then indented 17 px, and rootx and rootlen record where
                        ' the vinculum starts and how many characters it covers.
                        If ((ss1.Substring(i2, 1) = "√")) Then
                            g.DrawString("√", fonttype1, Brushes.Black, xst + len, yy - 12)
                            xx1 = xst + 15 + 5
                            xst = xst + 15 + 2
                            rootw = 6
                            n = 2
                            rootx = xst
                            rootlen = ss1.Length - ss1.IndexOf("√")
                        Else

                            If (ss1.Substring(i2, 1) = "Æ") Then
                                g.DrawString("+", fonttype1, Brushes.Black, xst + len, yy - 14)


                                g.DrawString("-", fonttype1, Brushes.Black, xst + len, yy - 4)
                                xst = xst + 14
                            Else
                                If (ss1.Substring(i2, 1) = "^") Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xst + len + 4, yy - 12)
                                    xst = xst + 10

                                Else
                                    If ss1.Substring(i2, 1) >= "a" And ss1.Substring(i2, 1) <= "z" Then
                                        g.DrawString(ss1.Substring(i2, 1), fonttype3, Brushes.Black, xst + len, yy - 12 - 5 + 2)
                                    Else
                                        g.DrawString(ss1.Substring(i2, 1), fonttype1, Brushes.Black, xst + len, yy - 12)
                                    End If
                                    xst = xst + 14
                                End If
                            End If

                            ' After a root sign, each "+" or "-" records its position in xx3. That
                            ' value is used only in the other branch, to end the vinculum before
                            ' the sign.
                            If rootw = 6 Then
                                If (ss1.Substring(i2, 1) = "+" Or ss1.Substring(i2, 1) = "-") Then
                                    xx3 = xst + 5 - 14
                                End If
                            End If

                        End If
                    Next
                    If ss1.IndexOf("√") >= 0 Then
                        ' This vinculum is drawn at yy-11 over rootlen characters at 15 px each,
                        ' minus 7. For "√2" rootlen is 2, so the line is 23 px long.
                        g.DrawLine(pen1b, rootx + len, yy - 11, rootx + len + 15 * rootlen - 7, yy - 11)
                    End If
                    ' The denominator sits 23 px below the numerator, 15 px per character,
                    ' starting at the fraction's left edge plus 5. Letters use fonttype3 and "^" a
                    ' small 2.
                    For i2 As Integer = 0 To ss2.Length - 1

                        If (ss2.Substring(i2, 1) >= "a" And ss2.Substring(i2, 1) <= "z") Then
                            g.DrawString(ss2.Substring(i2, 1), fonttype3, Brushes.Black, xx + xp + 5 + 15 * i2, 23 + yy - 12 - 5 + 2)
                        Else

                            If (ss2.Substring(i2, 1) = "^") Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + xp + 5 + 15 * i2, 23 + yy - 12 + 2)
                            Else


                                ' ß and á in a denominator draw a root sign followed by a short
                                ' overline 10 px or 25 px long. They also set bunsu, so the rest
                                ' of the denominators drawn in this call use the lower position.
                                If (ss2.Substring(i2, 1) = "ß") Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + xp + 5 + 15 * i2, 23 + yy - 8)
                                    bunsu = True
                                    g.DrawLine(pen1b, xx + xp + 15 + 15 * (i2 + 1), 25 + yy - 9, xx + xp + 15 + 15 * (i2 + 1) + 10, 25 + yy - 9)

                                Else
                                    If (ss2.Substring(i2, 1) = "á") Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + xp + 5 + 15 * i2, 23 + yy - 8)
                                        bunsu = True
                                        g.DrawLine(pen1b, xx + xp + 15 + 15 * (i2 + 1), 25 + yy - 9, xx + xp + 15 + 15 * (i2 + 1) + 25, 25 + yy - 9)
                                    Else
                                        ' Plain denominator characters go at 23+yy-12, or 4 px
                                        ' lower once bunsu has been set by Þ, ß or á.
                                        If bunsu = False Then
                                            g.DrawString(ss2.Substring(i2, 1), fonttype1, Brushes.Black, xx + xp + 5 + 15 * i2, 23 + yy - 12)
                                        Else
                                            g.DrawString(ss2.Substring(i2, 1), fonttype1, Brushes.Black, xx + xp + 5 + 15 * i2, 23 + yy - 8)
                                        End If
                                    End If
                                End If

                            End If
                        End If

                    Next
                    ' Bar width follows the longer denominator. For "#1/12#", ss4 = 2*13+5 = 31,
                    ' so the bar runs from xp+5 to xp+44 at yy+13 and the pen moves 43 px. yp
                    ' grows by 3, the denominator length plus one.
                    ss4 = ss2.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + xp + 5, 25 + yy - 12, xx + xp + ss4 + 13, 25 + yy - 12)
                    xp = xp + ss4 + 7 + 5

                    yp = yp + ss2.ToString.Length + 1
                Else

                    ' Numerator at least as long: here the denominator is centered instead,
                    ' shifted right by len plus n, where n is 2 when the numerator holds a root.
                    len = (ss1.ToString.Length - ss2.ToString.Length) * 7
                    xst = xx + xp + 5
                    rootw = 0
                    xx1 = 0
                    xx2 = 0
                    n = 0
                    xx3 = 0
                    For i2 As Integer = 0 To ss1.Length - 1

                        If (ss1.Substring(i2, 1) = "√") Then
                            g.DrawString("√", fonttype1, Brushes.Black, xst, yy - 12)
                            xx1 = xst + 15 + 5
                            xst = xst + 15 + 2
                            rootw = 6
                            n = 2
                        Else

                            If (ss1.Substring(i2, 1) = "Æ") Then
                                g.DrawString("+", fonttype1, Brushes.Black, xst, yy - 14)


                                g.DrawString("-", fonttype1, Brushes.Black, xst, yy - 4)
                                xst = xst + 14
                            Else
                                If (ss1.Substring(i2, 1) = "^") Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xst + 4, yy - 12)
                                    xst = xst + 10

                                Else
                                    If (ss1.Substring(i2, 1) >= "a" And ss1.Substring(i2, 1) <= "z") Then
                                        g.DrawString(ss1.Substring(i2, 1), fonttype3, Brushes.Black, xst, yy - 12 - 5)
                                    Else
                                        g.DrawString(ss1.Substring(i2, 1), fonttype1, Brushes.Black, xst, yy - 12)
                                    End If
                                    xst = xst + 14
                                End If

                            End If
                        End If

                        If rootw = 6 Then
                            If (ss1.Substring(i2, 1) = "+" Or ss1.Substring(i2, 1) = "-") Then
                                xx3 = xst + 5 - 14
                            End If
                        End If
                    Next

                    ' The numerator root's vinculum runs from just after "√" to the end of the
                    ' numerator. If a "+" or "-" follows the root, it stops at the last such sign
                    ' (xx3) so the sign stays outside the root.
                    If rootw = 6 Then
                        xx2 = xst + 5
                        If xx2 > xx3 And xx3 > 0 Then
                            g.DrawLine(pen1b, xx1, yy - 11, xx3, yy - 11)
                        Else
                            g.DrawLine(pen1b, xx1, yy - 11, xx2, yy - 11)
                        End If
                    End If
                    ' Denominator characters are offset by len + n. For "#12/5#", len = 7, so "5"
                    ' starts 7 px further right than the numerator.
                    For i2 As Integer = 0 To ss2.Length - 1
                        If (ss2.Substring(i2, 1) >= "a" And ss2.Substring(i2, 1) <= "z") Then
                            g.DrawString(ss2.Substring(i2, 1), fonttype3, Brushes.Black, xx + xp + 5 + len + n + 15 * i2, 23 + yy - 12 - 5 + 2)
                        Else

                            If (ss2.Substring(i2, 1) = "^") Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + xp + 5 + len + n + 15 * i2, 23 + yy - 12 + 2)
                            Else


                                If (ss2.Substring(i2, 1) = "ß") Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + xp + 5 + len + n + 15 * i2, 23 + yy - 8)
                                    bunsu = True
                                    g.DrawLine(pen1b, xx + xp + 15 + len + n + 15 * (i2 + 1), 25 + yy - 9, xx + xp + 15 + len + n + 15 * (i2 + 1) + 10, 25 + yy - 9)

                                Else
                                    If (ss2.Substring(i2, 1) = "á") Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + xp + 5 + len + n + 15 * i2, 23 + yy - 8)
                                        bunsu = True
                                        g.DrawLine(pen1b, xx + xp + 15 + len + n + 15 * (i2 + 1), 25 + yy - 9, xx + xp + 15 + len + n + 15 * (i2 + 1) + 25, 25 + yy - 9)
                                    Else


                                        If bunsu = False Then

                                            g.DrawString(ss2.Substring(i2, 1), fonttype1, Brushes.Black, xx + xp + 5 + len + n + 15 * i2, 23 + yy - 12)

                                        Else
                                            g.DrawString(ss2.Substring(i2, 1), fonttype1, Brushes.Black, xx + xp + 5 + len + n + 15 * i2, 23 + yy - 8)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next

                    ' For "#12/5#", ss4 = 2*14+5 = 33, so the bar spans xp+5 to xp+40 and the pen
                    ' advances 33+7+5+0-5 = 40 px. A root in the numerator adds rootw (6) to both.
                    ss4 = ss1.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + xp + 5, 25 + yy - 12, xx + xp + ss4 + 7 + rootw, 25 + yy - 12)
                    xp = xp + (ss4 + 7 + 5 + rootw - 5)

                    yp = yp + ss1.ToString.Length + 1
                End If
            Else

                ' Ordinary characters are drawn in fonttype1 at the line's baseline.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + xp, yy)
                ' If the Shift_JIS byte count equals the character count, the character is
                ' half-width: it takes 14 px and one unit. Otherwise it is full-width: it takes 28
                ' px and two units, except "°", which takes 12 px.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then

                    xp = xp + 14
                    yp = yp + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        xp = xp + 12
                    Else
                        xp = xp + 28
                    End If
                    yp = yp + 2
                End If

            End If
mm:
            ' Wrap test after every pass. With su = 30 a line breaks once yp reaches 60 units or
            ' xp exceeds 810 px. For example, 30 full-width characters give yp 60 and end the
            ' line.
            If yp >= su * 2 Or (xp > 27 * su) Then

                ' If the next character is a full-width or half-width period or comma, it is drawn
                ' at the end of the current line instead of starting the next one. st gets one
                ' space appended and its current character removed, so the Remove below then drops
                ' the punctuation itself.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xp, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                xst = xp
                yp = 0
                yy = yy + pitch
                xp = 0
            End If

            ' Drops the character or closing marker handled in this pass, so the next pass reads
            ' the following one.
            st = st.Remove(0, 1)

        Next

        ' Only the scratch bitmap used for brackets is released; g and img stay alive for later
        ' calls.
        g0.Dispose()
        img0.Dispose()
    End Sub
    ''' <summary>
    ''' This uses the same encoding as gyou2 with fewer cases. Þ and Ý are drawn as plain
    ''' characters, and denominators have no ß or á handling. Output goes to g3 (img3, 300x600).
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim ss1 As String
        Dim ss2 As String
        Dim ss4 As Integer
        Dim img0 As New Bitmap(50, 100)
        Dim g0 As Graphics = Graphics.FromImage(img0)
        Dim xst As Integer
        Dim c As Integer
        Dim n As Integer
        Dim xp As Integer
        Dim i As Integer
        Dim yp As Integer
        Dim pitch As Integer
        Dim len As Integer
        Dim s3 As String
        Dim s4 As String
        Dim s5 As String
        Dim xx1 As Integer
        Dim xx2 As Integer
        Dim xx3 As Integer
        Dim rootw As Integer
        Dim rootx As Integer
        Dim rootlen As Integer
        ' Same 40 px line pitch and 12 px downward shift as gyou2, so the two routines place lines
        ' identically for the same arguments.
        pitch = 40
        yy = 12 + yy
        xp = 0
        yp = 0
        ' st is consumed from the front with the loop count fixed at the starting length, and
        ' paired markers pad st with spaces, as in gyou2.
        For i = 1 To st.Length

            ' Only characters "a" through "z" take this letter branch, drawn in fonttype3 with 22
            ' px for "m" and "w" and 15 px otherwise.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + xp, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xp = xp + 22
                Else
                    xp = xp + 15
                End If
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' "$text$" is cut out and drawn in fnti at 32 px per character, as in gyou2.
                st = st.Remove(0, 1) + "   "
                c = st.IndexOf("$")
                s3 = Strings.Left(st, c)
                s5 = ""
                For i3 = 1 To s3.Length + 2
                    s5 = s5 + " "
                Next
                st = st.Remove(0, c) + s5
                g3.DrawString(s3, fnti, Brushes.Black, xx + xp + 3, yy)
                xp = xp + s3.Length * 32

                yp = yp + s3.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xp + 3, yy - 12)
                xp = xp + 12
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xp + 3, yy - 12)
                xp = xp + 12
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xp + 3, yy)
                xp = xp + 12
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + xp + 3, yy)
                xp = xp + 12
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g0.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g0.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                ' Bracket glyphs are stretched from 50x100 to 50x200 onto g3, doubling their
                ' height so they span a fraction's two rows.
                g3.DrawImage(img0, xx + xp + 5, yy - 12, 50, 200)
                xp = xp + 11
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g0.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g0.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img0, xx + xp + 3, yy - 12, 50, 200)
                xp = xp + 14 - 5 + 3
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g0.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g0.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img0, xx + xp + 5, yy - 12, 50, 200)
                xp = xp + 11
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g0.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g0.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img0, xx + xp + 3, yy - 12, 50, 200)
                xp = xp + 14 - 5 + 3
                yp = yp + 1

            ElseIf Strings.Left(st, 1) = "&" Then
                ' Root: unlike gyou2, the "√" and the radicand are drawn in the fixed fonts fnt
                ' and fntcc, so this part does not follow the bold setting chosen in Form36_Load.
                st = st.Remove(0, 1) + "   "
                c = st.IndexOf("&")
                s3 = Strings.Left(st, c)
                s5 = ""
                For i3 = 1 To s3.Length + 2
                    s5 = s5 + " "
                Next
                st = st.Remove(0, c) + s5
                g3.DrawString("√", fnt, Brushes.Black, xx + xp + 3, yy)
                xp = xp + 19
                yp = yp + 1
                s4 = s3
                For ii As Integer = 1 To s3.Length
                    If Strings.Left(s4, 1) >= "a" And Strings.Left(s4, i) < "{" Then
                        g3.DrawString(Strings.Left(s4, 1), fntcc, Brushes.Black, xx + xp, yy - 6 + 3)
                        If Strings.Left(s4, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            xp = xp + 18
                        Else
                            xp = xp + 18
                        End If
                        yp = yp + 1
                    ElseIf Strings.Left(s4, 1) = "^" Then

                        g3.DrawString("2", fntt, Brushes.Black, xx + xp, yy)
                        xp = xp + 10
                        yp = yp + 1

                    ElseIf Strings.Left(s4, 1) >= "'" And Strings.Left(s4, 1) < ":" Then

                        g3.DrawString(Strings.Left(s4, 1), fnt, Brushes.Black, xx + xp, yy - 6 + 7)
                        xp = xp + 15
                        yp = yp + 1
                    Else

                        g3.DrawString(Strings.Left(s4, 1), fnt, Brushes.Black, xx + xp, yy - 6 + 7)
                        xp = xp + 23
                        yp = yp + 1


                    End If
                    s4 = s4.Remove(0, 1)
                Next
                ' The overline is placed by the same rule as in gyou2, along yy+1 from about 16 px
                ' per radicand character back to 5 px past the pen.
                g3.DrawLine(pen1b, xx + xp - s3.Length * 16 + 10, yy + 1, xx + xp + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                c = st.IndexOf("@")
                s3 = Strings.Left(st, c)
                s5 = ""
                For i3 = 1 To s3.Length + 2
                    s5 = s5 + " "
                Next
                st = st.Remove(0, c) + s5
                g3.DrawString(s3, fonttype1, Brushes.Black, xx + xp + 3, yy)
                xp = xp + s3.Length * 16

                yp = yp + s3.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                c = st.IndexOf("¢")
                s3 = Strings.Left(st, c)
                s5 = ""
                For i3 = 1 To s3.Length + 2
                    s5 = s5 + " "
                Next
                st = st.Remove(0, c) + s5
                g3.DrawString(s3, fonttype1, Brushes.Black, xx + xp + 3, yy)
                If s3.Length = 2 Then
                    g3.DrawArc(pen1b, xx + xp + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + xp + 8, yy - 2, 36, 10, 185, 170)
                End If
                xp = xp + s3.Length * 16

                yp = yp + s3.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + xp + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + xp + 3, yy + 8)
                xp = xp + 17
                yp = yp + 1

            ElseIf Strings.Left(st, 1) = "^" Then

                g3.DrawString("2", fonttype2, Brushes.Black, xx + xp + 3, yy)
                xp = xp + 12
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xp + 3, yy - 12)
                xp = xp + 12
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xp + 3, yy - 12)
                xp = xp + 12
                yp = yp + 1
            ElseIf Strings.Left(st, 1) = "#" Then

                ' Fraction parsing is identical to gyou2: ss1 before "/", ss2 up to the closing
                ' "#", with padding appended after each cut.
                st = st.Remove(0, 1) + "  "
                c = st.IndexOf("/")
                ss1 = Strings.Left(st, c)
                st = st.Remove(0, c + 1) + "                   　  "
                c = st.IndexOf("#")
                ss2 = Strings.Left(st, c)
                st = st.Remove(0, c) + "                    　 "
                xp = xp + 2
                If ss1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + xp, yy)
                    xp = xp + 15
                    yp = yp + 1
                    GoTo mm
                End If
                If ss2 = "1" Then
                    g3.DrawString(ss1, fonttype1, Brushes.Black, xx + xp, yy)
                    xp = xp + ss1.Length * 15
                    yp = yp + ss1.ToString.Length
                    GoTo mm
                End If

                If ss1.ToString.Length < ss2.ToString.Length Then
                    len = (ss2.ToString.Length - ss1.ToString.Length) * 7
                    xst = xx + xp + 5
                    rootw = 0
                    xx1 = 0
                    xx2 = 0
                    n = 0
                    xx3 = 0
                    For i2 As Integer = 0 To ss1.Length - 1
                        If (ss1.Substring(i2, 1) = "√") Then
                            g3.DrawString("√", fonttype1, Brushes.Black, xst + len, yy - 12)
                            xx1 = xst + 15 + 5
                            xst = xst + 15 + 2
                            rootw = 6
                            n = 2
                            rootx = xst
                            rootlen = ss1.Length - ss1.IndexOf("√")
                        Else
                            If (ss1.Substring(i2, 1) = "Æ") Then
                                g3.DrawString("+", fonttype1, Brushes.Black, xst + len, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, xst + len, yy - 4)
                                xst = xst + 14
                            Else
                                If (ss1.Substring(i2, 1) = "^") Then
                                    g3.DrawString("2", fonttype2, Brushes.Black, xst + len + 4, yy - 12)
                                    xst = xst + 10
                                Else

                                    If ss1.Substring(i2, 1) >= "a" And ss1.Substring(i2, 1) <= "z" Then
                                        g3.DrawString(ss1.Substring(i2, 1), fonttype3, Brushes.Black, xst + len, yy - 12 - 5 + 2)
                                    Else
                                        g3.DrawString(ss1.Substring(i2, 1), fonttype1, Brushes.Black, xst + len, yy - 12)
                                    End If
                                    xst = xst + 14
                                End If
                            End If
                            If rootw = 6 Then
                                If (ss1.Substring(i2, 1) = "+" Or ss1.Substring(i2, 1) = "-") Then
                                    xx3 = xst + 5 - 14
                                End If
                            End If
                        End If
                    Next
                    If ss1.IndexOf("√") >= 0 Then
                        g3.DrawLine(pen1b, rootx + len, yy - 11, rootx + len + 15 * rootlen - 7, yy - 11)
                    End If
                    ' Denominator characters here are only letters (fonttype3) or anything else in
                    ' fonttype1, at 15 px each.
                    For i2 As Integer = 0 To ss2.Length - 1

                        If (ss2.Substring(i2, 1) >= "a" And ss2.Substring(i2, 1) <= "z") Then
                            g3.DrawString(ss2.Substring(i2, 1), fonttype3, Brushes.Black, xx + xp + 5 + 15 * i2, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(ss2.Substring(i2, 1), fonttype1, Brushes.Black, xx + xp + 5 + 15 * i2, 23 + yy - 12)
                        End If

                    Next
                    ss4 = ss2.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + xp + 5, 25 + yy - 12, xx + xp + ss4 + 13, 25 + yy - 12)
                    xp = xp + ss4 + 7 + 5

                    yp = yp + ss2.ToString.Length + 1
                Else

                    len = (ss1.ToString.Length - ss2.ToString.Length) * 7
                    xst = xx + xp + 5
                    rootw = 0
                    xx1 = 0
                    xx2 = 0
                    n = 0
                    xx3 = 0
                    For i2 As Integer = 0 To ss1.Length - 1

                        If (ss1.Substring(i2, 1) = "√") Then
                            g3.DrawString("√", fonttype1, Brushes.Black, xst, yy - 12)
                            xx1 = xst + 15 + 5
                            xst = xst + 15 + 2
                            rootw = 6
                            n = 2
                        Else
                            If (ss1.Substring(i2, 1) = "Æ") Then
                                g3.DrawString("+", fonttype1, Brushes.Black, xst, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, xst, yy - 4)
                                xst = xst + 14
                            Else
                                If (ss1.Substring(i2, 1) = "^") Then
                                    g3.DrawString("2", fonttype2, Brushes.Black, xst + 4, yy - 12)
                                    xst = xst + 10

                                Else
                                    If (ss1.Substring(i2, 1) >= "a" And ss1.Substring(i2, 1) <= "z") Then
                                        g3.DrawString(ss1.Substring(i2, 1), fonttype3, Brushes.Black, xst, yy - 12 - 5 + 2)
                                    Else
                                        g3.DrawString(ss1.Substring(i2, 1), fonttype1, Brushes.Black, xst, yy - 12)
                                    End If
                                    xst = xst + 14
                                End If
                            End If
                        End If

                        If rootw = 6 Then
                            If (ss1.Substring(i2, 1) = "+" Or ss1.Substring(i2, 1) = "-") Then
                                xx3 = xst + 5 - 14
                            End If
                        End If
                    Next

                    ' The vinculum ends at the last "+" or "-" after the root when there is one,
                    ' otherwise 5 px past the numerator.
                    If rootw = 6 Then
                        xx2 = xst + 5
                        If xx2 > xx3 And xx3 > 0 Then
                            g3.DrawLine(pen1b, xx1, yy - 11, xx3, yy - 11)
                        Else
                            g3.DrawLine(pen1b, xx1, yy - 11, xx2, yy - 11)
                        End If
                    End If
                    For i2 As Integer = 0 To ss2.Length - 1
                        If (ss2.Substring(i2, 1) >= "a" And ss2.Substring(i2, 1) <= "z") Then
                            g3.DrawString(ss2.Substring(i2, 1), fonttype3, Brushes.Black, xx + xp + 5 + len + n + 15 * i2, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(ss2.Substring(i2, 1), fonttype1, Brushes.Black, xx + xp + 5 + len + n + 15 * i2, 23 + yy - 12)
                        End If
                    Next
                    ss4 = ss1.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + xp + 5, 25 + yy - 12, xx + xp + ss4 + 7 + rootw, 25 + yy - 12)
                    xp = xp + (ss4 + 7 + 5 + rootw - 5)
                    yp = yp + ss1.ToString.Length + 1
                End If

            Else

                ' Plain characters use the same half-width and full-width advances as gyou2: 14 px
                ' and one unit, or 28 px and two units, with 12 px for "°".
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + xp, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    xp = xp + 14
                    yp = yp + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        xp = xp + 12
                    Else
                        xp = xp + 28
                    End If
                    yp = yp + 2
                End If

            End If
mm:
            ' Wrapping and hanging punctuation work as in gyou2, drawing into g3.
            If yp >= su * 2 Or (xp > 27 * su) Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xp, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                xst = xp
                yp = 0
                yy = yy + pitch
                xp = 0
            End If
            st = st.Remove(0, 1)
        Next

        ' Only the scratch bracket bitmap is disposed; g3 and img3 remain for later calls.
        g0.Dispose()
        img0.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the whole sheet when the form opens: it chooses fonts, copies data from Form31, draws
    ''' titles and name boxes, and lays out the six problems twice, once plain and once with
    ''' answers. The result is placed in PictureBox1. Everything is read from Form31's controls and
    ''' arrays at this moment, so later changes on Form31 are not reflected until the form loads
    ''' again.
    ''' </summary>
    Private Sub Form36_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        Dim i As Integer
        Dim dd As Integer
        Dim aa As Integer
        Dim bb As Integer
        Dim cc(6) As Integer
        Dim imoj As String
        Dim ss1 As String
        Dim ss2 As String
        Dim ss3 As String
        Dim pos As Integer
        ' RadioButton1 on Form31 selects the bold group; otherwise the regular group is used. This
        ' must happen before any gyou2 call, because gyou2 draws with fonttype1 to fonttype3.
        If Form31.RadioButton1.Checked Then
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

        ' Copies indexes 0 to 100 of Form31's four arrays. mondai(0) is drawn as the heading line
        ' of each block, and the problem entries are looked up through cc.
        For i = 0 To 100
            mondai(i) = Form31.mondai(i)
            moniti(i) = Form31.moniti(i)
            monstkota(i) = Form31.monstkota(i)
            monkotas(i) = Form31.monkotas(i)
        Next

        ' cc(1) to cc(6) are the problem numbers picked for slots 1 to 6. CInt throws
        ' InvalidCastException on text that is not a number. The answer block also reads
        ' monstkota(cc(i)+20), so each number must be at most 80 to stay within the 0 to 100
        ' array.
        cc(1) = CInt(Form31.TextBox3.Text)
        cc(2) = CInt(Form31.TextBox4.Text)
        cc(3) = CInt(Form31.TextBox5.Text)
        cc(4) = CInt(Form31.TextBox6.Text)
        cc(5) = CInt(Form31.TextBox7.Text)
        cc(6) = CInt(Form31.TextBox8.Text)

        ' A moniti(1) of 2 is laid out exactly like 1.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If

        ' Clears the whole sheet to white before anything is drawn.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' Title: with RadioButton40 it is a fixed prefix followed by TextBox1 at x 190; otherwise
        ' it is TextBox2 at x 100. The answer block below repeats it with a suffix.
        If Form31.RadioButton40.Checked Then
            g.DrawString("小テスト" + Form31.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form31.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' A name box 550x60 at (740, 30) with its label, drawn only when RadioButton3 is checked.
        ' The answer block gets the same box shifted down by aa.
        If Form31.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        ' aa = 1040 is the vertical offset of the answer block. dd = 70 indents each answer line
        ' under its problem.
        aa = 1040
        dd = 70
        If Form31.RadioButton40.Checked Then
            g.DrawString("小テスト" + Form31.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + aa)
        Else
            g.DrawString(Form31.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + aa)
        End If
        If Form31.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + aa)
            g.DrawRectangle(pen1b, 740, 30 + aa, 550, 60)
        End If

        '---------------------------------------------------- moniti(1) = 1　Lenb　mondai ★mondai表示 ----------------------------------------------------

        If moniti(1) = 1 Then
            ' Heading line from mondai(0), then the six problems at su = 30. Odd slots go in the
            ' left column at x 0 and y = 125*i+25, and even slots in the right column at x 650 and
            ' y = 125*i-100. So slots 1 and 2 share y 150, slots 3 and 4 share y 400, and slots 5
            ' and 6 share y 650. Each number is widened with StrConv, so slot 1 is labelled with a
            ' full-width 1 in parentheses.
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                If (i Mod 2 = 0) Then
                    gyou2(650, 125 * i - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(cc(i)), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(cc(i)), 30)
                End If
            Next
        End If

        If moniti(1) = 1 Then

            ' Same layout in the answer block, moved down by 1040 and using su = 35.
            gyou2(0, 90 + aa, mondai(0), 20)
            For i = 1 To 6
                If (i Mod 2 = 0) Then
                    gyou2(650, 125 * i + aa - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(cc(i)), 35)
                    ' Up to three answer lines follow each problem. They come from monstkota at
                    ' cc(i), cc(i)+10 and cc(i)+20, prefixed with "=" and placed 50, 100 and 150
                    ' px below it. An empty entry is skipped, and so is Nothing, because VB's
                    ' string comparison treats Nothing as equal to "".
                    If monstkota(cc(i)) <> "" Then
                        gyou2(dd + 650, 125 * i + aa - 100 + 50, "=" + monstkota(cc(i)), 35)
                    End If
                    If monstkota(cc(i) + 10) <> "" Then
                        gyou2(dd + 650, 125 * i + aa + 50 - 100 + 50, "=" + monstkota(cc(i) + 10), 35)
                    End If
                    If monstkota(cc(i) + 20) <> "" Then
                        gyou2(dd + 650, 125 * i + aa + 100 - 100 + 50, "=" + monstkota(cc(i) + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * i + 125 + aa - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(cc(i)), 35)
                    If monstkota(cc(i)) <> "" Then
                        gyou2(dd, 125 * i + 125 + aa - 100 + 50, "=" + monstkota(cc(i)), 35)
                    End If
                    If monstkota(cc(i) + 10) <> "" Then
                        gyou2(dd, 125 * i + 125 + aa + 50 - 100 + 50, "=" + monstkota(cc(i) + 10), 35)
                    End If
                    If monstkota(cc(i) + 20) <> "" Then
                        gyou2(dd, 125 * i + 125 + aa + 100 - 100 + 50, "=" + monstkota(cc(i) + 20), 35)
                    End If
                End If
            Next
        End If
        ' For the layout with moniti(1) = 4, the question block is drawn at offset 0. moniti(10) =
        ' 3 lengthens the answer underline by 30 px.
        aa = 0
        If moniti(10) = 3 Then
            bb = 30
        Else
            bb = 0
        End If
        '---------------------------------------------------- moniti(1) = 4 比較 ----------------------------------------------------
        If moniti(1) = 4 Then
            ' Each entry for this layout must hold three parts separated by two backslashes.
            ' Without both, IndexOf returns -1 and Substring throws.
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                ss1 = ""
                ss2 = ""
                ss3 = ""
                imoj = mondai(cc(i))
                ' For example, "A\B\C" splits into ss1 "A", ss2 "B" and ss3 "C".
                pos = imoj.IndexOf("\")
                ss1 = imoj.Substring(0, pos)
                imoj = imoj.Substring(pos + 1)
                pos = imoj.IndexOf("\")
                ss2 = imoj.Substring(0, pos)
                ss3 = imoj.Substring(pos + 1)
                If (i Mod 2 = 0) Then
                    gyou2(650, 125 * i + aa - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")", 35)
                    ' ss2 is drawn 100 px right of the slot, 30 px down. ss1 and ss3 are stacked
                    ' above each other at 140 px, and a line at 72 px below the slot runs 180 px
                    ' (plus bb) from x+100 under them. All three use su = 15.
                    gyou2(650 + 100, 125 * i + aa - 100 + 30, ss2, 15)
                    gyou2(650 + 100 + 40, 125 * i + aa - 100, ss1, 15)
                    gyou2(650 + 100 + 40, 125 * i + aa - 100 + 30, ss3, 15)
                    g.DrawLine(pen1b, 650 + 100, 125 * i + aa - 100 + 72, 650 + 100 + 180 + bb, 125 * i + aa - 100 + 72)

                Else
                    gyou2(0, 125 * i + 125 + aa - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")", 35)
                    gyou2(0 + 100, 125 * i + 125 - 100 + aa + 30, ss2, 15)
                    gyou2(0 + 100 + 40, 125 * i + 125 - 100 + aa, ss1, 15)
                    gyou2(0 + 100 + 40, 125 * i + 125 - 100 + aa + 30, ss3, 15)
                    g.DrawLine(pen1b, 0 + 100, 125 * i + 125 - 100 + 72, 0 + 100 + 180 + bb, 125 * i + 125 - 100 + 72)

                End If
            Next
        End If
        ' The same layout in the answer block, 1040 px lower and not indented (dd = 0).
        aa = 1040
        dd = 0

        '---------------------------------------------------- moniti(1) = 4　Lenb　mondai ★答え表示 ----------------------------------------------------
        If moniti(1) = 4 Then
            gyou2(0, 90 + aa, mondai(0), 20)
            For i = 1 To 6
                ss1 = ""
                ss2 = ""
                ss3 = ""
                imoj = mondai(cc(i))
                pos = imoj.IndexOf("\")
                ss1 = imoj.Substring(0, pos)
                imoj = imoj.Substring(pos + 1)
                pos = imoj.IndexOf("\")
                ss2 = imoj.Substring(0, pos)
                ss3 = imoj.Substring(pos + 1)
                If (i Mod 2 = 0) Then
                    gyou2(650 + dd, 125 * i + aa - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")", 35)
                    gyou2(650 + dd + 100, 125 * i + aa - 100 + 30, ss2, 15)
                    gyou2(650 + dd + 100 + 40, 125 * i + aa - 100, ss1, 15)
                    gyou2(650 + dd + 100 + 40, 125 * i + aa - 100 + 30, ss3, 15)
                    g.DrawLine(pen1b, 650 + dd + 100, 125 * i + aa - 100 + 72, 650 + dd + 100 + 180 + bb, 125 * i + aa - 100 + 72)
                    ' The answer from monkotas(cc(i)) is drawn 60 px below the slot's top, in the
                    ' ss1 and ss3 column, under the same layout as the question.
                    gyou2(650 + dd + 100 + 40, 125 * i + aa - 100 + 60, monkotas(cc(i)), 15)

                Else
                    gyou2(0 + dd, 125 * i + 125 + aa - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")", 35)
                    gyou2(0 + dd + 100, 125 * i + 125 - 100 + aa + 30, ss2, 15)
                    gyou2(0 + dd + 100 + 40, 125 * i + 125 - 100 + aa, ss1, 15)
                    gyou2(0 + dd + 100 + 40, 125 * i + 125 - 100 + aa + 30, ss3, 15)
                    g.DrawLine(pen1b, 0 + dd + 100, 125 * i + aa + 125 - 100 + 72, 0 + dd + 100 + 180 + bb, 125 * i + aa + 125 - 100 + 72)
                    gyou2(0 + dd + 100 + 40, 125 * i + aa + 125 - 100 + 60, monkotas(cc(i)), 15)
                End If

            Next    'next i
        End If

        ' Only now is the finished sheet shown. Printing and clipboard copying both read it back
        ' from PictureBox1.Image.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Clicking the picture asks Yes or No before copying. Nothing is copied on No.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

        Dim md As MessageBoxIcon
        Dim dresult As DialogResult

        md = MessageBoxIcon.Asterisk
        dresult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, md)

        If dresult = DialogResult.Yes Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    ' The second argument True asks Windows Forms to keep the image on the
                    ' clipboard after the application exits. The copy is skipped when no image has
                    ' been assigned.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            ' The confirmation is shown whenever Yes was chosen.
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub

End Class
