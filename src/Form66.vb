' Builds a printable worksheet image on img: the top half holds six problems and the bottom half,
' 1040 px lower, repeats them with their answers. Problem text, answers and layout settings come
' from Form61 when the form loads. Problem strings carry one-character markup codes, and gyou2
' reads them to draw superscripts, tall brackets, roots, fractions and plain characters. It
' advances its own pixel cursor and wraps lines as it goes. Load must choose fonttype1 to
' fonttype4 before any gyou2 call, because the renderers read them. The finished bitmap goes into
' PictureBox1, which the print handler scales onto a page and the click handler copies to the
' clipboard.
Imports System.Drawing.Printing
Public Class Form66
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)  '画用紙
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' The sheet that gyou2 and gkakko draw on through g. Its 1310x1940 size sets the proportions
    ''' that pd_PrintPage keeps, and Load hands it to PictureBox1.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' A narrower 300x600 surface, drawn on through g3 by gyou23 and kakko. Load draws nothing on
    ''' it and never displays it.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Load copies one of two sets of these fonts into fonttype1 to fonttype4, depending on
    ''' Form61's bold option. The remaining fonts are used directly by the renderers, such as fnti
    ''' for $ text and fnt for root signs.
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

    ''' <summary>
    ''' Only pen1b is used in the shown drawing. It draws every fraction bar, root overline, arc and
    ''' answer rule.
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
    ''' Filled from Form61 in Load, copying indexes 0 to 100 only. moniti(1) picks the layout (1 or
    ''' 4) and moniti(10) = 3 lengthens the answer rules. mondai holds the problem texts, monstkota
    ''' holds up to three answer lines per problem (at offsets 0, +10 and +20), and monkotas holds
    ''' single answers.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Assigned only in Load. 1 is the main text font, 2 the small font for superscripts, 3 the
    ''' italic Latin font for lowercase letters and 4 the title font.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Returns the Shift_JIS byte count. The renderers compare it with Len to tell half-width from
    ''' full-width characters: "a" gives 1 byte for 1 character, so it is half-width, while a kana
    ''' gives 2 bytes for 1 character, so it is full-width.
    ''' </summary>
    Public Shared Function LenB(stTarget As String) As Integer
        Dim utfEnc As System.Text.Encoding
        utfEnc = System.Text.Encoding.GetEncoding("Shift_JIS")
        LenB = utfEnc.GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is longer.
    ''' sRight("abcdef", 2) gives "ef" and sRight("abc", 5) gives "abc". A negative iLength makes
    ''' Substring start past the end and throw.
    ''' </summary>
    Public Shared Function sRight(stTarget As String, iLength As Integer) As String
        If iLength > stTarget.Length Then Return stTarget
        Return stTarget.Substring(stTarget.Length - iLength)
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is longer.
    ''' sLeft("abcdef", 2) gives "ab". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(stTarget As String, iLength As Integer) As String
        If iLength > stTarget.Length Then Return stTarget
        Return stTarget.Substring(0, iLength)
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The document is created fresh on each click. Its PrintPage handler draws whatever
        ' PictureBox1 shows at print time.
        Dim pd As New PrintDocument()

        AddHandler pd.PrintPage, New System.Drawing.Printing.PrintPageEventHandler(AddressOf pd_PrintPage)

        Dim prdlg As New PrintDialog()
        prdlg.Document = pd
        Dim psdlg As New PageSetupDialog()
        psdlg.Document = pd
        ' Margins are in hundredths of an inch, so 150 gives 1.5 inches on every side.
        ' pd_PrintPage reads them back through e.MarginBounds.
        psdlg.PageSettings.Margins.Top = 150
        psdlg.PageSettings.Margins.Bottom = 150
        psdlg.PageSettings.Margins.Right = 150
        psdlg.PageSettings.Margins.Left = 150
        ' Printing starts only if both the printer dialog and the page setup dialog return OK.
        ' Cancelling either one prints nothing.
        If prdlg.ShowDialog() = DialogResult.OK Then
            If psdlg.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        End If

    End Sub

    ''' <summary>
    ''' The whole sheet is scaled to fit the margin rectangle on one page, keeping its 1310:1940
    ''' proportions.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As PrintPageEventArgs)
        '印刷する範囲を取得する（印刷するマージン内の範囲）
        Dim rect As Rectangle = e.MarginBounds
        ' PictureBox1.Image must already be set, which Load does, or reading its Width fails.
        Dim pimg As Image = PictureBox1.Image
        ' Takes the smaller of the two ratios so that neither side overflows. For a 550x800 margin
        ' box: 550/1310 is about 0.420 and 800/1940 is about 0.412, so the scale is 0.412 and the
        ' image prints at 540x800, anchored at the top-left margin corner.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        '描画する
        e.Graphics.DrawImage(PictureBox1.Image, rect)

        '印刷するページがまだある場合 はTrueにする
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' The local g shadows the sheet's field g here, so the brace lands on g3 (img3). The "{" glyph
    ''' is drawn into a 30x60 white tile and then stretched to 30 wide by bai tall, offset 10 px
    ''' left and 13 px up from (xx, yy). The opaque tile whites out whatever lies under that box.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)  '中括弧
        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)

        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Works like kakko, but the scratch Graphics is named kg, so g here is the field and the brace
    ''' goes onto the main sheet img. bai is the stretched height in pixels.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)  '$
        Dim img As New Bitmap(30, 60)
        Dim kg As Graphics = Graphics.FromImage(img)

        kg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        kg.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img, xx - 10, yy - 13, 30, bai)
        kg.Dispose()
        img.Dispose()
    End Sub

#Region "改行処理"
    ''' <summary>
    ''' Draws markup text st onto img starting at (xx, yy) and wraps it by su. The loop runs once
    ''' per character of the original string. Each pass looks at the first character of st, draws it
    ''' or the token it opens, moves the cursor xxxx and the width count Line, and then removes one
    ''' character. Tokens longer than one character remove their body early and pad st with spaces,
    ''' so that st never runs out before the fixed pass count is used up.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)  '改行出力
        Dim iyy, madd, gyoukan As Integer
        Dim fus1, fus2 As String
        Dim zz As Integer
        Dim s2 As String

        ' A 50x100 scratch tile for bracket glyphs. Each bracket branch clears it to white, draws
        ' one glyph and stretches it onto the sheet at double height.
        Dim kimg As New Bitmap(50, 100)
        Dim kg As Graphics = Graphics.FromImage(kimg)
        ' When True, plain characters in a stacked denominator sit 4 px lower (yy - 8 instead of
        ' yy - 12). Þ sets it and Ý clears it. The denominator root codes also set it, and it
        ' stays on for the rest of the call until a Ý appears.
        Dim fus As Boolean = False
        ' Vertical step in pixels between wrapped lines.
        gyoukan = 40

        ' All glyph positions are relative to this shifted baseline. Raised superscripts and
        ' fraction numerators use yy - 12, which is the caller's own yy. Denominators sit at yy +
        ' 11 and fraction bars at yy + 13.
        yy = 12 + yy
        Dim Line As Integer = 0
        Dim xxxx As Integer = 0
        ' The pass count is fixed here from the original length. Later padding and early removals
        ' change st, but they do not change how many passes run.
        madd = st.Length

        For i As Integer = 1 To madd  '文字数分繰り返し
            If Strings.Left(st, 1) = "Þ" Then
                fus = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                fus = False

            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then  '印刷文字
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + xxxx, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xxxx = xxxx + 22
                Else
                    xxxx = xxxx + 15
                End If
                Line = Line + 1

            ElseIf Strings.Left(st, 1) = "$" Then  'ipの出力
                ' For "$ab$cd", the first Remove gives "ab$cd" plus 3 spaces and IndexOf finds the
                ' closing $ at 2, so fus1 = "ab". The next Remove leaves "$cd" plus 3 spaces plus
                ' 4 more, and the shared Remove at the end of the pass drops the closing $. The
                ' closing marker must be present: without it IndexOf gives -1 and Left rejects the
                ' negative length.
                st = st.Remove(0, 1) + "   "
                iyy = st.IndexOf("$")
                fus1 = Strings.Left(st, iyy)

                s2 = ""
                For a As Integer = 1 To fus1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, iyy) + s2
                g.DrawString(fus1, fnti, Brushes.Black, xx + xxxx + 3, yy)
                xxxx = xxxx + (fus1.Length * 32)
                Line = Line + (fus1.Length * 1)

            ElseIf Strings.Left(st, 1) = "Ò" Then  '２乗
                ' Ò and Ó give a superscript 2 or 3, raised 12 px in the small font, with a 12 px
                ' advance. The ~ and ¡ branches below draw 3 and 4 at baseline height instead.
                g.DrawString("2", fonttype2, Brushes.Black, xx + xxxx + 3, yy - 12)
                xxxx = xxxx + 12
                Line = Line + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then  '3乗
                g.DrawString("3", fonttype2, Brushes.Black, xx + xxxx + 3, yy - 12)
                xxxx = xxxx + 12
                Line = Line + 1

            ElseIf Strings.Left(st, 1) = "~" Then  '3乗
                g.DrawString("3", fonttype2, Brushes.Black, xx + xxxx + 3, yy)
                xxxx = xxxx + 12
                Line = Line + 1
            ElseIf Strings.Left(st, 1) = "¡" Then  '4乗
                g.DrawString("4", fonttype2, Brushes.Black, xx + xxxx + 3, yy)
                xxxx = xxxx + 12
                Line = Line + 1

            ElseIf Strings.Left(st, 1) = "Í" Then  '（
                ' The glyph is drawn at x -7 inside the tile and then stretched to 50x200, which
                ' doubles its height so it spans a stacked fraction. The white box covers anything
                ' drawn earlier in that area. Text after the bracket is drawn on top, because the
                ' cursor moves on only 11 px.
                kg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                kg.DrawString("(", fonttype1, Brushes.Black, 0 - 7, 0 + 0)
                g.DrawImage(kimg, xx + xxxx + 5, yy - 12, 50, 200)
                xxxx = xxxx + 11
                Line = Line + 1

            ElseIf Strings.Left(st, 1) = "Ì" Then  '）
                kg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                kg.DrawString(")", fonttype1, Brushes.Black, 0 - 4, 0 + 0)
                g.DrawImage(kimg, xx + xxxx + 3, yy - 12, 50, 200)
                ' A closing bracket moves the cursor 12 px, compared with 11 for an opening one.
                xxxx = xxxx + 14 - 5 + 3
                Line = Line + 1

            ElseIf Strings.Left(st, 1) = "Ú" Then  '｛
                kg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                kg.DrawString("{", fonttype1, Brushes.Black, 0 - 7, 0 + 0)
                g.DrawImage(kimg, xx + xxxx + 5, yy - 12, 50, 200)
                xxxx = xxxx + 11
                Line = Line + 1

            ElseIf Strings.Left(st, 1) = "Ù" Then  '｝
                kg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                kg.DrawString("}", fonttype1, Brushes.Black, 0 - 4, 0 + 0)
                g.DrawImage(kimg, xx + xxxx + 3, yy - 12, 50, 200)
                xxxx = xxxx + 14 - 5 + 3
                Line = Line + 1

            ElseIf Strings.Left(st, 1) = "&" Then  '&
                ' Opens a &...& square root. The body is cut out and padded with spaces in the
                ' same way as the $ run. The body is then drawn one character at a time after a √
                ' sign.
                st = st.Remove(0, 1) + "   "
                iyy = st.IndexOf("&")
                fus1 = Strings.Left(st, iyy)

                s2 = ""
                For a As Integer = 1 To fus1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, iyy) + s2
                g.DrawString("√", fnt, Brushes.Black, xx + xxxx + 3, yy)
                xxxx = xxxx + 19
                Line = Line + 1
                Dim str1 As String = fus1
                ' Widths inside the root: lowercase letters take 18 px in the italic font, ^ takes
                ' a 10 px small 2, characters from ' through 9 take 15 px, and anything else takes
                ' 23 px.
                For a As Integer = 1 To fus1.Length
                    If Strings.Left(str1, 1) >= "a" And Strings.Left(str1, i) < "{" Then  '印刷文字
                        g.DrawString(Strings.Left(str1, 1), fonttype3, Brushes.Black, xx + xxxx, yy - 6 + 3)
                        If Strings.Left(str1, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            xxxx = xxxx + 18
                        Else
                            xxxx = xxxx + 18
                        End If
                        Line = Line + 1

                    ElseIf Strings.Left(str1, 1) = "^" Then  '２乗
                        g.DrawString("2", fntt, Brushes.Black, xx + xxxx, yy)
                        xxxx = xxxx + 10
                        Line = Line + 1

                    ElseIf Strings.Left(str1, 1) >= "'" And Strings.Left(str1, 1) < ":" Then  '印刷文字英数
                        g.DrawString(Strings.Left(str1, 1), fonttype1, Brushes.Black, xx + xxxx, yy - 6 + 7)
                        xxxx = xxxx + 15
                        Line = Line + 1
                    Else
                        g.DrawString(Strings.Left(str1, 1), fonttype1, Brushes.Black, xx + xxxx, yy - 6 + 7)
                        xxxx = xxxx + 23
                        Line = Line + 1
                    End If
                    str1 = str1.Remove(0, 1)
                Next

                ' The overline length assumes 16 px per body character, whatever the real advances
                ' were. For "&2&" starting at x0: the √ moves the cursor to x0+19 and the digit to
                ' x0+34, so the line runs from x0+28 to x0+39, 1 px below yy.
                g.DrawLine(pen1b, xx + xxxx - (fus1.Length * 16) + 10, yy + 1, xx + xxxx + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then  '表示文字（・割り付け） ***未定（／置き換え） ****2桁（アンダーライン（　アンダーラインの上　）（　アンダーライン　）
                st = st.Remove(0, 1) + "   "
                iyy = st.IndexOf("@")
                fus1 = Strings.Left(st, iyy)

                s2 = ""
                For a As Integer = 1 To fus1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, iyy) + s2
                g.DrawString(fus1, fonttype1, Brushes.Black, xx + xxxx + 3, yy)
                xxxx = xxxx + (fus1.Length * 16)
                Line = Line + (fus1.Length * 1)
            ElseIf Strings.Left(st, 1) = "¢" Then  '©アンダーライン
                ' Opens a ¢...¢ run. The body is drawn like the @ run, with an arc above it.
                st = st.Remove(0, 1) + "   "
                iyy = st.IndexOf("¢")
                fus1 = Strings.Left(st, iyy)

                s2 = ""
                For a As Integer = 1 To fus1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, iyy) + s2
                g.DrawString(fus1, fonttype1, Brushes.Black, xx + xxxx + 3, yy)
                If fus1.Length = 2 Then
                    ' Angles 185 through 355 cover the upper half of the ellipse, so the arc
                    ' arches over the text. A two-character body gets a 24 px arc, and any other
                    ' length gets 36 px.
                    g.DrawArc(pen1b, xx + xxxx + 8, yy - 2, 24, 10, 185, 170)  'ルート
                Else
                    g.DrawArc(pen1b, xx + xxxx + 8, yy - 2, 36, 10, 185, 170)  'ルート
                End If
                xxxx = xxxx + (fus1.Length * 16)
                Line = Line + (fus1.Length * 1)

            ElseIf Strings.Left(st, 1) = "Æ" Then  '±
                ' Builds ± by stacking a + and a - that are 10 px apart.
                g.DrawString("+", fonttype1, Brushes.Black, xx + xxxx + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + xxxx + 3, yy + 8)
                xxxx = xxxx + 17
                Line = Line + 1

            ElseIf Strings.Left(st, 1) = "^" Then  '２乗 注
                ' The ^ code draws a 2 at baseline height, not raised like Ò.
                g.DrawString("2", fonttype2, Brushes.Black, xx + xxxx + 3, yy)
                xxxx = xxxx + 12
                Line = Line + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then  '２乗
                g.DrawString("2", fonttype2, Brushes.Black, xx + xxxx + 3, yy - 12)
                xxxx = xxxx + 12
                Line = Line + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then  '3乗
                g.DrawString("3", fonttype2, Brushes.Black, xx + xxxx + 3, yy - 12)
                xxxx = xxxx + 12
                Line = Line + 1

            ElseIf Strings.Left(st, 1) = "#" Then  '分数
                ' Opens a #numerator/denominator# fraction. For "#3/4#", fus1 = "3" and fus2 =
                ' "4". The body must contain a / and a closing #, or IndexOf gives -1 and Left
                ' fails. The long space padding stands in for the characters removed here.
                st = st.Remove(0, 1) + "  "
                iyy = st.IndexOf("/")
                fus1 = Strings.Left(st, iyy)
                st = st.Remove(0, iyy + 1) + "                   　  "
                iyy = st.IndexOf("#")
                fus2 = Strings.Left(st, iyy)
                st = st.Remove(0, iyy) + "                    　 "

                xxxx = xxxx + 2
                ' A numerator of "0" is drawn as a single 0 with no bar.
                If fus1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + xxxx, yy)

                    xxxx = xxxx + 15
                    Line = Line + 1

                ElseIf fus2 = "1" Then
                    g.DrawString(fus1, fonttype1, Brushes.Black, xx + xxxx, yy)
                    xxxx = xxxx + (fus1.Length * 15)
                    Line = Line + (fus1.ToString.Length)

                ElseIf fus1.ToString.Length < fus2.ToString.Length Then
                    ' When the numerator is shorter, it is centred over the denominator by 7 px,
                    ' roughly half a character, per character of difference. For "#1/12#" that
                    ' gives madd = 7.
                    madd = (fus2.ToString.Length - fus1.ToString.Length) * 7
                    Dim w, ruo, naga, rw, rl As Integer
                    Dim yy2, im, m As Integer

                    w = xx + xxxx + 5
                    ruo = 0
                    naga = 0
                    m = 0
                    im = 0
                    yy2 = 0
                    ' w is an absolute x position that starts just right of the cursor. A √ saves
                    ' where its overline starts (rw) and how many characters follow from the first
                    ' √ (rl), and it sets m = 6 so that later + or - signs are tracked in im.
                    For ii As Integer = 0 To fus1.Length - 1
                        If fus1.Substring(ii, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, w + madd, yy - 12)
                            ruo = w + 15 + 5
                            w = w + 15 + 2
                            m = 6
                            yy2 = 2
                            rw = w
                            rl = fus1.Length - fus1.IndexOf("√")

                        ElseIf fus1.Substring(ii, 1) = "Æ" Then '±
                            g.DrawString("+", fonttype1, Brushes.Black, w + madd, yy - 12 - 2)
                            g.DrawString("-", fonttype1, Brushes.Black, w + madd, yy - 12 + 8)
                            w = w + 14
                        ElseIf fus1.Substring(ii, 1) = "^" Then '^２乗
                            g.DrawString("2", fonttype2, Brushes.Black, w + madd + 4, yy - 12)
                            w = w + 10
                        ElseIf fus1.Substring(ii, 1) = "~" Then '^３乗
                            g.DrawString("3", fonttype2, Brushes.Black, w + madd + 4, yy - 12)
                            w = w + 10
                        ElseIf fus1.Substring(ii, 1) >= "a" And fus1.Substring(ii, 1) <= "z" Then  '印刷文字（英数）
                            g.DrawString(fus1.Substring(ii, 1), fonttype3, Brushes.Black, w + madd, yy - 12 - 5 + 2)
                            w = w + 14
                        Else
                            g.DrawString(fus1.Substring(ii, 1), fonttype1, Brushes.Black, w + madd, yy - 12)
                            w = w + 14
                        End If
                        If m = 6 Then
                            If fus1.Substring(ii, 1) = "+" Or fus1.Substring(ii, 1) = "-" Then
                                im = w + 5 - 14
                            End If
                        End If
                    Next
                    ' In this branch the overline runs 15 px per character from the root to the
                    ' numerator's end, less 7. It is drawn whenever the numerator holds a root.
                    If fus1.IndexOf("√") >= 0 Then
                        ' For "#√2/a+b#": madd = 7 and rl = 2, so the overline runs from rw+7 to
                        ' rw+30.
                        g.DrawLine(pen1b, rw + madd, yy - 12 + 1, rw + madd + (15 * rl) - 7, yy - 12 + 1)
                    End If
                    ' Denominator characters sit on a fixed 15 px grid starting at cursor + 5. ß
                    ' and á draw a √ followed by an overline of 10 or 25 px, and they switch fus
                    ' on for the characters after them.
                    For ii As Integer = 0 To fus2.Length - 1
                        If fus2.Substring(ii, 1) >= "a" And fus2.Substring(ii, 1) <= "z" Then  '印刷文字（英数）
                            g.DrawString(fus2.Substring(ii, 1), fonttype3, Brushes.Black, xx + xxxx + 5 + (15 * ii), 23 + yy - 12 - 5 + 2)
                        ElseIf fus2.Substring(ii, 1) = "^" Then '２乗
                            g.DrawString("2", fonttype2, Brushes.Black, xx + xxxx + 5 + 5 + (15 * ii), 23 + yy - 12 + 2)
                        ElseIf fus2.Substring(ii, 1) = "~" Then '３乗
                            g.DrawString("3", fonttype2, Brushes.Black, xx + xxxx + 5 + 5 + (15 * ii), 23 + yy - 12 + 2)
                        ElseIf fus2.Substring(ii, 1) = "ß" Then  '√
                            g.DrawString("√", fonttype1, Brushes.Black, xx + xxxx + 5 + (15 * ii), 23 + yy - 8)
                            fus = True
                            g.DrawLine(pen1b, xx + xxxx + 15 + (15 * (ii + 1)), 25 + yy - 9, xx + xxxx + 15 + (15 * (ii + 1)) + 10, 25 + yy - 9)
                        ElseIf fus2.Substring(ii, 1) = "á" Then  '√
                            g.DrawString("√", fonttype1, Brushes.Black, xx + xxxx + 5 + (15 * ii), 23 + yy - 8)
                            fus = True
                            g.DrawLine(pen1b, xx + xxxx + 15 + (15 * (ii + 1)), 25 + yy - 9, xx + xxxx + 15 + (15 * (ii + 1)) + 25, 25 + yy - 9)

                        ElseIf fus = False Then
                            g.DrawString(fus2.Substring(ii, 1), fonttype1, Brushes.Black, xx + xxxx + 5 + (15 * ii), 23 + yy - 12)
                        Else
                            g.DrawString(fus2.Substring(ii, 1), fonttype1, Brushes.Black, xx + xxxx + 5 + (15 * ii), 23 + yy - 8)
                        End If
                    Next

                    ' The bar length comes from the denominator: 13 px per character plus 5. For
                    ' "#1/12#", iyy = 31, the bar spans cursor+5 to cursor+44, and the cursor then
                    ' moves 43 px.
                    iyy = fus2.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + xxxx + 5, 25 + yy - 12, xx + xxxx + iyy + 13, 25 + yy - 12)
                    xxxx = xxxx + iyy + 7 + 5
                    Line = Line + fus2.ToString.Length + 1

                Else
                    ' Used when the numerator is as long as or longer than the denominator. The
                    ' numerator is drawn unshifted, and the denominator moves right by madd plus
                    ' yy2 (2 when the numerator holds a root).
                    madd = (fus1.ToString.Length - fus2.ToString.Length) * 7
                    Dim w, ruo, naga As Integer
                    Dim yy2, im, m As Integer

                    w = xx + xxxx + 5
                    ruo = 0
                    naga = 0
                    m = 0
                    im = 0
                    yy2 = 0
                    For ii As Integer = 0 To fus1.Length - 1
                        If fus1.Substring(ii, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, w, yy - 12)
                            ruo = w + 15 + 5
                            w = w + 15 + 2
                            m = 6
                            yy2 = 2

                        ElseIf fus1.Substring(ii, 1) = "Æ" Then '±
                            g.DrawString("+", fonttype1, Brushes.Black, w, yy - 12 - 2)
                            g.DrawString("-", fonttype1, Brushes.Black, w, yy - 12 + 8)
                            w = w + 14
                        ElseIf fus1.Substring(ii, 1) = "^" Then '２乗
                            g.DrawString("2", fonttype2, Brushes.Black, w + 4, yy - 12)
                            w = w + 10
                        ElseIf fus1.Substring(ii, 1) = "~" Then '３乗
                            g.DrawString("3", fonttype2, Brushes.Black, w + 4, yy - 12)
                            w = w + 10
                        ElseIf fus1.Substring(ii, 1) >= "a" And fus1.Substring(ii, 1) <= "z" Then  '印刷文字（英数）
                            g.DrawString(fus1.Substring(ii, 1), fonttype3, Brushes.Black, w, yy - 12 - 5)
                            w = w + 14
                        Else
                            g.DrawString(fus1.Substring(ii, 1), fonttype1, Brushes.Black, w, yy - 12)
                            w = w + 14
                        End If
                        ' After a root, a later + or - sets im to 9 px left of the cursor that
                        ' follows it, so the overline can stop before that sign.
                        If m = 6 Then
                            If fus1.Substring(ii, 1) = "+" Or fus1.Substring(ii, 1) = "-" Then
                                im = w + 5 - 14
                            End If
                        End If
                    Next
                    ' Traced for "#√2+1/3#": madd = 21. The √ sets ruo = w0+20, the + leaves im =
                    ' w0+36, and naga = w0+64. Because im is above 0 and below naga, the overline
                    ' runs from w0+20 to w0+36, covering only the 2.
                    If m = 6 Then
                        naga = w + 5
                        If naga > im And im > 0 Then
                            g.DrawLine(pen1b, ruo, yy - 12 + 1, im, yy - 12 + 1)
                        Else
                            g.DrawLine(pen1b, ruo, yy - 12 + 1, naga, yy - 12 + 1)
                        End If
                    End If

                    For ii As Integer = 0 To fus2.Length - 1
                        If fus2.Substring(ii, 1) >= "a" And fus2.Substring(ii, 1) <= "z" Then  '印刷文字（英数）
                            g.DrawString(fus2.Substring(ii, 1), fonttype3, Brushes.Black, xx + xxxx + 5 + madd + yy2 + (15 * ii), 23 + yy - 12 - 5 + 2)
                        ElseIf fus2.Substring(ii, 1) = "^" Then '２乗
                            g.DrawString("2", fonttype2, Brushes.Black, xx + xxxx + 5 + madd + yy2 + (15 * ii), 23 + yy - 12 + 2)
                        ElseIf fus2.Substring(ii, 1) = "~" Then '３乗
                            g.DrawString("3", fonttype2, Brushes.Black, xx + xxxx + 5 + madd + yy2 + (15 * ii), 23 + yy - 12 + 2)
                        ElseIf fus2.Substring(ii, 1) = "ß" Then  '√
                            g.DrawString("√", fonttype1, Brushes.Black, xx + xxxx + 5 + madd + yy2 + (15 * ii), 23 + yy - 8)
                            fus = True
                            g.DrawLine(pen1b, xx + xxxx + 15 + madd + yy2 + (15 * (ii + 1)), 25 + yy - 9, xx + xxxx + 15 + madd + yy2 + (15 * (ii + 1)) + 10, 25 + yy - 9)
                        ElseIf fus2.Substring(ii, 1) = "á" Then  '√
                            g.DrawString("√", fonttype1, Brushes.Black, xx + xxxx + 5 + madd + yy2 + (15 * ii), 23 + yy - 8)
                            fus = True
                            g.DrawLine(pen1b, xx + xxxx + 15 + madd + yy2 + (15 * (ii + 1)), 25 + yy - 9, xx + xxxx + 15 + madd + yy2 + (15 * (ii + 1)) + 25, 25 + yy - 9)

                        ElseIf fus = False Then
                            g.DrawString(fus2.Substring(ii, 1), fonttype1, Brushes.Black, xx + xxxx + 5 + madd + yy2 + (15 * ii), 23 + yy - 12)
                        Else
                            g.DrawString(fus2.Substring(ii, 1), fonttype1, Brushes.Black, xx + xxxx + 5 + madd + yy2 + (15 * ii), 23 + yy - 8)
                        End If
                    Next
                    ' The bar is 14 px per numerator character plus 5, with 6 px more when m = 6.
                    ' For "#√2+1/3#", it spans cursor+5 to cursor+74 and the cursor moves 74 px.
                    iyy = fus1.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + xxxx + 5, 25 + yy - 12, xx + xxxx + iyy + 7 + m, 25 + yy - 12)
                    xxxx = xxxx + iyy + 7 + 5 + m - 5
                    Line = Line + fus1.ToString.Length + 1
                End If
            Else
                ' Any other character is drawn in the main font. Its width comes from its
                ' Shift_JIS byte count: one byte moves 14 px and adds 1 to Line, and two bytes
                ' move 28 px and add 2.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + xxxx, yy)
                If Len(Strings.Left(st, 1)) = LenB(Strings.Left(st, 1)) Then
                    xxxx = xxxx + 14  '半角
                    Line = Line + 1
                Else
                    ' ° goes down the multi-byte path but moves the cursor only 12 px. It still
                    ' adds 2 to Line.
                    If Strings.Left(st, 1) = "°" Then
                        xxxx = xxxx + 12  '半角
                    Else
                        xxxx = xxxx + 28  '全角
                    End If
                    Line = Line + 2
                End If

            End If
            ' su is a line width in half-width units. The line wraps when Line reaches 2*su, or
            ' when the cursor passes 27*su pixels. With su = 20, that is after 40 units or beyond
            ' 540 px.
            If Line >= su * 2 Or xxxx > 27 * su Then
                ' The current character still sits at position 1, so position 2 is the next one. A
                ' following period or comma is drawn at the end of this line instead of starting
                ' the next one. Appending a space and removing the current character, followed by
                ' the Remove at the end of the pass, uses up both characters while keeping the
                ' length.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xxxx, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                zz = xxxx
                Line = 0
                yy = yy + gyoukan
                xxxx = 0
            End If
            ' This is the single per-pass Remove that every branch depends on. Token branches
            ' leave their closing marker in front so that this call drops it.
            st = st.Remove(0, 1)
        Next
        ' Only the scratch tile is released. The shared g stays open for later calls.
        kg.Dispose()
        kimg.Dispose()


    End Sub
    ''' <summary>
    ''' The same text engine as gyou2, but it draws on img3 through g3. It supports a smaller set of
    ''' codes: there is no Þ/Ý flag, stacked denominators have no root codes, and root bodies use
    ''' the fixed fonts fntcc and fnt rather than the bold choice.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)  '改行出力
        Dim iyy, madd, gyoukan As Integer
        Dim fus1, fus2 As String
        Dim zz As Integer
        Dim s2 As String

        ' A scratch tile for the double-height brackets, cleared before each use.
        Dim kimg As New Bitmap(50, 100)
        Dim kg As Graphics = Graphics.FromImage(kimg)
        gyoukan = 40

        yy = 12 + yy
        Dim Line As Integer = 0
        Dim xxxx As Integer = 0
        madd = st.Length

        For i As Integer = 1 To madd  '文字数分繰り返し

            ' Lowercase letters are drawn in the italic Latin font. m and w move the cursor 22 px
            ' and every other letter 15 px.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then  '印刷文字
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + xxxx, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xxxx = xxxx + 22
                Else
                    xxxx = xxxx + 15
                End If
                Line = Line + 1

            ElseIf Strings.Left(st, 1) = "$" Then  'ipの出力
                ' Cuts out a $...$ run and pads st so the fixed pass count cannot empty it. The
                ' closing $ must exist.
                st = st.Remove(0, 1) + "   "
                iyy = st.IndexOf("$")
                fus1 = Strings.Left(st, iyy)

                s2 = ""
                For a As Integer = 1 To fus1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, iyy) + s2
                g3.DrawString(fus1, fnti, Brushes.Black, xx + xxxx + 3, yy)
                xxxx = xxxx + (fus1.Length * 32)
                Line = Line + (fus1.Length * 1)

            ElseIf Strings.Left(st, 1) = "Ò" Then  '２乗
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xxxx + 3, yy - 12)
                xxxx = xxxx + 12
                Line = Line + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then  '3乗
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xxxx + 3, yy - 12)
                xxxx = xxxx + 12
                Line = Line + 1

            ElseIf Strings.Left(st, 1) = "~" Then  '3乗
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xxxx + 3, yy)
                xxxx = xxxx + 12
                Line = Line + 1
            ElseIf Strings.Left(st, 1) = "¡" Then  '4乗
                g3.DrawString("4", fonttype2, Brushes.Black, xx + xxxx + 3, yy)
                xxxx = xxxx + 12
                Line = Line + 1

            ElseIf Strings.Left(st, 1) = "Í" Then  '（
                kg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                kg.DrawString("(", fonttype1, Brushes.Black, 0 - 7, 0 + 0)
                g3.DrawImage(kimg, xx + xxxx + 5, yy - 12, 50, 200)
                xxxx = xxxx + 11
                Line = Line + 1

            ElseIf Strings.Left(st, 1) = "Ì" Then  '）
                kg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                kg.DrawString(")", fonttype1, Brushes.Black, 0 - 4, 0 + 0)
                g3.DrawImage(kimg, xx + xxxx + 3, yy - 12, 50, 200)
                xxxx = xxxx + 14 - 5 + 3
                Line = Line + 1

            ElseIf Strings.Left(st, 1) = "Ú" Then  '｛
                kg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                kg.DrawString("{", fonttype1, Brushes.Black, 0 - 7, 0 + 0)
                g3.DrawImage(kimg, xx + xxxx + 5, yy - 12, 50, 200)
                xxxx = xxxx + 11
                Line = Line + 1

            ElseIf Strings.Left(st, 1) = "Ù" Then  '｝
                kg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                kg.DrawString("}", fonttype1, Brushes.Black, 0 - 4, 0 + 0)
                g3.DrawImage(kimg, xx + xxxx + 3, yy - 12, 50, 200)
                xxxx = xxxx + 14 - 5 + 3
                Line = Line + 1

            ElseIf Strings.Left(st, 1) = "&" Then  '&
                st = st.Remove(0, 1) + "   "
                iyy = st.IndexOf("&")
                fus1 = Strings.Left(st, iyy)

                s2 = ""
                For a As Integer = 1 To fus1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, iyy) + s2
                g3.DrawString("√", fnt, Brushes.Black, xx + xxxx + 3, yy)
                xxxx = xxxx + 19
                Line = Line + 1
                Dim str1 As String = fus1
                For a As Integer = 1 To fus1.Length
                    If Strings.Left(str1, 1) >= "a" And Strings.Left(str1, i) < "{" Then  '印刷文字
                        g3.DrawString(Strings.Left(str1, 1), fntcc, Brushes.Black, xx + xxxx, yy - 6 + 3)
                        If Strings.Left(str1, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            xxxx = xxxx + 18
                        Else
                            xxxx = xxxx + 18
                        End If
                        Line = Line + 1

                    ElseIf Strings.Left(str1, 1) = "^" Then  '２乗
                        g3.DrawString("2", fntt, Brushes.Black, xx + xxxx, yy)
                        xxxx = xxxx + 10
                        Line = Line + 1

                    ElseIf Strings.Left(str1, 1) >= "'" And Strings.Left(str1, 1) < ":" Then  '印刷文字英数
                        g3.DrawString(Strings.Left(str1, 1), fnt, Brushes.Black, xx + xxxx, yy - 6 + 7)
                        xxxx = xxxx + 15
                        Line = Line + 1
                    Else
                        g3.DrawString(Strings.Left(str1, 1), fnt, Brushes.Black, xx + xxxx, yy - 6 + 7)
                        xxxx = xxxx + 23
                        Line = Line + 1
                    End If
                    str1 = str1.Remove(0, 1)
                Next

                ' The overline starts from the cursor minus 16 px per body character, plus 10, and
                ' ends 5 px past the cursor.
                g3.DrawLine(pen1b, xx + xxxx - (fus1.Length * 16) + 10, yy + 1, xx + xxxx + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then  '表示文字（・割り付け） ***未定（／置き換え） ****2桁（アンダーライン（　アンダーラインの上　）（　アンダーライン　）
                st = st.Remove(0, 1) + "   "
                iyy = st.IndexOf("@")
                fus1 = Strings.Left(st, iyy)

                s2 = ""
                For a As Integer = 1 To fus1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, iyy) + s2
                g3.DrawString(fus1, fonttype1, Brushes.Black, xx + xxxx + 3, yy)
                xxxx = xxxx + (fus1.Length * 16)
                Line = Line + (fus1.Length * 1)
            ElseIf Strings.Left(st, 1) = "¢" Then  '©アンダーライン
                st = st.Remove(0, 1) + "   "
                iyy = st.IndexOf("¢")
                fus1 = Strings.Left(st, iyy)

                s2 = ""
                For a As Integer = 1 To fus1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, iyy) + s2
                g3.DrawString(fus1, fonttype1, Brushes.Black, xx + xxxx + 3, yy)
                If fus1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + xxxx + 8, yy - 2, 24, 10, 185, 170)  'ルート
                Else
                    g3.DrawArc(pen1b, xx + xxxx + 8, yy - 2, 36, 10, 185, 170)  'ルート
                End If
                xxxx = xxxx + (fus1.Length * 16)
                Line = Line + (fus1.Length * 1)

            ElseIf Strings.Left(st, 1) = "Æ" Then  '±
                g3.DrawString("+", fonttype1, Brushes.Black, xx + xxxx + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + xxxx + 3, yy + 8)
                xxxx = xxxx + 17
                Line = Line + 1

            ElseIf Strings.Left(st, 1) = "^" Then  '２乗 注
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xxxx + 3, yy)
                xxxx = xxxx + 12
                Line = Line + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then  '２乗 注
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xxxx + 3, yy - 12)
                xxxx = xxxx + 12
                Line = Line + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then  '3乗
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xxxx + 3, yy - 12)
                xxxx = xxxx + 12
                Line = Line + 1
            ElseIf Strings.Left(st, 1) = "#" Then  '分数
                st = st.Remove(0, 1) + "  "
                iyy = st.IndexOf("/")
                fus1 = Strings.Left(st, iyy)
                st = st.Remove(0, iyy + 1) + "                   　  "
                iyy = st.IndexOf("#")
                fus2 = Strings.Left(st, iyy)
                st = st.Remove(0, iyy) + "                    　 "

                xxxx = xxxx + 2
                If fus1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + xxxx, yy)

                    xxxx = xxxx + 15
                    Line = Line + 1

                ElseIf fus2 = "1" Then
                    g3.DrawString(fus1, fonttype1, Brushes.Black, xx + xxxx, yy)
                    xxxx = xxxx + (fus1.Length * 15)
                    Line = Line + (fus1.ToString.Length)

                ElseIf fus1.ToString.Length < fus2.ToString.Length Then
                    madd = (fus2.ToString.Length - fus1.ToString.Length) * 7
                    Dim w, ruo, naga, rw, rl As Integer
                    Dim yy2, im, m As Integer

                    w = xx + xxxx + 5
                    ruo = 0
                    naga = 0
                    m = 0
                    im = 0
                    yy2 = 0
                    For ii As Integer = 0 To fus1.Length - 1
                        If fus1.Substring(ii, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, w + madd, yy - 12)
                            ruo = w + 15 + 5
                            w = w + 15 + 2
                            m = 6
                            yy2 = 2
                            rw = w
                            rl = fus1.Length - fus1.IndexOf("√")

                        ElseIf fus1.Substring(ii, 1) = "Æ" Then '±
                            g3.DrawString("+", fonttype1, Brushes.Black, w + madd, yy - 12 - 2)
                            g3.DrawString("-", fonttype1, Brushes.Black, w + madd, yy - 12 + 8)
                            w = w + 14
                        ElseIf fus1.Substring(ii, 1) = "^" Then '^２乗
                            g3.DrawString("2", fonttype2, Brushes.Black, w + madd + 4, yy - 12)
                            w = w + 10
                        ElseIf fus1.Substring(ii, 1) >= "a" And fus1.Substring(ii, 1) <= "z" Then  '印刷文字（英数）
                            g3.DrawString(fus1.Substring(ii, 1), fonttype3, Brushes.Black, w + madd, yy - 12 - 5 + 2)
                            w = w + 14
                        Else
                            g3.DrawString(fus1.Substring(ii, 1), fonttype1, Brushes.Black, w + madd, yy - 12)
                            w = w + 14
                        End If
                        If m = 6 Then
                            If fus1.Substring(ii, 1) = "+" Or fus1.Substring(ii, 1) = "-" Then
                                im = w + 5 - 14
                            End If
                        End If
                    Next
                    ' The overline covers the characters from the first √ to the end of the
                    ' numerator, at 15 px each, less 7.
                    If fus1.IndexOf("√") >= 0 Then
                        g3.DrawLine(pen1b, rw + madd, yy - 12 + 1, rw + madd + (15 * rl) - 7, yy - 12 + 1)
                    End If

                    For ii As Integer = 0 To fus2.Length - 1
                        If fus2.Substring(ii, 1) >= "a" And fus2.Substring(ii, 1) <= "z" Then  '印刷文字（英数）
                            g3.DrawString(fus2.Substring(ii, 1), fonttype3, Brushes.Black, xx + xxxx + 5 + (15 * ii), 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(fus2.Substring(ii, 1), fonttype1, Brushes.Black, xx + xxxx + 5 + (15 * ii), 23 + yy - 12)
                        End If
                    Next

                    iyy = fus2.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + xxxx + 5, 25 + yy - 12, xx + xxxx + iyy + 13, 25 + yy - 12)
                    xxxx = xxxx + iyy + 7 + 5
                    Line = Line + fus2.ToString.Length + 1

                Else
                    ' The longer or equal numerator is drawn unshifted. Its root overline stops
                    ' before the first later + or -, if there is one.
                    madd = (fus1.ToString.Length - fus2.ToString.Length) * 7
                    Dim w, ruo, naga As Integer
                    Dim yy2, im, m As Integer

                    w = xx + xxxx + 5
                    ruo = 0
                    naga = 0
                    m = 0
                    im = 0
                    yy2 = 0
                    For ii As Integer = 0 To fus1.Length - 1
                        If fus1.Substring(ii, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, w, yy - 12)
                            ruo = w + 15 + 5
                            w = w + 15 + 2
                            m = 6
                            yy2 = 2

                        ElseIf fus1.Substring(ii, 1) = "Æ" Then '±
                            g3.DrawString("+", fonttype1, Brushes.Black, w, yy - 12 - 2)
                            g3.DrawString("-", fonttype1, Brushes.Black, w, yy - 12 + 8)
                            w = w + 14
                        ElseIf fus1.Substring(ii, 1) = "^" Then '２乗
                            g3.DrawString("2", fonttype2, Brushes.Black, w + 4, yy - 12)
                            w = w + 10
                        ElseIf fus1.Substring(ii, 1) >= "a" And fus1.Substring(ii, 1) <= "z" Then  '印刷文字（英数）
                            g3.DrawString(fus1.Substring(ii, 1), fonttype3, Brushes.Black, w, yy - 12 - 5 + 2)
                            w = w + 14
                        Else
                            g3.DrawString(fus1.Substring(ii, 1), fonttype1, Brushes.Black, w, yy - 12)
                            w = w + 14
                        End If
                        If m = 6 Then
                            If fus1.Substring(ii, 1) = "+" Or fus1.Substring(ii, 1) = "-" Then
                                im = w + 5 - 14
                            End If
                        End If
                    Next
                    If m = 6 Then
                        naga = w + 5
                        If naga > im And im > 0 Then
                            g3.DrawLine(pen1b, ruo, yy - 12 + 1, im, yy - 12 + 1)
                        Else
                            g3.DrawLine(pen1b, ruo, yy - 12 + 1, naga, yy - 12 + 1)
                        End If
                    End If

                    For ii As Integer = 0 To fus2.Length - 1
                        If fus2.Substring(ii, 1) >= "a" And fus2.Substring(ii, 1) <= "z" Then  '印刷文字（英数）
                            g3.DrawString(fus2.Substring(ii, 1), fonttype3, Brushes.Black, xx + xxxx + 5 + madd + yy2 + (15 * ii), 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(fus2.Substring(ii, 1), fonttype1, Brushes.Black, xx + xxxx + 5 + madd + yy2 + (15 * ii), 23 + yy - 12)
                        End If
                    Next
                    ' Bar length is 14 px per numerator character plus 5, plus 6 when a root is
                    ' present. The cursor moves the same amount.
                    iyy = fus1.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + xxxx + 5, 25 + yy - 12, xx + xxxx + iyy + 7 + m, 25 + yy - 12)
                    xxxx = xxxx + iyy + 7 + 5 + m - 5
                    Line = Line + fus1.ToString.Length + 1
                End If
            Else
                ' Width rule as in gyou2: Shift_JIS single-byte characters move 14 px and
                ' multi-byte characters 28 px, except ° at 12.
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + xxxx, yy)
                If Len(Strings.Left(st, 1)) = LenB(Strings.Left(st, 1)) Then
                    xxxx = xxxx + 14  '半角
                    Line = Line + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        xxxx = xxxx + 12  '半角
                    Else
                        xxxx = xxxx + 28  '全角
                    End If
                    Line = Line + 2
                End If

            End If
            ' Wraps at 2*su half-width units or 27*su pixels. A trailing period or comma is pulled
            ' onto the line it ends.
            If Line >= su * 2 Or xxxx > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xxxx, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                zz = xxxx
                Line = 0
                yy = yy + gyoukan
                xxxx = 0
            End If
            ' Every pass removes exactly one character here. Token branches leave their closing
            ' marker in front so that this call drops it.
            st = st.Remove(0, 1)
        Next
        kg.Dispose()
        kimg.Dispose()

    End Sub
#End Region

    ''' <summary>
    ''' Builds the whole sheet when the form opens. It picks fonts, copies data from Form61, draws
    ''' the question half at y 0 and the answer half at y 1040 in either layout 1 or layout 4, and
    ''' then shows the result.
    ''' </summary>
    Private Sub Form66_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim a, i, j, k, num, c, a0, a3, b2, b3, c2, d2, f As Integer
        Dim dd, e2 As String
        Dim biti(6) As Integer
        Dim temp As String
        Dim madd As Integer

        ' This must run before any gyou2 call, since every renderer branch draws with fonttype1 to
        ' fonttype3.
        If Form61.RadioButton1.Checked = True Then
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

        '-------------------  ' 追　　　   課 配列項目　問題内容（最初にタイトル）

        For i = 0 To 100
            ' Only indexes 0 to 100 are copied. Both local and Form61 arrays need at least 101
            ' entries.
            mondai(i) = Form61.mondai(i)
            moniti(i) = Form61.moniti(i)
            monstkota(i) = Form61.monstkota(i)
            monkotas(i) = Form61.monkotas(i)
        Next

        ' The text boxes are converted implicitly to integers, so each one must hold a whole
        ' number. They pick which mondai entries become problems 1 to 6. In layout 1, biti + 20 is
        ' also used as a monstkota index, so the value must stay at or below 80.
        biti(1) = Form61.TextBox3.Text
        biti(2) = Form61.TextBox4.Text
        biti(3) = Form61.TextBox5.Text
        biti(4) = Form61.TextBox6.Text
        biti(5) = Form61.TextBox7.Text
        biti(6) = Form61.TextBox8.Text

        ' Codes 2 and 22 are drawn with layout 1.
        If moniti(1) = 2 Or moniti(1) = 22 Then
            moniti(1) = 1
        End If

        ' Clears the shared sheet to white before anything is drawn.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' The title is "小テスト" plus TextBox1 when RadioButton40 is on, otherwise TextBox2 alone.
        If Form61.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form61.TextBox1.Text, fonttype4, Brushes.Black, 50 + 140, 0 + 10)
        Else
            g.DrawString(Form61.TextBox2.Text, fonttype4, Brushes.Black, 0 + 100, 0 + 10)
        End If

        ' Optional name box in the top-right corner: a 550x60 frame at x 740 with the label inside
        ' it.
        If Form61.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 0 + 800, 0 + 50)
            g.DrawRectangle(pen1b, 0 + 740, 0 + 30, 550, 60)
        End If

        ' a shifts everything down to the answer half. c indents the answer lines in layout 1.
        a = 1040
        c = 70

        If Form61.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form61.TextBox1.Text + "解答", fonttype4, Brushes.Black, 50 + 140, 0 + 10 + a)
        Else
            g.DrawString(Form61.TextBox2.Text + "解答", fonttype4, Brushes.Black, 0 + 100, 0 + 10 + a)
        End If

        If Form61.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 0 + 800, 0 + 50 + a)
            g.DrawRectangle(pen1b, 0 + 740, 0 + 30 + 0 + a, 550, 60)
        End If

        ' Layout 1, question half. mondai(0) is the instruction line, wrapping at 20, followed by
        ' six problems in two columns. Odd problems go at x 0 with y = 125*i + 25 and even
        ' problems at x 650 with y = 125*i - 100, so pairs share a row: 1 and 2 at 150, 3 and 4 at
        ' 400, 5 and 6 at 650.
        If moniti(1) = 1 Then
            gyou2(0 + 0, 0 + 90, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    ' The problem number is converted to full width, so 2 becomes "(２)", before
                    ' the problem text.
                    gyou2(0 + 650, 0 + 125 * i - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")" + "  " + mondai(biti(i)), 30)
                Else
                    gyou2(0 + 0, 0 + 125 * i + 125 - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")" + "  " + mondai(biti(i)), 30)
                End If
            Next
        End If

        ' The answer half repeats the same grid 1040 px lower with a wider wrap of 35. Below each
        ' problem come up to three lines, each starting with "=".
        If moniti(1) = 1 Then
            gyou2(0 + 0, 0 + 90 + a, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(0 + 650, 0 + 125 * i + a - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")" + "  " + mondai(biti(i)), 35)
                    ' Answer lines are read from monstkota at biti, biti + 10 and biti + 20. They
                    ' are placed 50, 100 and 150 px below the problem, indented 70 px, and empty
                    ' entries are skipped.
                    If monstkota(biti(i)) <> "" Then
                        gyou2(0 + c + 650, 0 + 125 * i + a - 100 + 50, "=" + monstkota(biti(i)), 35)
                    End If
                    If monstkota(biti(i) + 10) <> "" Then
                        gyou2(0 + c + 650, 0 + 125 * i + a + 50 - 100 + 50, "=" + monstkota(biti(i) + 10), 35)
                    End If
                    If monstkota(biti(i) + 20) <> "" Then
                        gyou2(0 + c + 650, 0 + 125 * i + a + 100 - 100 + 50, "=" + monstkota(biti(i) + 20), 35)
                    End If
                Else
                    gyou2(0 + 0, 0 + 125 * i + 125 + a - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")" + "  " + mondai(biti(i)), 35)
                    If monstkota(biti(i)) <> "" Then
                        gyou2(0 + c + 0, 0 + 125 * i + 125 + a - 100 + 50, "=" + monstkota(biti(i)), 35)
                    End If
                    If monstkota(biti(i) + 10) <> "" Then
                        gyou2(0 + c + 0, 0 + 125 * i + 125 + a + 50 - 100 + 50, "=" + monstkota(biti(i) + 10), 35)
                    End If
                    If monstkota(biti(i) + 20) <> "" Then
                        gyou2(0 + c + 0, 0 + 125 * i + 125 + a + 100 - 100 + 50, "=" + monstkota(biti(i) + 20), 35)
                    End If
                End If
            Next
        End If
        '------------------------------------------------------------------------------------------
        a = 0
        ' Lengthens every layout-4 rule by 30 px.
        If moniti(10) = 3 Then d2 = 30 Else d2 = 0

        ' Layout 4, question half. Each problem entry must have the form "dd\e2\rest", with two
        ' backslashes, or IndexOf gives -1 and Substring fails.
        If moniti(1) = 4 Then
            gyou2(0 + 0, 0 + 90, mondai(0), 20)
            For i = 1 To 6
                temp = ""
                dd = ""
                e2 = ""
                temp = mondai(biti(i))
                f = temp.IndexOf("\")
                dd = temp.Substring(0, f)
                temp = temp.Substring(f + 1)
                f = temp.IndexOf("\")
                e2 = temp.Substring(0, f)
                ' After two splits, "x\y\z" leaves dd = "x", e2 = "y" and temp = "z".
                temp = temp.Substring(f + 1)
                '------------------------------------------------------------------------------------

                If i Mod 2 = 0 Then
                    ' The number goes on the left. e2 goes 100 px right and 30 px down, while dd
                    ' and temp are stacked 140 px right. The rule 72 px below the top underlines
                    ' the block.
                    gyou2(0 + 650, 0 + 125 * i + a - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gyou2(0 + 650 + 100, 0 + 125 * i + a - 100 + 30, e2, 15)
                    gyou2(0 + 650 + 100 + 40, 0 + 125 * i + a - 100, dd, 15)
                    gyou2(0 + 650 + 100 + 40, 0 + 125 * i + a - 100 + 30, temp, 15)
                    g.DrawLine(pen1b, 0 + 650 + 100, 0 + 125 * i + a - 100 + 60 + 12, 0 + 650 + 100 + 180 + d2, 0 + 125 * i + a - 100 + 60 + 12)
                Else
                    gyou2(0 + 0, 0 + 125 * i + 125 + a - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gyou2(0 + 0 + 100, 0 + 125 * i + 125 - 100 + a + 30, e2, 15)
                    gyou2(0 + 0 + 100 + 40, 0 + 125 * i + 125 - 100 + a, dd, 15)
                    gyou2(0 + 0 + 100 + 40, 0 + 125 * i + 125 - 100 + a + 30, temp, 15)
                    g.DrawLine(pen1b, 0 + 0 + 100, 0 + 125 * i + 125 - 100 + 60 + 12, 0 + 0 + 100 + 180 + d2, 0 + 125 * i + 125 - 100 + 60 + 12)
                End If
            Next
        End If
        '---------------------------------------------------------------------------
        c = 0
        ' Switches to the answer half. c = 0, so layout-4 answers are not indented.
        a = 1040
        '--------------------------------------------------------------------------
        If moniti(1) = 4 Then
            ' Repeats the question-half layout-4 drawing 1040 px lower. Each block also has its
            ' monkotas answer written 60 px below its top.
            gyou2(0 + 0, 0 + 90 + a, mondai(0), 20)
            For i = 1 To 6
                temp = ""
                dd = ""
                e2 = ""
                temp = mondai(biti(i))
                f = temp.IndexOf("\")
                dd = temp.Substring(0, f)
                temp = temp.Substring(f + 1)
                f = temp.IndexOf("\")
                e2 = temp.Substring(0, f)
                temp = temp.Substring(f + 1)
                '------------------------------------------------------------------------------------

                If i Mod 2 = 0 Then
                    gyou2(0 + 650 + c, 0 + 125 * i + a - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gyou2(0 + 650 + c + 100, 0 + 125 * i + a - 100 + 30, e2, 15)
                    gyou2(0 + 650 + c + 100 + 40, 0 + 125 * i + a - 100, dd, 15)
                    gyou2(0 + 650 + c + 100 + 40, 0 + 125 * i + a - 100 + 30, temp, 15)
                    g.DrawLine(pen1b, 0 + 650 + c + 100, 0 + 125 * i + a - 100 + 60 + 12, 0 + 650 + c + 100 + 180 + d2, 0 + 125 * i + a - 100 + 60 + 12)
                    ' The single answer goes under the rule, at the same x as dd and temp.
                    gyou2(0 + 650 + c + 100 + 40, 0 + 125 * i + a - 100 + 60, monkotas(biti(i)), 15)
                Else
                    gyou2(0 + 0 + c, 0 + 125 * i + 125 + a - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gyou2(0 + 0 + c + 100, 0 + 125 * i + 125 - 100 + a + 30, e2, 15)
                    gyou2(0 + 0 + c + 100 + 40, 0 + 125 * i + 125 - 100 + a, dd, 15)
                    gyou2(0 + 0 + c + 100 + 40, 0 + 125 * i + 125 - 100 + a + 30, temp, 15)
                    g.DrawLine(pen1b, 0 + 0 + c + 100, 0 + 125 * i + a + 125 - 100 + 60 + 12, 0 + 0 + c + 100 + 180 + d2, 0 + 125 * i + a + 125 - 100 + 60 + 12)
                    gyou2(0 + 0 + c + 100 + 40, 0 + 125 * i + a + 125 - 100 + 60, monkotas(biti(i)), 15)
                End If
            Next
        End If

        ' The printer and clipboard handlers read the sheet from here.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks before copying the displayed sheet to the clipboard.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            With PictureBox1
                If Not (.Image Is Nothing) Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
