''' <summary>
''' Builds a printable worksheet image from problem data held on Form51, then shows it, prints it or
''' copies it to the clipboard. On load it picks a regular or a bold font set, copies the problem,
''' answer and type arrays from Form51, and reads six problem numbers from Form51's text boxes. It
''' draws the problem sheet at the top of one 1310x1940 bitmap and the answer sheet 1040 px lower on
''' the same bitmap. All text goes through gyou2, which lays out one character at a time, reads
''' marker characters for fractions, roots, exponents and tall brackets, and wraps lines by width.
''' The finished bitmap becomes PictureBox1.Image, which the print handler scales onto one page and
''' the click handler copies.
''' </summary>
Public Class Form56

    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(DirectCast(canvas, System.Drawing.Image))

    ''' <summary>
    ''' Sheet bitmap: the problem sheet is at the top and the answer sheet runs from y 1040 down.
    ''' Load, gyou2 and gkakko draw on it through g. Load hands this same object to PictureBox1, so
    ''' the print and clipboard handlers read exactly what was drawn here.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As Bitmap = New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Narrow target that only kakko and gyou23 draw on through g3.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Fixed fonts. Most drawing goes through fonttype1 to fonttype4, which Load points at either
    ''' the regular or the bold members of this set. fnti (for $ spans), fntc (for braces) and fnt
    ''' (for the root sign) are used directly, so the bold setting does not change them.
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
    ''' pen1b draws every fraction bar, root overline, arc and box in this class.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)

    Dim rnd As New Random
    ''' <summary>
    ''' Load fills these arrays from Form51, for indices 0 to 100 only. mondai has room for 121
    ''' entries, but Load never sets 101 to 120. moniti(1) chooses the layout and mondai(0) is the
    ''' heading. mondai(n) is problem n, and monstkota(n), monstkota(n + 10), monstkota(n + 20) and
    ''' monkotas(n) are its answers.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Load sets these once: fonttype1 is body text, fonttype2 small exponent digits, fonttype3
    ''' italic letters and fonttype4 titles. They stay Nothing until Load has run, so gyou2 and
    ''' gyou23 must not be called before it, because DrawString rejects a null font.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' Counts bytes in Shift_JIS: 1 for a half-width character such as "1" and 2 for a
        ' full-width one such as "あ". gyou2 compares this count with the character count to choose
        ' a 14 px or a 28 px advance.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    '文字列の右側からiLength文字返却する
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' A length longer than the string returns the string whole, and 0 returns "". A negative
        ' length reaches Substring and throws ArgumentOutOfRangeException. Example:
        ' sRight("abcdef", 2) gives "ef".
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(stTarget.Length - iLength)
        End If
    End Function

    '文字列の左側からiLength文字返却する
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Same bounds as sRight. Example: sLeft("abcdef", 2) gives "ab", and sLeft("ab", 5) gives
        ' "ab" unchanged.
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(0, iLength)
        End If
    End Function

    ''' <summary>
    ''' Prints the sheet after two dialogs: the print dialog picks the printer, then the page setup
    ''' dialog adjusts the page. Cancelling either dialog prints nothing.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim PrintDocument1 As System.Drawing.Printing.PrintDocument = _
            New System.Drawing.Printing.PrintDocument()

        ' The document is a local object, so each click builds a fresh one with its own handler
        ' attached. pd_PrintPage draws the whole job.
        AddHandler PrintDocument1.PrintPage, AddressOf pd_PrintPage

        Dim pd2 As New PrintDialog
        pd2.Document = PrintDocument1

        Dim PageSetupDialog1 As New PageSetupDialog()
        PageSetupDialog1.Document = PrintDocument1
        ' Once Document is set, the dialog edits PrintDocument1's default page settings. Margins
        ' are in hundredths of an inch, so 150 gives 1.5 inches on every side, and these values
        ' reach e.MarginBounds unless the user changes them.
        PageSetupDialog1.PageSettings.Margins.Top = 150
        PageSetupDialog1.PageSettings.Margins.Bottom = 150
        PageSetupDialog1.PageSettings.Margins.Right = 150
        PageSetupDialog1.PageSettings.Margins.Left = 150

        ' The page setup dialog opens only after the print dialog returns OK, and printing starts
        ' only if both return OK.
        If pd2.ShowDialog() = DialogResult.OK Then

            If PageSetupDialog1.ShowDialog() = DialogResult.OK Then
                PrintDocument1.Print()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Prints a single page, with the sheet scaled to fit the margin rectangle, keeping its
    ''' 1310:1940 ratio. This relies on Load having set
    ''' PictureBox1.Image.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        '印刷する矩形領域(マージン)を取得
        Dim marginRect As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' The "/" here is floating-point division. Example: A4 is 827x1169 hundredths of an inch,
        ' so with 1.5-inch margins the box is 527x869. Then scale = min(527/1310, 869/1940) =
        ' min(0.402, 0.448) = 0.402, and the image is drawn 527x780.
        Dim scale As Double = Math.Min(marginRect.Width / pimg.Width, marginRect.Height / pimg.Height)
        ' Only the size changes and the top-left stays at the margin corner, so a result narrower
        ' than the box is left aligned, not centred.
        marginRect = New Rectangle(marginRect.X, marginRect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        '印刷
        e.Graphics.DrawImage(PictureBox1.Image, marginRect)

        ' The bitmap holds both the problem sheet and the answer sheet below it, so both come out
        ' on the same single page.
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws "{" into a white 30x60 scratch bitmap, then stretches it onto g3 at 30 px wide and bai
    ''' px tall. It is placed 10 px left of xx and 13 px above yy; bai = 120 doubles the glyph's
    ''' height. The local g hides the sheet's g field inside this method, and the opaque white box
    ''' covers whatever was already in that area.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)

        Dim img As Bitmap = New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()

    End Sub
    ''' <summary>
    ''' Same as kakko, but it draws onto the sheet through the class-level g, under the local name
    ''' gg.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)

        Dim img As Bitmap = New Bitmap(30, 60)
        Dim gg As Graphics = Graphics.FromImage(img)
        gg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gg.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img, xx - 10, yy - 13, 30, bai)
        gg.Dispose()
        img.Dispose()

    End Sub

    ''' <summary>
    ''' Lays out st on the sheet one character at a time, starting 12 px below (xx, yy). ch1 is the
    ''' pen's x offset in pixels. ch2 is the line's width in half-width units: 1 per half-width
    ''' character and 2 per full-width one. Markers change how the following text is drawn;
    ''' everything else is drawn in fonttype1. A line wraps when ch2 reaches 2 * su or ch1 passes 27
    ''' * su. For su = 20 that is 40 units or more than 540 px.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim ch1, ch2, ch3, i, j, k As Integer
        Dim ch4, ch5, ch6, ch7, ch8, ch9, ch10, ch11, ch12 As Integer
        Dim buf, st2 As String

        ' Scratch image for the tall brackets. It is refilled white before each bracket and
        ' disposed when the call ends.
        Dim img As Bitmap = New Bitmap(50, 100)
        Dim gg As Graphics = Graphics.FromImage(img)

        ' Þ and a root in a denominator turn this on, and Ý turns it off. It is read only in the
        ' denominator loops, where it drops plain characters 4 px lower. Nothing else resets it,
        ' so it carries on through the rest of the string.
        Dim smallflag As Boolean = False
        ' Line height: each wrap moves yy down 40 px.
        ch3 = 40

        yy = 12 + yy
        ch1 = 0
        ch2 = 0

        ' The pass count is fixed from st's starting length. Each pass removes one character at
        ' the end, but span markers swallow several characters in one pass. The spaces appended by
        ' those branches keep st from running empty before the last pass, and any spaces left over
        ' are drawn as blanks at the end of the text.
        For oo As Integer = 1 To st.Length
            ' Þ and Ý draw nothing and do not advance the pen; they only switch smallflag.
            If Strings.Left(st, 1) = "Þ" Then '上付き
                smallflag = True
            ElseIf Strings.Left(st, 1) = "Ý" Then '上付き終了
                smallflag = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, oo) < "{" Then
                ' Italic letters are drawn in fonttype3, 4 px above the body text (yy - 6 + 2). m
                ' and w advance 22 px; other letters advance 15 px.
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + ch1, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    ch1 = ch1 + 22
                Else
                    ch1 = ch1 + 15
                End If
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "$" Then '係
                'テキスト係
                st = st.Remove(0, 1) + "   "
                ' Paired $ markers: the enclosed text is drawn in one call in italic fnti. It
                ' advances 32 px per character while ch2 grows only 1 per character. Example:
                ' "$ab$" draws "ab" and moves ch1 by 64. If no closing $ follows, i is -1 and
                ' Strings.Left throws.
                i = st.IndexOf("$")
                buf = Strings.Left(st, i)
                st2 = ""
                For o As Integer = 1 To buf.Length + 2
                    st2 = st2 + " "
                Next
                ' After this line st starts at the closing $, which the Remove at the end of the
                ' pass drops. The buf.Length + 2 spaces make up for the opening marker, the span
                ' and the closing marker, all consumed in this single pass.
                st = st.Remove(0, i) + st2
                g.DrawString(buf, fnti, Brushes.Black, xx + ch1 + 3, yy)
                ch1 = ch1 + buf.Length * 32
                ch2 = ch2 + buf.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then '二乗テキスト係
                ' Ò and Ó draw a small 2 or 3 raised 12 px above the line. The ~, ¡ and ^ markers
                ' draw their digits at the body text's top y, so those sit lower.
                g.DrawString("2", fonttype2, Brushes.Black, xx + ch1 + 3, yy - 12)
                ch1 = ch1 + 12
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '三乗テキスト係
                g.DrawString("3", fonttype2, Brushes.Black, xx + ch1 + 3, yy - 12)
                ch1 = ch1 + 12
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "~" Then '三乗
                g.DrawString("3", fonttype2, Brushes.Black, xx + ch1 + 3, yy)
                ch1 = ch1 + 12
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then '四乗
                g.DrawString("4", fonttype2, Brushes.Black, xx + ch1 + 3, yy)
                ch1 = ch1 + 12
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then '(
                ' Tall brackets: the glyph is drawn into the white scratch image, then stretched
                ' to 50x200 on the sheet, which doubles its height. It starts 12 px above the
                ' line. The white block also covers anything already inside that 50x200 area.
                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img, xx + ch1 + 5, yy - 12, 50, 200)
                ch1 = ch1 + 11
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then ')
                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img, xx + ch1 + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 px (14 - 5 + 3), opening ones 11 px.
                ch1 = ch1 + 14 - 5 + 3
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then '{
                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img, xx + ch1 + 5, yy - 12, 50, 200)
                ch1 = ch1 + 11
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then '}
                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img, xx + ch1 + 3, yy - 12, 50, 200)
                ch1 = ch1 + 14 - 5 + 3
                ch2 = ch2 + 1

            ElseIf Strings.Left(st, 1) = "&" Then 'ルート
                'ルート
                st = st.Remove(0, 1) + "   "
                ' Paired & markers: draws √ in fnt, then the enclosed text character by character,
                ' then an overline at yy + 1. The overline starts buf.Length * 16 - 10 px before
                ' the final pen position and ends 5 px past it. Example: "&12&" moves ch1 by 19
                ' for the √ plus 15 per digit, 49 in all, and the line starts 22 px left of the
                ' end position.
                i = st.IndexOf("&")
                buf = Strings.Left(st, i)
                st2 = ""
                For o As Integer = 1 To buf.Length + 2
                    st2 = st2 + " "
                Next
                st = st.Remove(0, i) + st2
                g.DrawString("√", fnt, Brushes.Black, xx + ch1 + 3, yy)
                ch1 = ch1 + 19
                ch2 = ch2 + 1

                Dim buf2 As String = buf
                For o As Integer = 1 To buf.Length
                    If Strings.Left(buf2, 1) >= "a" And Strings.Left(buf2, oo) < "{" Then
                        g.DrawString(Strings.Left(buf2, 1), fonttype3, Brushes.Black, xx + ch1, yy - 6 + 3)
                        If Strings.Left(buf2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            ch1 = ch1 + 18
                        Else
                            ch1 = ch1 + 18
                        End If
                        ch2 = ch2 + 1
                    ElseIf Strings.Left(buf2, 1) = "^" Then 'べき乗
                        g.DrawString("2", fntt, Brushes.Black, xx + ch1, yy)
                        ch1 = ch1 + 10
                        ch2 = ch2 + 1
                    ElseIf Strings.Left(buf2, 1) >= "'" And Strings.Left(buf2, 1) < ":" Then '数字の場合とそれ以外で揃える
                        g.DrawString(Strings.Left(buf2, 1), fonttype1, Brushes.Black, xx + ch1, yy - 6 + 7)
                        ch1 = ch1 + 15
                        ch2 = ch2 + 1
                    Else
                        g.DrawString(Strings.Left(buf2, 1), fonttype1, Brushes.Black, xx + ch1, yy - 6 + 7)
                        ch1 = ch1 + 23
                        ch2 = ch2 + 1
                    End If
                    buf2 = buf2.Remove(0, 1)
                Next
                g.DrawLine(pen1b, xx + ch1 - buf.Length * 16 + 10, yy + 1, xx + ch1 + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then 'カッコ付き太文字係
                'カッコ付き係
                st = st.Remove(0, 1) + "   "
                ' Paired @ markers: the span is drawn in one call in fonttype1 and advances 16 px
                ' per character.
                i = st.IndexOf("@")
                buf = Strings.Left(st, i)
                st2 = ""
                For o As Integer = 1 To buf.Length + 2
                    st2 = st2 + " "
                Next
                st = st.Remove(0, i) + st2
                g.DrawString(buf, fonttype1, Brushes.Black, xx + ch1 + 3, yy)
                ch1 = ch1 + buf.Length * 16
                ch2 = ch2 + buf.Length
            ElseIf Strings.Left(st, 1) = "¢" Then 'カッコ付き分数作成係
                'カッコ付き分数作成係
                st = st.Remove(0, 1) + "   "
                ' Paired ¢ markers: the span is drawn like @, with a shallow arc added above it.
                ' The arc is the upper half of a 10 px tall ellipse, from 185 to 355 degrees. It
                ' is 24 px wide for a two-character span and 36 px otherwise.
                i = st.IndexOf("¢")
                buf = Strings.Left(st, i)
                st2 = ""
                For o As Integer = 1 To buf.Length + 2
                    st2 = st2 + " "
                Next
                st = st.Remove(0, i) + st2
                g.DrawString(buf, fonttype1, Brushes.Black, xx + ch1 + 3, yy)
                If buf.Length = 2 Then
                    g.DrawArc(pen1b, xx + ch1 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + ch1 + 8, yy - 2, 36, 10, 185, 170)
                End If
                ch1 = ch1 + buf.Length * 16
                ch2 = ch2 + buf.Length


            ElseIf Strings.Left(st, 1) = "Æ" Then '+-
                ' Æ stacks + and - 10 px apart to form ± and advances the pen 17 px.
                g.DrawString("+", fonttype1, Brushes.Black, xx + ch1 + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + ch1 + 3, yy + 8)
                ch1 = ch1 + 17
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "^" Then '二乗
                g.DrawString("2", fonttype2, Brushes.Black, xx + ch1 + 3, yy)
                ch1 = ch1 + 12
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then '二乗
                g.DrawString("2", fonttype2, Brushes.Black, xx + ch1 + 3, yy - 12)
                ch1 = ch1 + 12
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '三乗
                g.DrawString("3", fonttype2, Brushes.Black, xx + ch1 + 3, yy - 12)
                ch1 = ch1 + 12
                ch2 = ch2 + 1

            ElseIf Strings.Left(st, 1) = "#" Then '分数
                st = st.Remove(0, 1) + "  " 'この二行で一つの分数 # が付く
                ' Fractions use the form #numerator/denominator#. buf gets the text before the
                ' first /, st2 the text from there up to the next #, and st is left starting at
                ' the closing #. Example: "#1/2#" gives buf "1" and st2 "2". A missing / or #
                ' makes IndexOf return -1 and Strings.Left throw.
                i = st.IndexOf("/")
                buf = Strings.Left(st, i)
                st = st.Remove(0, i + 1)
                st = st + "                   　  " '#がでるまで+" "する

                i = st.IndexOf("#")
                st2 = Strings.Left(st, i)
                st = st.Remove(0, i)
                st = st + "                    　 " '#があらわれたらすすむ

                '「/」の左を字数をもとに（整数部ではなく）分子と分母を判断する

                ch1 = ch1 + 2

                '符号の分数
                If buf = "0" Then
                    ' A numerator of "0" draws only 0, with no bar and no denominator. A
                    ' denominator of "1" draws only the numerator, as a whole number.
                    g.DrawString("0", fonttype1, Brushes.Black, xx + ch1, yy)
                    ch1 = ch1 + 15
                    ch2 = ch2 + 1

                ElseIf st2 = "1" Then '整数の場合（右側） それ以外のとき（右側） 
                    g.DrawString(buf, fonttype1, Brushes.Black, xx + ch1, yy)
                    ch1 = ch1 + buf.Length * 15
                    ch2 = ch2 + buf.ToString.Length
                Else '右側を分数として扱う

                    '分子、分母
                    If buf.ToString.Length < st2.ToString.Length Then

                        ' Numerator shorter than the denominator: ch4 shifts the numerator right
                        ' by 7 px per character of difference, to centre it. Example: "#1/12#"
                        ' gives ch4 = 7 and j = 2 * 13 + 5 = 31. After the 2 px step, the bar runs
                        ' from xx + ch1 + 5 to xx + ch1 + 44, and ch1 then grows by 43.
                        ch4 = (st2.ToString.Length - buf.ToString.Length) * 7
                        ' ch5 is the absolute x of the next numerator character. Each case
                        ' advances it by that character's width: 14 for most, 10 for exponents, 17
                        ' after √.
                        ch5 = xx + ch1 + 5
                        ch6 = 0
                        ch7 = 0
                        ch8 = 0
                        ch11 = 0
                        ch9 = 0
                        For o As Integer = 0 To buf.Length - 1
                            If buf.Substring(o, 1) = "√" Then
                                'テキスト内根号
                                g.DrawString("√", fonttype1, Brushes.Black, ch5 + ch4, yy - 12)
                                ' For a √ in this numerator, ch10 keeps the x just after the sign.
                                ' ch12 counts the characters from the √ to the end, √ included,
                                ' and sizes the overline drawn after the loop at 15 px each minus
                                ' 7. For "√3", ch12 = 2 and the line is 23 px long.
                                ch7 = ch5 + 15 + 5
                                ch5 = ch5 + 15 + 2
                                ch6 = 6
                                ch11 = 2
                                ch10 = ch5
                                ch12 = buf.Length - buf.IndexOf("√")
                            ElseIf buf.Substring(o, 1) = "Æ" Then '+-
                                g.DrawString("+", fonttype1, Brushes.Black, ch5 + ch4, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, ch5 + ch4, yy - 4)
                                ch5 = ch5 + 14
                            ElseIf buf.Substring(o, 1) = "^" Then '二乗
                                g.DrawString("2", fonttype2, Brushes.Black, ch5 + ch4 + 4, yy - 12)
                                ch5 = ch5 + 10
                            ElseIf buf.Substring(o, 1) = "~" Then '三乗
                                g.DrawString("3", fonttype2, Brushes.Black, ch5 + ch4 + 4, yy - 12)
                                ch5 = ch5 + 10
                            ElseIf buf.Substring(o, 1) >= "a" And buf.Substring(o, 1) <= "z" Then
                                g.DrawString(buf.Substring(o, 1), fonttype3, Brushes.Black, ch5 + ch4, yy - 12 - 5 + 2)
                                ch5 = ch5 + 14
                            Else
                                g.DrawString(buf.Substring(o, 1), fonttype1, Brushes.Black, ch5 + ch4, yy - 12)
                                ch5 = ch5 + 14
                            End If
                            ' Inside a root, ch9 keeps a point 5 px into the latest + or -. Only
                            ' the left-numerator branch uses it, to stop the overline there.
                            If ch6 = 6 Then '根号内の場合
                                If buf.Substring(o, 1) = "+" Or buf.Substring(o, 1) = "-" Then
                                    ch9 = ch5 + 5 - 14
                                End If
                            End If
                        Next

                        '根号の上線
                        If buf.IndexOf("√") >= 0 Then
                            ' The overline is 1 px below the numerator's top and shifted by the
                            ' same ch4 centring offset.
                            g.DrawLine(pen1b, ch10 + ch4, yy - 11, ch10 + ch4 + 15 * ch12 - 7, yy - 11)
                        End If

                        '子供文字  
                        For u As Integer = 0 To st2.Length - 1
                            If st2.Substring(u, 1) >= "a" And st2.Substring(u, 1) <= "z" Then
                                g.DrawString(st2.Substring(u, 1), fonttype3, Brushes.Black, xx + ch1 + 5 + 15 * u, 23 + yy - 12 - 5 + 2)
                            ElseIf st2.Substring(u, 1) = "^" Then '二乗
                                g.DrawString("2", fonttype2, Brushes.Black, xx + ch1 + 5 + 5 + 15 * u, 23 + yy - 12 + 2)
                            ElseIf st2.Substring(u, 1) = "~" Then '三乗
                                g.DrawString("3", fonttype2, Brushes.Black, xx + ch1 + 5 + 5 + 15 * u, 23 + yy - 12 + 2)
                            ElseIf st2.Substring(u, 1) = "ß" Then  '根号
                                g.DrawString("√", fonttype1, Brushes.Black, xx + ch1 + 5 + 15 * u, 23 + yy - 8)
                                smallflag = True
                                g.DrawLine(pen1b, xx + ch1 + 5 + 10 + 15 + 15 * u, 25 + yy - 9, xx + ch1 + 5 + 10 + 15 + 15 * u + 10, 25 + yy - 9)
                            ElseIf st2.Substring(u, 1) = "á" Then '根号
                                g.DrawString("√", fonttype1, Brushes.Black, xx + ch1 + 5 + 15 * u, 23 + yy - 8)
                                smallflag = True
                                g.DrawLine(pen1b, xx + ch1 + 5 + 10 + 15 + 15 * u, 25 + yy - 9, xx + ch1 + 5 + 10 + 15 + 15 * u + 25, 25 + yy - 9)
                            ElseIf smallflag = False Then
                                g.DrawString(st2.Substring(u, 1), fonttype1, Brushes.Black, xx + ch1 + 5 + 15 * u, 23 + yy - 12)
                            Else
                                g.DrawString(st2.Substring(u, 1), fonttype1, Brushes.Black, xx + ch1 + 5 + 15 * u, 23 + yy - 8)
                            End If
                        Next
                        ' Here the bar length follows the denominator, at 13 px per character plus
                        ' 5. The bar runs 13 px below yy (25 - 12).
                        j = st2.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + ch1 + 5, 25 + yy - 12, xx + ch1 + j + 13, 25 + yy - 12)
                        ch1 = ch1 + j + 7 + 5
                        ch2 = ch2 + st2.ToString.Length + 1
                    Else '左分子

                        ' Numerator at least as long as the denominator: the numerator starts at
                        ' the left, and ch4 shifts the denominator right instead, plus ch11 = 2
                        ' when the numerator holds a root. Example: "#1/2#" gives ch4 = 0 and j =
                        ' 1 * 14 + 5 = 19. The bar runs from xx + ch1 + 5 to xx + ch1 + 26, and
                        ' ch1 then grows by 26.
                        ch4 = (buf.ToString.Length - st2.ToString.Length) * 7
                        ch5 = xx + ch1 + 5
                        ch6 = 0
                        ch7 = 0
                        ch8 = 0
                        ch11 = 0
                        ch9 = 0
                        For o As Integer = 0 To buf.Length - 1
                            If buf.Substring(o, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, ch5, yy - 12)
                                ch7 = ch5 + 15 + 5
                                ch5 = ch5 + 15 + 2
                                ch6 = 6
                                ch11 = 2
                            ElseIf buf.Substring(o, 1) = "Æ" Then '+-
                                g.DrawString("+", fonttype1, Brushes.Black, ch5, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, ch5, yy - 4)
                                ch5 = ch5 + 14
                            ElseIf buf.Substring(o, 1) = "^" Then '二乗
                                g.DrawString("2", fonttype2, Brushes.Black, ch5 + 4, yy - 12)
                                ch5 = ch5 + 10
                            ElseIf buf.Substring(o, 1) = "~" Then '三乗
                                g.DrawString("3", fonttype2, Brushes.Black, ch5 + 4, yy - 12)
                                ch5 = ch5 + 10
                            ElseIf buf.Substring(o, 1) >= "a" And buf.Substring(o, 1) <= "z" Then
                                g.DrawString(buf.Substring(o, 1), fonttype3, Brushes.Black, ch5, yy - 12 - 5)
                                ch5 = ch5 + 14
                            Else
                                g.DrawString(buf.Substring(o, 1), fonttype1, Brushes.Black, ch5, yy - 12)
                                ch5 = ch5 + 14
                            End If
                            If ch6 = 6 Then '根号内の場合
                                If buf.Substring(o, 1) = "+" Or buf.Substring(o, 1) = "-" Then
                                    ch9 = ch5 + 5 - 14
                                End If
                            End If
                        Next
                        ' The root's overline starts 5 px past the √ (ch7). If a + or - followed
                        ' the root, it ends at ch9, 5 px into that sign, so terms after it stay
                        ' outside the root; otherwise it ends 5 px past the last numerator
                        ' character.
                        If ch6 = 6 Then '根号内の場合
                            ch8 = ch5 + 5
                            If ch8 > ch9 And ch9 > 0 Then
                                g.DrawLine(pen1b, ch7, yy - 11, ch9, yy - 11)
                            Else
                                g.DrawLine(pen1b, ch7, yy - 11, ch8, yy - 11)
                            End If
                        End If

                        '子供文字  
                        For u As Integer = 0 To st2.Length - 1
                            If st2.Substring(u, 1) >= "a" And st2.Substring(u, 1) <= "z" Then
                                g.DrawString(st2.Substring(u, 1), fonttype3, Brushes.Black, xx + ch1 + 5 + ch4 + ch11 + 15 * u, 23 + yy - 12 - 5 + 2)
                            ElseIf st2.Substring(u, 1) = "^" Then '二乗
                                g.DrawString("2", fonttype2, Brushes.Black, xx + ch1 + 5 + ch4 + ch11 + 15 * u, 23 + yy - 12 + 2)
                            ElseIf st2.Substring(u, 1) = "~" Then '三乗
                                g.DrawString("3", fonttype2, Brushes.Black, xx + ch1 + 5 + ch4 + ch11 + 15 * u, 23 + yy - 12 + 2)

                            ElseIf st2.Substring(u, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + ch1 + 5 + ch4 + ch11 + 15 * u, 23 + yy - 8)
                                smallflag = True
                                g.DrawLine(pen1b, xx + ch1 + 5 + 10 + 15 + ch4 + ch11 + 15 * u, 25 + yy - 9, xx + ch1 + 5 + 10 + 15 + ch4 + ch11 + 15 * u + 10, 25 + yy - 9)
                            ElseIf st2.Substring(u, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + ch1 + 5 + ch4 + ch11 + 15 * u, 23 + yy - 8)
                                smallflag = True
                                g.DrawLine(pen1b, xx + ch1 + 5 + 10 + 15 + ch4 + ch11 + 15 * u, 25 + yy - 9, xx + ch1 + 5 + 10 + 15 + ch4 + ch11 + 15 * u + 25, 25 + yy - 9)
                            ElseIf smallflag = False Then
                                g.DrawString(st2.Substring(u, 1), fonttype1, Brushes.Black, xx + ch1 + 5 + ch4 + ch11 + 15 * u, 23 + yy - 12)
                            Else
                                g.DrawString(st2.Substring(u, 1), fonttype1, Brushes.Black, xx + ch1 + 5 + ch4 + ch11 + 15 * u, 23 + yy - 8)
                            End If
                        Next
                        ' Here the bar length follows the numerator, at 14 px per character plus
                        ' 5, and ch6 = 6 widens it when the numerator holds a root.
                        j = buf.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + ch1 + 5, 25 + yy - 12, xx + ch1 + j + 7 + ch6, 25 + yy - 12)
                        ch1 = ch1 + j + 7 + 5 + ch6 - 5
                        ch2 = ch2 + buf.ToString.Length + 1
                    End If
                End If
            Else
                ' Any other character is drawn in fonttype1. When its Shift_JIS byte count equals
                ' its length it is half-width and advances 14 px and 1 unit. Otherwise it advances
                ' 28 px and 2 units, except "°", which advances 12 px and still counts 2 units.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + ch1, yy)
                If Strings.Left(st, 1).Length = LenB((Strings.Left(st, 1))) Then
                    ch1 = ch1 + 14
                    ch2 = ch2 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        ch1 = ch1 + 12
                    Else
                        ch1 = ch1 + 14 * 2
                    End If
                    ch2 = ch2 + 2
                End If
            End If
            ' The wrap test runs after every character. If the next character is 。 ， , or ｡, it is
            ' drawn at the end of this line and taken out of st, so the break does not move it to
            ' the start of the next line. On a wrap the pen returns to x 0 and moves 40 px down.
            If ch2 >= su * 2 Or ch1 > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + ch1, yy)
                    ' Appending a space and then removing the current character keeps the length
                    ' and leaves the punctuation first, so the Remove at the end of the pass drops
                    ' it.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                '改行
                k = ch1
                ch2 = 0
                yy = yy + ch3
                ch1 = 0
            End If
            ' Drops the character just handled; after a span branch, this is the closing marker.
            st = st.Remove(0, 1)
        Next
        gg.Dispose()
        img.Dispose()

    End Sub

    ''' <summary>
    ''' Same layout as gyou2 with fewer markers: no Þ/Ý, and no roots in denominators. Output
    ''' goes to g3, a 300x600 bitmap, so anything beyond that size is clipped.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim ch1, ch2, ch3, i, j, k As Integer
        Dim ch4, ch5, ch6, ch7, ch8, ch9, ch10, ch11, ch12 As Integer
        Dim buf, st2 As String

        ' Scratch image for tall brackets, refilled white for each one and disposed when the call
        ' ends.
        Dim img As Bitmap = New Bitmap(50, 100)
        Dim gg As Graphics = Graphics.FromImage(img)

        ch3 = 40

        yy = 12 + yy
        ch1 = 0
        ch2 = 0

        For oo As Integer = 1 To st.Length
            ' The letter test here is the plain a to z range. Letters use italic fonttype3: m and
            ' w advance 22 px, others 15 px.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + ch1, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    ch1 = ch1 + 22
                Else
                    ch1 = ch1 + 15
                End If
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "$" Then '係
                'テキスト係
                st = st.Remove(0, 1) + "   "
                i = st.IndexOf("$")
                buf = Strings.Left(st, i)
                st2 = ""
                For o As Integer = 1 To buf.Length + 2
                    st2 = st2 + " "
                Next
                st = st.Remove(0, i) + st2
                g3.DrawString(buf, fnti, Brushes.Black, xx + ch1 + 3, yy)
                ch1 = ch1 + buf.Length * 32
                ch2 = ch2 + buf.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then '二乗テキスト係
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ch1 + 3, yy - 12)
                ch1 = ch1 + 12
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '三乗テキスト係
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ch1 + 3, yy - 12)
                ch1 = ch1 + 12
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "~" Then '三乗
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ch1 + 3, yy)
                ch1 = ch1 + 12
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then '四乗
                g3.DrawString("4", fonttype2, Brushes.Black, xx + ch1 + 3, yy)
                ch1 = ch1 + 12
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then '(
                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img, xx + ch1 + 5, yy - 12, 50, 200)
                ch1 = ch1 + 11
                ch2 = ch2 + 1

            ElseIf Strings.Left(st, 1) = "Ì" Then ')
                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img, xx + ch1 + 3, yy - 12, 50, 200)
                ch1 = ch1 + 14 - 5 + 3
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then '{
                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img, xx + ch1 + 5, yy - 12, 50, 200)
                ch1 = ch1 + 11
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then '}
                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img, xx + ch1 + 3, yy - 12, 50, 200)
                ch1 = ch1 + 14 - 5 + 3
                ch2 = ch2 + 1

            ElseIf Strings.Left(st, 1) = "&" Then 'ルート
                'ルート
                st = st.Remove(0, 1) + "   "
                i = st.IndexOf("&")
                buf = Strings.Left(st, i)
                st2 = ""
                For o As Integer = 1 To buf.Length + 2
                    st2 = st2 + " "
                Next
                st = st.Remove(0, i) + st2
                ' The root span has the same geometry as in gyou2. Its contents, however, are
                ' drawn in the fixed fonts fntcc and fnt, so the bold choice made in Load does not
                ' reach them here.
                g3.DrawString("√", fnt, Brushes.Black, xx + ch1 + 3, yy)
                ch1 = ch1 + 19
                ch2 = ch2 + 1

                Dim buf2 As String = buf
                For o As Integer = 1 To buf.Length
                    If Strings.Left(buf2, 1) >= "a" And Strings.Left(buf2, oo) < "{" Then
                        g3.DrawString(Strings.Left(buf2, 1), fntcc, Brushes.Black, xx + ch1, yy - 6 + 3)
                        If Strings.Left(buf2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            ch1 = ch1 + 18
                        Else
                            ch1 = ch1 + 18
                        End If
                        ch2 = ch2 + 1
                    ElseIf Strings.Left(buf2, 1) = "^" Then 'べき乗
                        g3.DrawString("2", fntt, Brushes.Black, xx + ch1, yy)
                        ch1 = ch1 + 10
                        ch2 = ch2 + 1
                    ElseIf Strings.Left(buf2, 1) >= "'" And Strings.Left(buf2, 1) < ":" Then '数字の場合とそれ以外で揃える
                        g3.DrawString(Strings.Left(buf2, 1), fnt, Brushes.Black, xx + ch1, yy - 6 + 7)
                        ch1 = ch1 + 15
                        ch2 = ch2 + 1
                    Else
                        g3.DrawString(Strings.Left(buf2, 1), fnt, Brushes.Black, xx + ch1, yy - 6 + 7)
                        ch1 = ch1 + 23
                        ch2 = ch2 + 1
                    End If
                    buf2 = buf2.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + ch1 - buf.Length * 16 + 10, yy + 1, xx + ch1 + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then 'カッコ付き太文字係
                'カッコ付き係
                st = st.Remove(0, 1) + "   "
                i = st.IndexOf("@")
                buf = Strings.Left(st, i)
                st2 = ""
                For o As Integer = 1 To buf.Length + 2
                    st2 = st2 + " "
                Next
                st = st.Remove(0, i) + st2
                g3.DrawString(buf, fonttype1, Brushes.Black, xx + ch1 + 3, yy)
                ch1 = ch1 + buf.Length * 16
                ch2 = ch2 + buf.Length
            ElseIf Strings.Left(st, 1) = "¢" Then 'カッコ付き分数作成係
                'カッコ付き分数作成係
                st = st.Remove(0, 1) + "   "
                i = st.IndexOf("¢")
                buf = Strings.Left(st, i)
                st2 = ""
                For o As Integer = 1 To buf.Length + 2
                    st2 = st2 + " "
                Next
                st = st.Remove(0, i) + st2
                g3.DrawString(buf, fonttype1, Brushes.Black, xx + ch1 + 3, yy)
                If buf.Length = 2 Then
                    g3.DrawArc(pen1b, xx + ch1 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + ch1 + 8, yy - 2, 36, 10, 185, 170)
                End If
                ch1 = ch1 + buf.Length * 16
                ch2 = ch2 + buf.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then '+-
                g3.DrawString("+", fonttype1, Brushes.Black, xx + ch1 + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + ch1 + 3, yy + 8)
                ch1 = ch1 + 17
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "^" Then '二乗
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ch1 + 3, yy)
                ch1 = ch1 + 12
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then '二乗
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ch1 + 3, yy - 12)
                ch1 = ch1 + 12
                ch2 = ch2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '三乗
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ch1 + 3, yy - 12)
                ch1 = ch1 + 12
                ch2 = ch2 + 1

            ElseIf Strings.Left(st, 1) = "#" Then '分数
                ' Fraction parsing and centring follow gyou2. A missing / or # still makes
                ' Strings.Left throw.
                st = st.Remove(0, 1) + "  " 'この二行で一つの分数 # が付く
                i = st.IndexOf("/")
                buf = Strings.Left(st, i)
                st = st.Remove(0, i + 1)
                st = st + "                   　  " '#がでるまで+" "する

                i = st.IndexOf("#")
                st2 = Strings.Left(st, i)
                st = st.Remove(0, i)
                st = st + "                    　 " '#があらわれたらすすむ

                '「/」の左を字数をもとに（整数部ではなく）分子と分母を判断する

                ch1 = ch1 + 2

                '符号の分数
                If buf = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + ch1, yy)
                    ch1 = ch1 + 15
                    ch2 = ch2 + 1

                ElseIf st2 = "1" Then '整数の場合（右側） それ以外のとき（右側） 
                    g3.DrawString(buf, fonttype1, Brushes.Black, xx + ch1, yy)
                    ch1 = ch1 + buf.Length * 15
                    ch2 = ch2 + buf.ToString.Length
                Else '右側を分数として扱う

                    '分子、分母
                    If buf.ToString.Length < st2.ToString.Length Then

                        ch4 = (st2.ToString.Length - buf.ToString.Length) * 7
                        ch5 = xx + ch1 + 5
                        ch6 = 0
                        ch7 = 0
                        ch8 = 0
                        ch11 = 0
                        ch9 = 0
                        For o As Integer = 0 To buf.Length - 1
                            If buf.Substring(o, 1) = "√" Then
                                'テキスト内根号
                                g3.DrawString("√", fonttype1, Brushes.Black, ch5 + ch4, yy - 12)
                                ch7 = ch5 + 15 + 5
                                ch5 = ch5 + 15 + 2
                                ch6 = 6
                                ch11 = 2
                                ch10 = ch5
                                ch12 = buf.Length - buf.IndexOf("√")
                            ElseIf buf.Substring(o, 1) = "Æ" Then '+-
                                g3.DrawString("+", fonttype1, Brushes.Black, ch5 + ch4, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, ch5 + ch4, yy - 4)
                                ch5 = ch5 + 14
                            ElseIf buf.Substring(o, 1) = "^" Then '二乗
                                g3.DrawString("2", fonttype2, Brushes.Black, ch5 + ch4 + 4, yy - 12)
                                ch5 = ch5 + 10
                            ElseIf buf.Substring(o, 1) >= "a" And buf.Substring(o, 1) <= "z" Then
                                g3.DrawString(buf.Substring(o, 1), fonttype3, Brushes.Black, ch5 + ch4, yy - 12 - 5 + 2)
                                ch5 = ch5 + 14
                            Else
                                g3.DrawString(buf.Substring(o, 1), fonttype1, Brushes.Black, ch5 + ch4, yy - 12)
                                ch5 = ch5 + 14
                            End If
                            If ch6 = 6 Then '根号内の場合
                                If buf.Substring(o, 1) = "+" Or buf.Substring(o, 1) = "-" Then
                                    ch9 = ch5 + 5 - 14
                                End If
                            End If
                        Next

                        '根号の上線
                        If buf.IndexOf("√") >= 0 Then
                            g3.DrawLine(pen1b, ch10 + ch4, yy - 11, ch10 + ch4 + 15 * ch12 - 7, yy - 11)
                        End If

                        '子供文字  
                        For u As Integer = 0 To st2.Length - 1
                            ' In this routine a denominator tells only a to z apart from
                            ' everything else. Markers such as ^ or ß in a denominator are drawn
                            ' as the characters themselves.
                            If st2.Substring(u, 1) >= "a" And st2.Substring(u, 1) <= "z" Then
                                g3.DrawString(st2.Substring(u, 1), fonttype3, Brushes.Black, xx + ch1 + 5 + 15 * u, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(st2.Substring(u, 1), fonttype1, Brushes.Black, xx + ch1 + 5 + 15 * u, 23 + yy - 12)
                            End If
                        Next
                        j = st2.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + ch1 + 5, 25 + yy - 12, xx + ch1 + j + 13, 25 + yy - 12)
                        ch1 = ch1 + j + 7 + 5
                        ch2 = ch2 + st2.ToString.Length + 1
                    Else '左分子

                        ch4 = (buf.ToString.Length - st2.ToString.Length) * 7
                        ch5 = xx + ch1 + 5
                        ch6 = 0
                        ch7 = 0
                        ch8 = 0
                        ch11 = 0
                        ch9 = 0
                        For o As Integer = 0 To buf.Length - 1
                            If buf.Substring(o, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, ch5, yy - 12)
                                ch7 = ch5 + 15 + 5
                                ch5 = ch5 + 15 + 2
                                ch6 = 6
                                ch11 = 2
                            ElseIf buf.Substring(o, 1) = "Æ" Then '+-
                                g3.DrawString("+", fonttype1, Brushes.Black, ch5, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, ch5, yy - 4)
                                ch5 = ch5 + 14
                            ElseIf buf.Substring(o, 1) = "^" Then '二乗
                                g3.DrawString("2", fonttype2, Brushes.Black, ch5 + 4, yy - 12)
                                ch5 = ch5 + 10
                            ElseIf buf.Substring(o, 1) >= "a" And buf.Substring(o, 1) <= "z" Then
                                g3.DrawString(buf.Substring(o, 1), fonttype3, Brushes.Black, ch5, yy - 12 - 5 + 2)
                                ch5 = ch5 + 14
                            Else
                                g3.DrawString(buf.Substring(o, 1), fonttype1, Brushes.Black, ch5, yy - 12)
                                ch5 = ch5 + 14
                            End If
                            If ch6 = 6 Then '根号内の場合
                                If buf.Substring(o, 1) = "+" Or buf.Substring(o, 1) = "-" Then
                                    ch9 = ch5 + 5 - 14
                                End If
                            End If
                        Next
                        If ch6 = 6 Then '根号内の場合
                            ch8 = ch5 + 5
                            If ch8 > ch9 And ch9 > 0 Then
                                g3.DrawLine(pen1b, ch7, yy - 11, ch9, yy - 11)
                            Else
                                g3.DrawLine(pen1b, ch7, yy - 11, ch8, yy - 11)
                            End If
                        End If

                        '子供文字  
                        For u As Integer = 0 To st2.Length - 1
                            If st2.Substring(u, 1) >= "a" And st2.Substring(u, 1) <= "z" Then
                                g3.DrawString(st2.Substring(u, 1), fonttype3, Brushes.Black, xx + ch1 + 5 + ch4 + ch11 + 15 * u, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(st2.Substring(u, 1), fonttype1, Brushes.Black, xx + ch1 + 5 + ch4 + ch11 + 15 * u, 23 + yy - 12)
                            End If
                        Next
                        j = buf.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + ch1 + 5, 25 + yy - 12, xx + ch1 + j + 7 + ch6, 25 + yy - 12)
                        ch1 = ch1 + j + 7 + 5 + ch6 - 5
                        ch2 = ch2 + buf.ToString.Length + 1
                    End If
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + ch1, yy)
                If Strings.Left(st, 1).Length = LenB((Strings.Left(st, 1))) Then
                    ch1 = ch1 + 14
                    ch2 = ch2 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        ch1 = ch1 + 12
                    Else
                        ch1 = ch1 + 14 * 2
                    End If
                    ch2 = ch2 + 2
                End If
            End If
            ' Same wrap rule and trailing-punctuation handling as gyou2, applied on g3.
            If ch2 >= su * 2 Or ch1 > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + ch1, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                '改行
                k = ch1
                ch2 = 0
                yy = yy + ch3
                ch1 = 0
            End If
            st = st.Remove(0, 1)
        Next
        gg.Dispose()
        img.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the whole sheet: fonts, data copy, titles, then the layout chosen by moniti(1). Each
    ''' layout is drawn twice: once at the top with the problems, and once 1040 px lower with the
    ''' problems and their answers.
    ''' </summary>
    Private Sub Form56_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim A, C, k As Integer
        Dim fontnum(6) As Integer

        ' Form51's RadioButton1 selects the bold set: bold body text, bold small digits, bold
        ' italic letters and bold title.
        If Form51.RadioButton1.Checked Then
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

        ' Copies 101 entries of each array, so each of Form51's arrays needs at least 101
        ' elements.
        For i = 0 To 100
            mondai(i) = Form51.mondai(i)
            moniti(i) = Form51.moniti(i)
            monstkota(i) = Form51.monstkota(i)
            monkotas(i) = Form51.monkotas(i)
        Next

        ' The text box strings are converted to Integer implicitly, so empty or non-numeric text
        ' throws InvalidCastException. Each value is the index of the problem shown in slots 1 to
        ' 6.
        fontnum(1) = Form51.TextBox3.Text
        fontnum(2) = Form51.TextBox4.Text
        fontnum(3) = Form51.TextBox5.Text
        fontnum(4) = Form51.TextBox6.Text
        fontnum(5) = Form51.TextBox7.Text
        fontnum(6) = Form51.TextBox8.Text

        ' Types 2 and 22 are drawn exactly like type 1.
        If moniti(1) = 2 Or moniti(1) = 22 Then
            moniti(1) = 1
        End If

        ' White background over the whole sheet. Later drawing is black, except the white blocks
        ' behind the tall brackets.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' RadioButton40 chooses between two titles: a fixed prefix plus TextBox1 at x 190, or
        ' TextBox2's text at x 100.
        If Form51.RadioButton40.Checked Then
            g.DrawString("小テスト" + Form51.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form51.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If


        'タイトルの枠
        If Form51.RadioButton3.Checked = True Then
            ' Name box: a 550x60 rectangle at (740, 30) with the class, number and name labels
            ' inside it.
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740 + 0, 00 + 30, 550, 60)
        End If

        ' A is the answer sheet's vertical offset, so the answer sheet uses y 1040 to 1940. C is
        ' the indent of the answer lines from their problem's x.
        A = 1040
        '問題ごとの間隔
        C = 70

        If Form51.RadioButton40.Checked Then
            ' The answer sheet repeats the title with a suffix, 1040 px lower.
            g.DrawString("小テスト" + Form51.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + A)
        Else
            g.DrawString(Form51.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + A)
        End If


        'タイトルの枠
        If Form51.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + A)
            g.DrawRectangle(pen1b, 740, 00 + 30 + A, 550, 60)
        End If


        '普通の問題
        If moniti(1) = 1 Then

            ' The heading from mondai(0) wraps at su = 20.
            gyou2(0, 90, mondai(0), 20)

            ' Two columns of three rows. Odd slots go at x 0 with y = 125 * i + 25; even slots go
            ' at x 650 with y = 125 * i - 100. So slots 1 and 2 share y 150, 3 and 4 share y 400,
            ' and 5 and 6 share y 650. Labels are "(" plus the full-width digit plus ")".
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " + mondai(fontnum(i)), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " + mondai(fontnum(i)), 30)
                End If
            Next
        End If

        '普通の問題
        If moniti(1) = 1 Then

            gyou2(0, 90 + A, mondai(0), 20)


            ' Answer sheet: the same grid shifted down by A, wrapping at su = 35. Below each
            ' problem go up to three answer lines, from monstkota(n), monstkota(n + 10) and
            ' monstkota(n + 20). Each is prefixed "=", indented 70 px, and placed 50, 100 and 150
            ' px below the problem.
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + A - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " + mondai(fontnum(i)), 35)
                    '解答
                    If monstkota(fontnum(i)) <> "" Then
                        gyou2(C + 650, 125 * i + A - 100 + 50, "=" + monstkota(fontnum(i)), 35)
                    End If
                    If monstkota(fontnum(i) + 10) <> "" Then
                        gyou2(C + 650, 125 * i + A + 50 - 100 + 50, "=" + monstkota(fontnum(i) + 10), 35)
                    End If
                    If monstkota(fontnum(i) + 20) <> "" Then
                        gyou2(C + 650, 125 * i + A + 100 - 100 + 50, "=" + monstkota(fontnum(i) + 20), 35)
                    End If
                Else
                    '問題
                    gyou2(0, 125 * i + 125 + A - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " + mondai(fontnum(i)), 35)
                    '解答
                    If monstkota(fontnum(i)) <> "" Then
                        gyou2(C, 125 * i + 125 + A - 100 + 50, "=" + monstkota(fontnum(i)), 35)
                    End If
                    If monstkota(fontnum(i) + 10) <> "" Then
                        gyou2(C, 125 * i + 125 + A + 50 - 100 + 50, "=" + monstkota(fontnum(i) + 10), 35)
                    End If
                    If monstkota(fontnum(i) + 20) <> "" Then
                        gyou2(C, 125 * i + 125 + A + 100 - 100 + 50, "=" + monstkota(fontnum(i) + 20), 35)
                    End If
                End If
            Next
        End If

        '2行の選択肢で改行あり
        A = 0
        ' moniti(10) = 3 lengthens the line under each three-part problem by 30 px.
        If moniti(10) = 3 Then
            k = 30 '10文字程度増やす
        Else
            k = 0
        End If


        Dim moji1, moji2, moji3, st As String
        Dim i3 As Integer

        ' Type 4: each problem string holds three parts separated by backslashes, and each part is
        ' drawn at su = 15.
        If moniti(1) = 4 Then

            gyou2(0, 90, mondai(0), 20)

            '普通の問題
            For i = 1 To 6

                moji1 = ""
                moji2 = ""
                moji3 = ""

                st = mondai(fontnum(i))
                ' Example: "a\b\c" gives moji1 "a", moji2 "b" and moji3 "c". Anything after the
                ' second backslash, further backslashes included, goes into moji3. With fewer than
                ' two backslashes, IndexOf returns -1 and Substring throws.
                i3 = st.IndexOf("\")
                moji1 = st.Substring(0, i3)
                st = st.Substring(i3 + 1)
                i3 = st.IndexOf("\")
                moji2 = st.Substring(0, i3)
                moji3 = st.Substring(i3 + 1)


                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + A - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(650 + 100, 125 * i + A - 100 + 30, moji2, 15)
                    gyou2(650 + 100 + 40, 125 * i + A - 100, moji1, 15)
                    gyou2(650 + 100 + 40, 125 * i + A - 100 + 30, moji3, 15)
                    g.DrawLine(pen1b, 650 + 100, 125 * i + A - 100 + 60 + 12, 650 + 100 + 180 + k, 125 * i + A - 100 + 60 + 12)
                Else
                    gyou2(0, 125 * i + 125 + A - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(0 + 100, 125 * i + 125 - 100 + A + 30, moji2, 15)
                    gyou2(0 + 100 + 40, 125 * i + 125 - 100 + A, moji1, 15)
                    gyou2(0 + 100 + 40, 125 * i + 125 - 100 + A + 30, moji3, 15)
                    g.DrawLine(pen1b, 100, 125 * i + 125 - 100 + 60 + 12, 100 + 180 + k, 125 * i + 125 - 100 + 60 + 12)
                End If
            Next

        End If


        '2行の選択肢で改行あり
        C = 0
        ' Answer sheet for type 4: the same layout at A = 1040, with C back at 0.
        A = 1040
        If moniti(1) = 4 Then

            gyou2(0, 90 + A, mondai(0), 20)

            For i = 1 To 6

                moji1 = ""
                moji2 = ""
                moji3 = ""

                st = mondai(fontnum(i))
                i3 = st.IndexOf("\")
                moji1 = st.Substring(0, i3)
                st = st.Substring(i3 + 1)
                i3 = st.IndexOf("\")
                moji2 = st.Substring(0, i3)
                moji3 = st.Substring(i3 + 1)


                If i Mod 2 = 0 Then
                    '問題
                    gyou2(650 + C, 125 * i + A - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(650 + C + 100, 125 * i + A - 100 + 30, moji2, 15)
                    gyou2(650 + C + 100 + 40, 125 * i + A - 100, moji1, 15)
                    gyou2(650 + C + 100 + 40, 125 * i + A - 100 + 30, moji3, 15)
                    g.DrawLine(pen1b, 650 + C + 100, 125 * i + A - 100 + 60 + 12, 650 + C + 100 + 180 + k, 125 * i + A - 100 + 60 + 12)
                    '解答
                    gyou2(650 + C + 100 + 40, 125 * i + A - 100 + 90 - 30, monkotas(fontnum(i)), 15)
                Else
                    '問題
                    gyou2(0 + C, 125 * i + 125 + A - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(100 + C, 125 * i + 125 - 100 + A + 30, moji2, 15)
                    gyou2(100 + C + 40, 125 * i + 125 - 100 + A, moji1, 15)
                    gyou2(100 + C + 40, 125 * i + 125 - 100 + A + 30, moji3, 15)
                    g.DrawLine(pen1b, 100 + C, 125 * i + A + 125 - 100 + 60 + 12, 100 + C + 180 + k, 125 * i + A + 125 - 100 + 60 + 12)
                    '解答
                    gyou2(100 + C + 40, 125 * i + A + 125 - 100 + 90 - 30, monkotas(fontnum(i)), 15)

                End If
            Next
        End If


        ' Hands the sheet bitmap itself to the picture box; printing and the clipboard copy read
        ' it back from PictureBox1.Image.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks before copying the displayed sheet to the clipboard.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim ret As DialogResult = MessageBox.Show(
    "クリックボードにコピーしますか？",
    "",
    MessageBoxButtons.YesNo,
    MessageBoxIcon.Asterisk)


        If ret = System.Windows.Forms.DialogResult.Yes Then
            With PictureBox1
                If Not (.Image Is Nothing) Then
                    ' Passing True to SetDataObject keeps the image on the clipboard after this
                    ' program exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
