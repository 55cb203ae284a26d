' Builds a printable two-part test sheet on a 1310x1940 bitmap. The load handler copies question
' data and options from Form51, draws the titles and up to four questions in a two-column grid on
' the upper part, then repeats them with answers 1040 pixels lower and shows the result in
' PictureBox1. gyou2 and gyou23 read a small inline markup one character at a time, drawing each
' glyph onto g or g3 and advancing a pixel cursor; marker characters produce fractions, root
' signs, italic runs, raised digits and stretched brackets, and text wraps at a column or pixel
' limit. Both read the fonttype fields, so Form57_Load must set those before any text is drawn.
' The print button scales PictureBox1's image into the page margins, and clicking the picture
' offers to copy it to the clipboard.
Imports System.Drawing.Printing
Public Class Form57
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Sheet bitmap that every gyou2 and gkakko call draws on through g. Form57_Load fills it
    ''' white, draws into it and hands it to PictureBox1, so its 1310x1940 proportions set the
    ''' printed aspect ratio.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Smaller 300x600 target used through g3 by gyou23 and kakko; anything drawn past its edges is
    ''' clipped.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Form57_Load chooses between the plain and bold pairs below and copies the choice into
    ''' fonttype1..4. fnt, fntt and fntcc are also used directly by the root-run code, so those
    ''' spots keep regular weight even when bold is selected.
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
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random()
    ''' <summary>
    ''' moniti, monkotas and monstkota hold 101 entries (0..100), and Form57_Load fills them from
    ''' Form51 one entry at a time. mondai has 121 slots but only 0..100 are copied, so 101..120
    ''' stay Nothing.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Form57_Load sets these: fonttype1 is the body font, fonttype2 the small font for raised
    ''' digits, fonttype3 the italic font for lowercase Latin letters and fonttype4 the title font.
    ''' They are Nothing until then.
    ''' </summary>
    Dim fonttype1 As System.Drawing.Font
    Dim fonttype2 As System.Drawing.Font
    Dim fonttype3 As System.Drawing.Font
    Dim fonttype4 As System.Drawing.Font
    ''' <summary>
    ''' Counts bytes in Shift_JIS so the layout code can tell a one-byte (half-width) character from
    ''' a two-byte (full-width) one: "A" gives 1 and "あ" gives 2. gyou2 and gyou23 compare this
    ''' count with String.Length to choose the cursor step.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    '文字列の右から指定文字数の文字列を取得します。
    Public Shared Function sRight(
       ByVal stTarget As String, ByVal iLength As Integer) As String

        ' Takes the last iLength characters, or the whole string when iLength exceeds its length:
        ' sRight("abcde", 2) gives "de" and sRight("abc", 5) gives "abc". A negative iLength makes
        ' Substring start past the end and throw.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If

    End Function

    '文字列の左から指定文字数の文字列を取得します。
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' Takes the first iLength characters, or the whole string when iLength is longer:
        ' sLeft("abcde", 3) gives "abc". A negative iLength reaches Substring and throws.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Both dialogs share one PrintDocument, so the printer picked in PrintDialog and the paper
        ' and margins from PageSetupDialog all apply to the pd.Print call, which raises PrintPage.
        Dim pd As New PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        Dim pdialog As New PrintDialog()
        pdialog.Document = pd
        Dim psdialog As New PageSetupDialog()
        psdialog.Document = pd

        '余白の設定をここに書いてもよい
        psdialog.PageSettings.Margins.Top = 150
        ' Margins are in hundredths of an inch, so 150 gives 1.5-inch margins on every side. These
        ' are only starting values, because the page setup dialog lets the user change them, and
        ' pd_PrintPage fits the sheet inside whatever margin box results.
        psdialog.PageSettings.Margins.Bottom = 150
        psdialog.PageSettings.Margins.Right = 150
        psdialog.PageSettings.Margins.Left = 150

        ' The printer dialog opens first and the page setup dialog opens only after OK; cancelling
        ' either one ends the handler without printing.
        Dim result As DialogResult = pdialog.ShowDialog()
        If result = System.Windows.Forms.DialogResult.OK Then
            'ダイアログボックスでOKボタンがクリックされたとき、
            'ページ設定ダイアログボックスを表示する
            result = psdialog.ShowDialog()
            If result = System.Windows.Forms.DialogResult.OK Then
                pd.Print()
            End If
        End If
    End Sub
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        'PictureBox1のImageを印刷する
        Dim img As Rectangle = e.MarginBounds   '「余白を含めない部分」に図を印刷する
        Dim pimg As Image = PictureBox1.Image
        ' The smaller of the two ratios is used so the whole sheet fits both ways. With a 527x869
        ' margin box (A4 less 1.5-inch margins) the ratios are 527/1310 ≈ 0.402 and 869/1940 ≈
        ' 0.448, so 0.402 wins and the image is drawn 527x780 from the box's top-left corner.
        Dim scale As Double = Math.Min(img.Width / pimg.Width, img.Height / pimg.Height)
        img = New Rectangle(img.X, img.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        ' The 1310x1940 sheet is scaled to fit the margin box, keeping the bitmap's aspect ratio.
        e.Graphics.DrawImage(PictureBox1.Image, img)

        '２ページ目以降を印刷しない
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a "{" into an opaque white 30x60 scratch bitmap and stretches it onto g3 at 30 pixels
    ''' wide by bai pixels tall, so bai sets the brace height directly (bai 120 draws it at twice
    ''' the scratch height). The image's top-left corner lands at (xx-10, yy-13), and its white
    ''' background covers whatever was already in that rectangle.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Same stretched brace as kakko, but drawn onto g, the sheet that PictureBox1 shows.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Lays out one markup string st on g, starting at (xx, yy). The For bound is read once, so the
    ''' loop runs for the original length. Each pass looks only at the first character of st, draws
    ''' it, advances the pixel cursor moji and the column counter x, and the final Remove(0, 1)
    ''' drops that character. Constructs that span several characters cut out their content in one
    ''' pass and append spaces, so st never runs empty before the loop ends. su is the wrap limit in
    ''' full-width characters.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim moji, x As Integer
        Dim ct, i, rr, sx As Integer
        Dim xx1, yy1, xx2, xx3, xx4, xx5, xx6, xx7, xx8, xx9 As Integer
        Dim moji1, moji2, moji3, moji4, moji5 As String
        Dim ii As Integer
        ' img9 is the 50x100 scratch image that every tall bracket in this call reuses; it is
        ' filled white before each glyph so earlier glyphs do not show through.
        Dim img9 As New Bitmap(50, 100)
        Dim g9 As Graphics = Graphics.FromImage(img9)
        ' tyouml moves plain denominator characters 4 pixels lower (yy-8 instead of yy-12) so they
        ' sit beside a root sign. "Þ" sets it, "Ý" clears it, and the "ß" and "á" fraction markers
        ' also set it; it lasts until cleared or until the call ends.
        Dim tyouml As Boolean = False

        ' ct is how far each wrapped line drops, in pixels. Adding 12 to yy lets raised digits and
        ' fraction numerators, which are drawn at yy-12, land at the caller's y.
        ct = 40                '行間指定
        yy = 12 + yy
        moji = 0
        x = 0
        For ii = 1 To st.Length
            '--------------------------------------------------------------------------------------------------------

            If Strings.Left(st, 1) = "Þ" Then
                tyouml = True

            ElseIf Strings.Left(st, 1) = "Ý" Then
                tyouml = False

            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, ii) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + moji, yy - 6 + 2)    '文字の出力
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then      'm･ｗだけ幅広
                    moji = moji + 22
                Else
                    moji = moji + 15
                End If
                x = x + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "           '文字取り除き、検索用の空文字列2個追加
                xx1 = st.IndexOf("$")               '最初の$マークまでの文字
                moji1 = Strings.Left(st, xx1)
                moji2 = ""
                For i = 1 To moji1.Length + 2       '取り除かれた分の文字数分、空白をmoji2に追加
                    moji2 = moji2 & " "
                Next
                st = st.Remove(0, xx1) & moji2                      '取り除かれた分の文字数分、空白を末尾に追加
                g.DrawString(moji1, fnti, Brushes.Black, xx + moji + 3, yy)   'イタリック
                moji = moji + moji1.Length * 32
                x = x + moji1.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + moji + 3, yy - 12)    '文字の出力
                moji = moji + 12
                x = x + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + moji + 3, yy - 12)    '文字の出力
                moji = moji + 12
                x = x + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + moji + 3, yy)    '文字の出力
                moji = moji + 12
                x = x + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + moji + 3, yy)    '文字の出力
                moji = moji + 12
                x = x + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g9.FillRectangle(Brushes.White, 0, 0, 50, 100)                        '文字の消去
                g9.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img9, xx + moji + 5, yy - 12, 50, 200)
                moji = moji + 11
                x = x + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g9.FillRectangle(Brushes.White, 0, 0, 50, 100)                        '文字の消去
                g9.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img9, xx + moji + 3, yy - 12, 50, 200)
                moji = moji + 14 - 5 + 3
                x = x + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g9.FillRectangle(Brushes.White, 0, 0, 50, 100)                        '文字の消去
                g9.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img9, xx + moji + 5, yy - 12, 50, 200)
                moji = moji + 11
                x = x + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g9.FillRectangle(Brushes.White, 0, 0, 50, 100)                        '文字の消去
                g9.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img9, xx + moji + 3, yy - 12, 50, 200)
                moji = moji + 14 - 5 + 3
                x = x + 1

            ElseIf Strings.Left(st, 1) = "&" Then

                '----------------------------------部分根号-----------------------------------------
                st = st.Remove(0, 1) & "   "           '文字取り除き、検索用の空文字列2個追加
                ' Root run "&text&": cut out and padded like the italic run, then drawn as a root
                ' sign followed by each enclosed character at its own width, then an overline. For
                ' "&3&" from moji 0, the sign is drawn at 3 and moji becomes 19. "3" falls in the
                ' apostrophe-to-colon range, which holds the digits, so moji becomes 34, and the
                ' overline runs from 34 - 16 + 10 = 28 to 39 at yy+1.
                xx1 = st.IndexOf("&")
                moji1 = Strings.Left(st, xx1)
                moji2 = ""
                For i = 1 To moji1.Length + 2       '取り除かれた分の文字数分、空白をmoji2に追加
                    moji2 = moji2 & " "
                Next
                st = st.Remove(0, xx1) & moji2                      '取り除かれた分の文字数分、空白を末尾に追加
                g.DrawString("√", fnt, Brushes.Black, xx + moji + 3, yy)
                moji = moji + 19
                x = x + 1
                moji4 = moji1
                ' Inside the run, lowercase letters take 18 pixels in fonttype3, "^" becomes a
                ' small 2 in fntt taking 10, characters from apostrophe up to colon take 15 and
                ' everything else takes 23. moji4 loses one character per pass, so its first
                ' character is always the one being drawn.
                For ik = 1 To moji1.Length
                    If Strings.Left(moji4, 1) >= "a" And Strings.Left(moji4, ii) < "{" Then
                        g.DrawString(Strings.Left(moji4, 1), fonttype3, Brushes.Black, xx + moji, yy - 6 + 3)    '文字の出力
                        If Strings.Left(moji4, 1) = "m" Or Strings.Left(st, 1) = "w" Then      'm･ｗだけ幅広
                            moji = moji + 18
                        Else
                            moji = moji + 18
                        End If
                        x = x + 1
                    ElseIf Strings.Left(moji4, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + moji, yy)
                        moji = moji + 10
                        x = x + 1
                    ElseIf Strings.Left(moji4, 1) >= "'" And Strings.Left(moji4, 1) < ":" Then
                        g.DrawString(Strings.Left(moji4, 1), fonttype1, Brushes.Black, xx + moji, yy - 6 + 7)
                        moji = moji + 15
                        x = x + 1
                    Else
                        g.DrawString(Strings.Left(moji4, 1), fonttype1, Brushes.Black, xx + moji, yy - 6 + 7)
                        moji = moji + 23
                        x = x + 1
                    End If
                    moji4 = moji4.Remove(0, 1)
                Next
                ' The overline's left end is estimated at 16 pixels per enclosed character back
                ' from the cursor, plus 10, rather than from the widths just added. Its length is
                ' therefore moji1.Length*16 - 5 pixels.
                g.DrawLine(pen1b, (xx + moji - moji1.Length * 16) + 10, yy + 1, xx + moji + 5, yy + 1)

                '----------------------------------------------------------------------------------
            ElseIf Strings.Left(st, 1) = "@" Then
                ' "@text@" draws the enclosed text in one call with fonttype1 and reserves 16
                ' pixels and one column per character; the padding works as in the italic run.
                st = st.Remove(0, 1) & "   "           '文字取り除き、検索用の空文字列2個追加
                xx1 = st.IndexOf("@")               '最初の@マークまでの文字
                moji1 = Strings.Left(st, xx1)
                moji2 = ""
                For i = 1 To moji1.Length + 2       '取り除かれた分の文字数分、空白をmoji2に追加
                    moji2 = moji2 & " "
                Next
                st = st.Remove(0, xx1) & moji2                      '取り除かれた分の文字数分、空白を末尾に追加
                g.DrawString(moji1, fonttype1, Brushes.Black, xx + moji + 3, yy)
                moji = moji + moji1.Length * 16
                x = x + moji1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' "¢text¢" draws the text with an arc over it. GDI+ measures angles clockwise from
                ' the positive x axis, so a 170-degree sweep from 185 degrees traces the upper
                ' half of a flat ellipse whose box starts at yy-2. The arc is 24 pixels wide when
                ' the text has two characters and 36 otherwise, while the cursor moves 16 per
                ' character.
                st = st.Remove(0, 1) & "   "           '文字取り除き、検索用の空文字列2個追加
                xx1 = st.IndexOf("¢")
                moji1 = Strings.Left(st, xx1)
                moji2 = ""
                For i = 1 To moji1.Length + 2       '取り除かれた分の文字数分、空白をmoji2に追加
                    moji2 = moji2 & " "
                Next
                st = st.Remove(0, xx1) & moji2                      '取り除かれた分の文字数分、空白を末尾に追加
                g.DrawString(moji1, fonttype1, Brushes.Black, xx + moji + 3, yy)
                If moji1.Length = 2 Then
                    g.DrawArc(pen1b, xx + moji + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + moji + 8, yy - 2, 36, 10, 185, 170)
                End If
                moji = moji + moji1.Length * 16
                x = x + moji1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' "Æ" stacks a plus sign 2 pixels above the line and a minus sign 8 pixels below
                ' it at the same x, taking 17 pixels.
                g.DrawString("+", fonttype1, Brushes.Black, xx + moji + 3, yy - 2)    '文字の出力
                g.DrawString("-", fonttype1, Brushes.Black, xx + moji + 3, yy + 8)    '文字の出力
                moji = moji + 17
                x = x + 1

            ElseIf Strings.Left(st, 1) = "^" Then
                ' "^" draws a small 2 at text-line height, whereas "Ò" raises the same digit by
                ' 12.
                g.DrawString("2", fonttype2, Brushes.Black, xx + moji + 3, yy)    '文字の出力
                moji = moji + 12
                x = x + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + moji + 3, yy - 12)    '文字の出力
                moji = moji + 12
                x = x + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + moji + 3, yy - 12)    '文字の出力
                moji = moji + 12
                x = x + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' Fraction "#num/den#": after the opening # is removed, the text before "/"
                ' becomes moji1 (the numerator) and the text up to the next "#" becomes moji2 (the
                ' denominator). The closing # stays at the front for the pass's final Remove, and
                ' long runs of spaces are appended as padding. "#3/4#" gives moji1 "3" and moji2
                ' "4". Without a "/" or a closing "#", IndexOf gives -1 and Strings.Left throws.
                st = st.Remove(0, 1) & "  "
                xx1 = st.IndexOf("/")      'スラッシュの位置を数える
                moji1 = Strings.Left(st, xx1)
                st = st.Remove(0, xx1 + 1) & "                   　  "
                xx1 = st.IndexOf("#")       '終了部分は#記号
                moji2 = Strings.Left(st, xx1)
                st = st.Remove(0, xx1) & "                    　 "

                '-------------------------分数の描写-------------------------------------
                moji = moji + 2
                ' Two short cases draw on the text line with no bar. A numerator of "0" prints 0
                ' taking 15 pixels, and a denominator of "1" prints the numerator as a whole
                ' number at 15 pixels per character, so "#5/1#" shows 5.
                If moji1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + moji, yy)    '文字の出力
                    moji = moji + 15
                    x = x + 1
                ElseIf moji2 = "1" Then
                    g.DrawString(moji1, fonttype1, Brushes.Black, xx + moji, yy)     'moji1の文字出力
                    moji = moji + moji1.Length * 15
                    x = x + moji1.ToString.Length
                ElseIf moji1.ToString.Length < moji2.ToString.Length Then
                    xx1 = (moji2.ToString.Length - moji1.ToString.Length) * 7                     'xx1:文字どうしの間隔
                    xx4 = xx + moji + 5                   '最初のmoji11の文字の位置xx4
                    xx6 = 0
                    xx7 = 0
                    xx5 = 0
                    xx2 = 0
                    xx3 = 0
                    For i = 0 To moji1.Length - 1     '分子の分数部分文字を１文字ずつ描く
                        ' A root sign in the numerator moves the next character 17 pixels along.
                        ' It also records where its overline starts (xx8) and how many characters
                        ' from the sign to the end the overline covers (xx9, which counts the sign
                        ' itself). The line is then 15*xx9 - 7 pixels long, so "√3" gives xx9 = 2
                        ' and a 23-pixel line.
                        If moji1.Substring(i, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx4 + xx1, yy - 12)
                            xx7 = xx4 + 15 + 5                       '線の原点
                            xx4 = xx4 + 15 + 2                       '次の文字の原点
                            xx6 = 6                                  '根号があったときフラグ
                            xx2 = 2                                  '根号分のズレ
                            xx8 = xx4
                            xx9 = moji1.Length - moji1.IndexOf("√")
                        ElseIf moji1.Substring(i, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, xx4 + xx1, yy - 14)    '文字の出力
                            g.DrawString("-", fonttype1, Brushes.Black, xx4 + xx1, yy - 4)    '文字の出力
                            xx4 = xx4 + 14
                        ElseIf moji1.Substring(i, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx4 + xx1 + 4, yy - 12)    '文字の出力
                            xx4 = xx4 + 10
                        ElseIf moji1.Substring(i, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx4 + xx1 + 4, yy - 12)    '文字の出力
                            xx4 = xx4 + 10
                        ElseIf moji1.Substring(i, 1) >= "a" And moji1.Substring(i, 1) <= "z" Then
                            g.DrawString(moji1.Substring(i, 1), fonttype3, Brushes.Black, xx4 + xx1, yy - 12 - 5 + 2)
                            xx4 = xx4 + 14
                        Else
                            g.DrawString(moji1.Substring(i, 1), fonttype1, Brushes.Black, xx4 + xx1, yy - 12)
                            xx4 = xx4 + 14
                        End If
                        If xx6 = 6 Then                          '根号があったとき
                            If moji1.Substring(i, 1) = "+" Or moji1.Substring(i, 1) = "-" Then
                                xx3 = xx4 + 5 - 14
                            End If
                        End If
                    Next
                    ' The numerator overline is drawn after all numerator characters, at yy-11,
                    ' just below the y where they are drawn, and shifted by the same centring
                    ' offset xx1.
                    If moji1.IndexOf("√") >= 0 Then
                        g.DrawLine(pen1b, xx8 + xx1, yy - 11, xx8 + xx1 + 15 * xx9 - 7, yy - 11)
                    End If
                    ' Denominator characters sit on a fixed 15-pixel grid counted from the
                    ' fraction start, with no shift. "ß" and "á" draw a root sign at their grid
                    ' spot plus an overline 10 or 25 pixels long, starting 25 pixels right of
                    ' where the sign is drawn. They also switch tyouml on, so later plain
                    ' characters drop 4 pixels to sit under the line.
                    For i = 0 To moji2.Length - 1    '分母の分数部分文字を１文字ずつ描く。分分母の場合、文字間隔を調べ、大きいほうで補正
                        If moji2.Substring(i, 1) >= "a" And moji2.Substring(i, 1) <= "z" Then
                            g.DrawString(moji2.Substring(i, 1), fonttype3, Brushes.Black, xx + moji + 5 + 15 * i, 23 + yy - 12 - 5 + 2)    '文字の出力
                        ElseIf moji2.Substring(i, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + moji + 5 + 5 + 15 * i, 23 + yy - 12 + 2)    '文字の出力
                        ElseIf moji2.Substring(i, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + moji + 5 + 5 + 15 * i, 23 + yy - 12 + 2)    '文字の出力
                        ElseIf moji2.Substring(i, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + moji + 5 + 15 * i, 23 + yy - 8)
                            tyouml = True
                            g.DrawLine(pen1b, xx + moji + 15 + 15 * (i + 1), 25 + yy - 9, xx + moji + 15 + 15 * (i + 1) + 10, 25 + yy - 9)
                        ElseIf moji2.Substring(i, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + moji + 5 + 15 * i, 23 + yy - 8)
                            tyouml = True
                            g.DrawLine(pen1b, xx + moji + 15 + 15 * (i + 1), 25 + yy - 9, xx + moji + 15 + 15 * (i + 1) + 25, 25 + yy - 9)
                        Else
                            If tyouml = False Then
                                g.DrawString(moji2.Substring(i, 1), fonttype1, Brushes.Black, xx + moji + 5 + 15 * i, 23 + yy - 12)    '文字の出力
                            Else
                                g.DrawString(moji2.Substring(i, 1), fonttype1, Brushes.Black, xx + moji + 5 + 15 * i, 23 + yy - 8)   'ルートあり
                            End If
                        End If
                    Next
                    ' The bar spans 13 pixels per denominator character plus 18, the cursor skips
                    ' the bar width plus 12, and x counts one column per denominator character
                    ' plus one.
                    xx1 = moji2.ToString.Length * 13 + 5                    '途中の分数横線の長さ
                    g.DrawLine(pen1b, xx + moji + 5, 25 + yy - 12, xx + moji + xx1 + 13, 25 + yy - 12)    '分数の描く
                    moji = moji + xx1 + 7 + 5             '全体の長さを余分にとる
                    x = x + moji2.ToString.Length + 1
                Else                                        '分子が分母より大きい時文字間隔を変えない
                    ' Numerator at least as long: the numerator starts at the fraction's left
                    ' edge, and the denominator moves right 7 pixels per missing character, plus 2
                    ' more (xx2) when the numerator holds a root sign.
                    xx1 = (moji1.ToString.Length - moji2.ToString.Length) * 7
                    xx4 = xx + moji + 5
                    xx6 = 0
                    xx7 = 0
                    xx5 = 0
                    xx2 = 0
                    xx3 = 0
                    For i = 0 To moji1.Length - 1    '分子の分数部分文字を１文字ずつ描く
                        If moji1.Substring(i, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx4, yy - 12)
                            xx7 = xx4 + 15 + 5                       '線の原点
                            xx4 = xx4 + 15 + 2                       '次の文字の原点
                            xx6 = 6                                  '根号があったときフラグ
                            xx2 = 2
                        ElseIf moji1.Substring(i, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, xx4, yy - 14)    '文字の出力
                            g.DrawString("-", fonttype1, Brushes.Black, xx4, yy - 4)    '文字の出力
                            xx4 = xx4 + 14
                        ElseIf moji1.Substring(i, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx4 + 4, yy - 12)    '文字の出力
                            xx4 = xx4 + 10
                        ElseIf moji1.Substring(i, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx4 + 4, yy - 12)    '文字の出力
                            xx4 = xx4 + 10
                        ElseIf moji1.Substring(i, 1) >= "a" And moji1.Substring(i, 1) <= "z" Then
                            g.DrawString(moji1.Substring(i, 1), fonttype3, Brushes.Black, xx4, yy - 12 - 5)
                            xx4 = xx4 + 14
                        Else
                            g.DrawString(moji1.Substring(i, 1), fonttype1, Brushes.Black, xx4, yy - 12)
                            xx4 = xx4 + 14
                        End If
                        ' After a root sign, each "+" or "-" sets xx3 to 5 pixels past where that
                        ' sign starts; a later sign overwrites it, so xx3 keeps the last one.
                        If xx6 = 6 Then                          '根号があったとき、根号の長さだけ分数を伸ばす
                            If moji1.Substring(i, 1) = "+" Or moji1.Substring(i, 1) = "-" Then
                                xx3 = xx4 + 5 - 14
                            End If
                        End If
                    Next
                    ' The overline ends 5 pixels past the last numerator character, unless a "+"
                    ' or "-" followed the root; in that case it stops at xx3, so only the part
                    ' before the sign sits under it. For "√2+1" starting at offset 5, the line
                    ' starts at 25, "2" is drawn at 22, "+" at 36 so xx3 is 41, the full end would
                    ' be 69, and the line runs from 25 to 41.
                    If xx6 = 6 Then
                        xx5 = xx4 + 5
                        If xx5 > xx3 And xx3 > 0 Then     '分母の根号がもっとも長い場合
                            g.DrawLine(pen1b, xx7, yy - 11, xx3, yy - 11)
                        Else
                            g.DrawLine(pen1b, xx7, yy - 11, xx5, yy - 11)
                        End If
                    End If
                    ' The denominator uses the same markers as in the other branch, moved right by
                    ' xx2 + xx1 so it lines up under the longer numerator.
                    For i = 0 To moji2.Length - 1
                        If moji2.Substring(i, 1) >= "a" And moji2.Substring(i, 1) <= "z" Then
                            g.DrawString(moji2.Substring(i, 1), fonttype3, Brushes.Black, xx + moji + 5 + xx2 + xx1 + 15 * i, 23 + yy - 12 - 5 + 2)    '文字の出力
                        ElseIf moji2.Substring(i, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + moji + 5 + xx2 + xx1 + 15 * i, 23 + yy - 12 + 2)    '文字の出力
                        ElseIf moji2.Substring(i, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + moji + 5 + xx2 + xx1 + 15 * i, 23 + yy - 12 + 2)    '文字の出力
                        ElseIf moji2.Substring(i, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + moji + 5 + xx2 + xx1 + 15 * i, 23 + yy - 8)
                            tyouml = True
                            g.DrawLine(pen1b, xx + moji + 15 + xx2 + xx1 + 15 * (i + 1), 25 + yy - 9, xx + moji + 15 + xx2 + xx1 + 15 * (i + 1) + 10, 25 + yy - 9)
                        ElseIf moji2.Substring(i, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + moji + 5 + xx2 + xx1 + 15 * i, 23 + yy - 8)
                            tyouml = True
                            g.DrawLine(pen1b, xx + moji + 15 + xx2 + xx1 + 15 * (i + 1), 25 + yy - 9, xx + moji + 15 + xx2 + xx1 + 15 * (i + 1) + 10 + 15, 25 + yy - 9)
                        Else
                            If tyouml = False Then
                                g.DrawString(moji2.Substring(i, 1), fonttype1, Brushes.Black, xx + moji + 5 + xx2 + xx1 + 15 * i, 23 + yy - 12)    '文字の出力
                            Else
                                g.DrawString(moji2.Substring(i, 1), fonttype1, Brushes.Black, xx + moji + 5 + xx2 + xx1 + 15 * i, 23 + yy - 8)    'ルートあり
                            End If
                        End If
                    Next
                    ' Here the bar follows the numerator: 14 pixels per numerator character plus
                    ' 12, plus 6 more (xx6) when it holds a root sign. For "#12/5#", the
                    ' denominator moves 7 pixels right, xx1 becomes 33, the bar runs from offset 5
                    ' to 40 and the cursor moves 40 pixels.
                    xx1 = moji1.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + moji + 5, 25 + yy - 12, xx + moji + xx1 + 7 + xx6, 25 + yy - 12)
                    moji = moji + xx1 + 7 + 5 + xx6 - 5
                    x = x + moji1.ToString.Length + 1
                End If
                '------------------------------------------------------------------------
            Else
                ' Any other character is drawn in fonttype1, and LenB decides the step. One-byte
                ' characters take 14 pixels and one column; two-byte characters take 28 pixels and
                ' two columns, except "°", which takes 12 pixels but still two columns.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + moji, yy)    '文字の出力
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    moji = moji + 14                       '1バイト(半角)文字
                    x = x + 1
                Else                                        '2バイト(全角)文字
                    If Strings.Left(st, 1) = "°" Then
                        moji = moji + 12
                    Else
                        moji = moji + 28
                    End If
                    x = x + 2
                End If

            End If
            ' The wrap check runs after each pass. x counts half-width columns, so su full-width
            ' characters fill 2*su columns, and the pixel limit 27*su catches wide runs that count
            ' few columns. With su = 30, a line breaks at 60 columns or past 810 pixels. On a
            ' break the cursor returns to xx and yy drops by ct; the number of lines is not
            ' limited.
            If x >= su * 2 Or moji > 27 * su Then        '27*su  文字数を2倍、幅を帳消し
                ' Mid(st, 2, 1) is the next character, because the current one is still at the
                ' front. A following "。", "，", "," or "｡" is drawn at the end of this line. The
                ' current character is then removed here, with a space appended, so the final
                ' Remove drops the punctuation instead of starting the next line with it.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or
                        Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + moji, yy)     '文字の出力
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                sx = moji
                x = 0
                yy = yy + ct
                moji = 0
            End If
            ' Every branch leaves its last consumed character at the front of st, so this single
            ' Remove finishes the pass.
            st = st.Remove(0, 1)
        Next
        g9.Dispose()
        img9.Dispose()

        '----------------注意 分数固有のpen1bは分数の直線を描く時は太さはつけずpen1bのまま。
    End Sub
    ''' <summary>
    ''' Reduced copy of gyou2 that draws on g3 instead of g, with the same cursor, padding and
    ''' wrapping rules. It has no "Þ"/"Ý" toggles and no tyouml. In fractions its numerator handles
    ''' the root sign, "Æ", "^", lowercase and plain characters, and its denominator handles only
    ''' lowercase and plain characters. Root runs use the fixed fonts fntcc and fnt instead of the
    ''' fonttype fields.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim moji, x As Integer
        Dim ct, i, rr, sx As Integer
        Dim xx1, yy1, xx2, xx3, xx4, xx5, xx6, xx7, xx8, xx9 As Integer
        Dim moji1, moji2, moji3, moji4, moji5 As String
        Dim img9 As New Bitmap(50, 100)
        Dim g9 As Graphics = Graphics.FromImage(img9)
        ct = 40                '行間指定
        yy = 12 + yy
        moji = 0
        x = 0

        For ii = 1 To st.Length
            '--------------------------------------------------------------------------------------------------------
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + moji, yy - 6 + 2)    '文字の出力
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then      'm･ｗだけ幅広
                    moji = moji + 22
                Else
                    moji = moji + 15
                End If
                x = x + 1

            ElseIf Strings.Left(st, 1) = "$" Then
                ' Same italic-run extraction and padding as in gyou2, including the exception when
                ' the closing $ is missing.
                st = st.Remove(0, 1) & "   "           '文字取り除き、検索用の空文字列2個追加
                xx1 = st.IndexOf("$")               '最初の$マークまでの文字
                moji1 = Strings.Left(st, xx1)
                moji2 = ""
                For i = 1 To moji1.Length + 2       '取り除かれた分の文字数分、空白をmoji2に追加
                    moji2 = moji2 & " "
                Next
                st = st.Remove(0, xx1) & moji2                      '取り除かれた分の文字数分、空白を末尾に追加
                g3.DrawString(moji1, fnti, Brushes.Black, xx + moji + 3, yy)   'イタリック
                moji = moji + moji1.Length * 32
                x = x + moji1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + moji + 3, yy - 12)    '文字の出力
                moji = moji + 12
                x = x + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + moji + 3, yy - 12)    '文字の出力
                moji = moji + 12
                x = x + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + moji + 3, yy)    '文字の出力
                moji = moji + 12
                x = x + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + moji + 3, yy)    '文字の出力
                moji = moji + 12
                x = x + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g9.FillRectangle(Brushes.White, 0, 0, 50, 100)                        '文字の消去
                g9.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img9, xx + moji + 5, yy - 12, 50, 200)
                moji = moji + 11
                x = x + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g9.FillRectangle(Brushes.White, 0, 0, 50, 100)
                '文字の消去
                g9.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img9, xx + moji + 3, yy - 12, 50, 200)
                moji = moji + 14 - 5 + 3
                x = x + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g9.FillRectangle(Brushes.White, 0, 0, 50, 100)                        '文字の消去
                g9.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img9, xx + moji + 5, yy - 12, 50, 200)
                moji = moji + 11
                x = x + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g9.FillRectangle(Brushes.White, 0, 0, 50, 100)                        '文字の消去
                g9.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img9, xx + moji + 3, yy - 12, 50, 200)
                moji = moji + 14 - 5 + 3
                x = x + 1

            ElseIf Strings.Left(st, 1) = "&" Then

                '----------------------------------部分根号-----------------------------------------

                st = st.Remove(0, 1) & "   "           '文字取り除き、検索用の空文字列2個追加
                ' The root run here draws letters in fntcc and other characters in fnt, so its
                ' weight does not follow the bold choice made in Form57_Load.
                xx1 = st.IndexOf("&")
                moji1 = Strings.Left(st, xx1)
                moji2 = ""
                For i = 1 To moji1.Length + 2       '取り除かれた分の文字数分、空白をmoji2に追加
                    moji2 = moji2 & " "
                Next
                st = st.Remove(0, xx1) & moji2                      '取り除かれた分の文字数分、空白を末尾に追加
                g3.DrawString("√", fnt, Brushes.Black, xx + moji + 3, yy)
                moji = moji + 19
                x = x + 1
                moji4 = moji1
                For ik = 1 To moji1.Length
                    If Strings.Left(moji4, 1) >= "a" And Strings.Left(moji4, ii) < "{" Then
                        g3.DrawString(Strings.Left(moji4, 1), fntcc, Brushes.Black, xx + moji, yy - 6 + 3)    '文字の出力
                        If Strings.Left(moji4, 1) = "m" Or Strings.Left(st, 1) = "w" Then      'm･ｗだけ幅広
                            moji = moji + 18
                        Else
                            moji = moji + 18
                        End If
                        x = x + 1
                    ElseIf Strings.Left(moji4, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + moji, yy)
                        moji = moji + 10
                        x = x + 1
                    ElseIf Strings.Left(moji4, 1) >= "'" And Strings.Left(moji4, 1) < ":" Then
                        g3.DrawString(Strings.Left(moji4, 1), fnt, Brushes.Black, xx + moji, yy - 6 + 7)
                        moji = moji + 15
                        x = x + 1
                    Else
                        g3.DrawString(Strings.Left(moji4, 1), fnt, Brushes.Black, xx + moji, yy - 6 + 7)
                        moji = moji + 23
                        x = x + 1
                    End If
                    moji4 = moji4.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, (xx + moji - moji1.Length * 16) + 10, yy + 1, xx + moji + 5, yy + 1)

                '----------------------------------------------------------------------------------
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "           '文字取り除き、検索用の空文字列2個追加
                xx1 = st.IndexOf("@")               '最初の@マークまでの文字
                moji1 = Strings.Left(st, xx1)
                moji2 = ""
                For i = 1 To moji1.Length + 2       '取り除かれた分の文字数分、空白をmoji2に追加
                    moji2 = moji2 & " "
                Next
                st = st.Remove(0, xx1) & moji2                      '取り除かれた分の文字数分、空白を末尾に追加
                g3.DrawString(moji1, fonttype1, Brushes.Black, xx + moji + 3, yy)
                moji = moji + moji1.Length * 16
                x = x + moji1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "           '文字取り除き、検索用の空文字列2個追加
                xx1 = st.IndexOf("¢")
                moji1 = Strings.Left(st, xx1)
                moji2 = ""
                For i = 1 To moji1.Length + 2       '取り除かれた分の文字数分、空白をmoji2に追加
                    moji2 = moji2 & " "
                Next
                st = st.Remove(0, xx1) & moji2                      '取り除かれた分の文字数分、空白を末尾に追加
                g3.DrawString(moji1, fonttype1, Brushes.Black, xx + moji + 3, yy)
                If moji1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + moji + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + moji + 8, yy - 2, 36, 10, 185, 170)
                End If
                moji = moji + moji1.Length * 16
                x = x + moji1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + moji + 3, yy - 2)    '文字の出力
                g3.DrawString("-", fonttype1, Brushes.Black, xx + moji + 3, yy + 8)    '文字の出力
                moji = moji + 17
                x = x + 1

            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + moji + 3, yy)    '文字の出力
                moji = moji + 12
                x = x + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + moji + 3, yy - 12)    '文字の出力
                moji = moji + 12
                x = x + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + moji + 3, yy - 12)    '文字の出力
                moji = moji + 12
                x = x + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' Same "#num/den#" parsing as gyou2: "/" and a closing "#" must both be present,
                ' or Strings.Left throws on the -1 index.
                st = st.Remove(0, 1) & "  "
                xx1 = st.IndexOf("/")      'スラッシュの位置を数える
                moji1 = Strings.Left(st, xx1)
                st = st.Remove(0, xx1 + 1) & "                   　  "
                xx1 = st.IndexOf("#")       '終了部分は#記号
                moji2 = Strings.Left(st, xx1)
                st = st.Remove(0, xx1) & "                    　 "

                '-------------------------分数の描写-------------------------------------

                moji = moji + 2
                If moji1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + moji, yy)    '文字の出力
                    moji = moji + 15
                    x = x + 1
                ElseIf moji2 = "1" Then
                    g3.DrawString(moji1, fonttype1, Brushes.Black, xx + moji, yy)     'moji1の文字出力
                    moji = moji + moji1.Length * 15
                    x = x + moji1.ToString.Length
                ElseIf moji1.ToString.Length < moji2.ToString.Length Then
                    xx1 = (moji2.ToString.Length - moji1.ToString.Length) * 7                     'xx1:文字どうしの間隔
                    xx4 = xx + moji + 5                   '最初のmoji11の文字の位置xx4
                    xx6 = 0
                    xx7 = 0
                    xx5 = 0
                    xx2 = 0
                    xx3 = 0
                    For i = 0 To moji1.Length - 1     '分子の分数部分文字を１文字ずつ描く
                        If moji1.Substring(i, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, xx4 + xx1, yy - 12)
                            xx7 = xx4 + 15 + 5                       '線の原点
                            xx4 = xx4 + 15 + 2                       '次の文字の原点
                            xx6 = 6                                  '根号があったときフラグ
                            xx2 = 2                                  '根号分のズレ
                            xx8 = xx4
                            xx9 = moji1.Length - moji1.IndexOf("√")
                        ElseIf moji1.Substring(i, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, xx4 + xx1, yy - 14)    '文字の出力
                            g3.DrawString("-", fonttype1, Brushes.Black, xx4 + xx1, yy - 4)    '文字の出力
                            xx4 = xx4 + 14
                        ElseIf moji1.Substring(i, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, xx4 + xx1 + 4, yy - 12)    '文字の出力
                            xx4 = xx4 + 10
                        ElseIf moji1.Substring(i, 1) >= "a" And moji1.Substring(i, 1) <= "z" Then
                            g3.DrawString(moji1.Substring(i, 1), fonttype3, Brushes.Black, xx4 + xx1, yy - 12 - 5 + 2)
                            xx4 = xx4 + 14
                        Else
                            g3.DrawString(moji1.Substring(i, 1), fonttype1, Brushes.Black, xx4 + xx1, yy - 12)
                            xx4 = xx4 + 14
                        End If
                        If xx6 = 6 Then                          '根号があったとき
                            If moji1.Substring(i, 1) = "+" Or moji1.Substring(i, 1) = "-" Then
                                xx3 = xx4 + 5 - 14
                            End If
                        End If
                    Next
                    If moji1.IndexOf("√") >= 0 Then
                        g3.DrawLine(pen1b, xx8 + xx1, yy - 11, xx8 + xx1 + 15 * xx9 - 7, yy - 11)
                    End If
                    ' Denominators here draw only lowercase letters in fonttype3 and everything
                    ' else in fonttype1, on the same 15-pixel grid used by gyou2.
                    For i = 0 To moji2.Length - 1    '分母の分数部分文字を１文字ずつ描く。分分母の場合、文字間隔を調べ、大きいほうで補正
                        If moji2.Substring(i, 1) >= "a" And moji2.Substring(i, 1) <= "z" Then
                            g3.DrawString(moji2.Substring(i, 1), fonttype3, Brushes.Black, xx + moji + 5 + 15 * i, 23 + yy - 12 - 5 + 2)    '文字の出力
                        Else
                            g3.DrawString(moji2.Substring(i, 1), fonttype1, Brushes.Black, xx + moji + 5 + 15 * i, 23 + yy - 12)    '文字の出力
                        End If
                    Next
                    xx1 = moji2.ToString.Length * 13 + 5                    '途中の分数横線の長さ
                    g3.DrawLine(pen1b, xx + moji + 5, 25 + yy - 12, xx + moji + xx1 + 13, 25 + yy - 12)    '分数の描く
                    moji = moji + xx1 + 7 + 5             '全体の長さを余分にとる
                    x = x + moji2.ToString.Length + 1
                Else                                        '分子が分母より大きい時文字間隔を変えない
                    xx1 = (moji1.ToString.Length - moji2.ToString.Length) * 7
                    xx4 = xx + moji + 5
                    xx6 = 0
                    xx7 = 0
                    xx5 = 0
                    xx2 = 0
                    xx3 = 0
                    For i = 0 To moji1.Length - 1    '分子の分数部分文字を１文字ずつ描く
                        If moji1.Substring(i, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, xx4, yy - 12)
                            xx7 = xx4 + 15 + 5                       '線の原点
                            xx4 = xx4 + 15 + 2                       '次の文字の原点
                            xx6 = 6                                  '根号があったときフラグ
                            xx2 = 2
                        ElseIf moji1.Substring(i, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, xx4, yy - 14)    '文字の出力
                            g3.DrawString("-", fonttype1, Brushes.Black, xx4, yy - 4)    '文字の出力
                            xx4 = xx4 + 14
                        ElseIf moji1.Substring(i, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, xx4 + 4, yy - 12)    '文字の出力
                            xx4 = xx4 + 10
                        ElseIf moji1.Substring(i, 1) >= "a" And moji1.Substring(i, 1) <= "z" Then
                            g3.DrawString(moji1.Substring(i, 1), fonttype3, Brushes.Black, xx4, yy - 12 - 5 + 2)
                            xx4 = xx4 + 14
                        Else
                            g3.DrawString(moji1.Substring(i, 1), fonttype1, Brushes.Black, xx4, yy - 12)
                            xx4 = xx4 + 14
                        End If
                        If xx6 = 6 Then                          '根号があったとき
                            If moji1.Substring(i, 1) = "+" Or moji1.Substring(i, 1) = "-" Then
                                xx3 = xx4 + 5 - 14
                            End If
                        End If
                    Next
                    If xx6 = 6 Then
                        xx5 = xx4 + 5
                        If xx5 > xx3 And xx3 > 0 Then     '分母の根号がもっとも長い場合
                            g3.DrawLine(pen1b, xx7, yy - 11, xx3, yy - 11)
                        Else
                            g3.DrawLine(pen1b, xx7, yy - 11, xx5, yy - 11)
                        End If
                    End If
                    For i = 0 To moji2.Length - 1
                        If moji2.Substring(i, 1) >= "a" And moji2.Substring(i, 1) <= "z" Then
                            g3.DrawString(moji2.Substring(i, 1), fonttype3, Brushes.Black, xx + moji + 5 + xx2 + xx1 + 15 * i, 23 + yy - 12 - 5 + 2)    '文字の出力
                        Else
                            g3.DrawString(moji2.Substring(i, 1), fonttype1, Brushes.Black, xx + moji + 5 + xx2 + xx1 + 15 * i, 23 + yy - 12)    '文字の出力
                        End If
                    Next
                    xx1 = moji1.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + moji + 5, 25 + yy - 12, xx + moji + xx1 + 7 + xx6, 25 + yy - 12)
                    moji = moji + xx1 + 7 + 5 + xx6 - 5
                    x = x + moji1.ToString.Length + 1
                End If
                '------------------------------------------------------------------------
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + moji, yy)    '文字の出力
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    moji = moji + 14                       '1バイト(半角)文字
                    x = x + 1
                Else                                        '2バイト(全角)文字
                    If Strings.Left(st, 1) = "°" Then
                        moji = moji + 12
                    Else
                        moji = moji + 28
                    End If
                    x = x + 2
                End If
            End If

            ' Same wrap rule as gyou2: 2*su half-width columns or 27*su pixels, with a trailing
            ' period or comma kept on the current line.
            If x >= su * 2 Or moji > 27 * su Then        '27*su  文字数を2倍、幅を帳消し
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or
                        Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + moji, yy)     '文字の出力
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                sx = moji
                x = 0
                yy = yy + ct
                moji = 0
            End If
            st = st.Remove(0, 1)
        Next
        g9.Dispose()
        img9.Dispose()

        '----------------注意 分数固有のpen1bは分数の直線を描く時は太さはつけずpen1bのまま。

    End Sub

    ''' <summary>
    ''' Picks the font set, copies Form51's question arrays and reads the four chosen question
    ''' numbers. It then draws the question half at the top and the answer half 1040 pixels lower,
    ''' for layout mode moniti(1) = 1 or 4. Any other mode leaves only the titles and name boxes.
    ''' </summary>
    Private Sub Form57_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim x As Integer
        Dim moji, moji1, moji2, moji3, moji4, kei As String
        Dim av, bv, aoky, aoki As Integer
        Dim num(4) As Integer
        Dim i, j As Integer
        ' RadioButton1 selects the bold font set; otherwise the regular set is used. fonttype4 is
        ' the 40-point title font in both cases.
        If Form51.RadioButton1.Checked = True Then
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

        For i = 0 To 100       '配列への取り込み
            mondai(i) = Form51.mondai(i)  '印刷問題
            moniti(i) = Form51.moniti(i)  '印刷モード
            monstkota(i) = Form51.monstkota(i)
            monkotas(i) = Form51.monkotas(i)
        Next
        ' num(1..4) are the question numbers typed in TextBox3..TextBox6, converted implicitly to
        ' Integer, so text that is not a number raises InvalidCastException. Each number indexes
        ' mondai, monstkota and monkotas, so it must stay within those arrays.
        num(1) = Form51.TextBox3.Text
        num(2) = Form51.TextBox4.Text
        num(3) = Form51.TextBox5.Text
        num(4) = Form51.TextBox6.Text
        ' Modes 2 and 22 are drawn with the mode 1 layout.
        If moniti(1) = 2 Or moniti(1) = 22 Then                          'moniti(1)=2の時　問題が1つ
            moniti(1) = 1
        End If

        ' A new Bitmap starts fully transparent, so the sheet is filled white before anything is
        ' drawn.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' The title is either "小テスト" plus TextBox1 at x 190, or TextBox2 alone at x 100.
        If Form51.RadioButton40.Checked Then
            g.DrawString("小テスト" & Form51.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form51.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        ' The name line sits inside a 550x60 box at the sheet's top right.
        If Form51.RadioButton3.Checked Then                  '組 ●名前のあり●
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        av = 1040
        bv = 70
        If Form51.RadioButton40.Checked Then   '模範解答部

            g.DrawString("小テスト" & Form51.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + av)
        Else
            g.DrawString(Form51.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + av)
        End If

        If Form51.RadioButton3.Checked Then                  '組 ●名前のあり●
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + av)
            g.DrawRectangle(pen1b, 740, 30 + av, 550, 60)
        End If
        ' Mode 1 grid: mondai(0) is the header line. Odd-numbered questions go in the left column
        ' and even ones in the right column at x = 650, paired on the same row. The y values work
        ' out to 180 for (1) and (2) and 560 for (3) and (4). Each question is prefixed with its
        ' number in full-width digits and wraps at 30 full-width characters.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)     '行番とタイトル
            For i = 1 To 4
                If i Mod 2 = 0 Then
                    gyou2(650, 190 * i - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(num(i)), 30)
                Else
                    gyou2(0, 190 * i + 190 - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(num(i)), 30)
                End If
            Next
        End If

        If moniti(1) = 1 Then
            ' The answer half repeats the same grid moved down by av, with a 35-character wrap,
            ' and adds up to three answer lines under each question.
            gyou2(0, 90 + av, mondai(0), 20)     '行番とタイトル
            For i = 1 To 4
                If i Mod 2 = 0 Then
                    gyou2(650, 190 * i + av - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(num(i)), 35)
                    ' The answer steps for question n are stored at monstkota(n), (n+10) and
                    ' (n+20). Each non-empty one is drawn as "=" plus its text, 50 pixels apart,
                    ' starting 50 pixels below the question and indented by bv. An entry that is
                    ' Nothing compares equal to "" in Visual Basic and is skipped, and n+20 must
                    ' not exceed 100.
                    If monstkota(num(i)) <> "" Then
                        gyou2(bv + 650, 190 * i + av - 200 + 50, "=" & monstkota(num(i)), 35)
                    End If
                    If monstkota(num(i) + 10) <> "" Then
                        gyou2(bv + 650, 190 * i + av + 50 - 200 + 50, "=" & monstkota(num(i) + 10), 35)
                    End If
                    If monstkota(num(i) + 20) <> "" Then
                        gyou2(bv + 650, 190 * i + av + 100 - 200 + 50, "=" & monstkota(num(i) + 20), 35)
                    End If
                Else
                    gyou2(0, 190 * i + 190 + av - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(num(i)), 35)
                    If monstkota(num(i)) <> "" Then
                        gyou2(bv, 190 * i + 190 + av - 200 + 50, "=" & monstkota(num(i)), 35)
                    End If
                    If monstkota(num(i) + 10) <> "" Then
                        gyou2(bv, 190 * i + 190 + av + 50 - 200 + 50, "=" & monstkota(num(i) + 10), 35)
                    End If
                    If monstkota(num(i) + 20) <> "" Then
                        gyou2(bv, 190 * i + 190 + av + 100 - 200 + 50, "=" & monstkota(num(i) + 20), 35)
                    End If
                End If

            Next
        End If
        ' The mode 4 question half uses no offset, and aoki lengthens each drawn rule by 30 pixels
        ' when moniti(10) is 3.
        av = 0
        bv = 0
        If moniti(10) = 3 Then
            aoki = 30
        Else
            aoki = 0
        End If

        ' Mode 4 splits each question at its first two backslashes into three parts: moji1 before
        ' the first, moji2 between them and moji after the second. "12\+\34" gives "12", "+" and
        ' "34". A question with fewer than two backslashes makes Substring throw.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)              '問題番号
            For i = 1 To 4
                moji1 = ""
                moji2 = ""
                moji = ""
                moji3 = mondai(num(i))
                x = moji3.IndexOf("\")
                moji1 = moji3.Substring(0, x)
                moji3 = moji3.Substring(x + 1)
                x = moji3.IndexOf("\")
                moji2 = moji3.Substring(0, x)
                moji = moji3.Substring(x + 1)
                ' Within a cell, the number label sits at the cell's corner and moji1 on the top
                ' row 140 pixels in. moji2 goes 100 pixels in and 30 lower, and moji 140 pixels in
                ' on that lower row. A rule 180 pixels long (plus aoki) runs 72 pixels down,
                ' starting 100 pixels in.
                If i Mod 2 = 0 Then
                    gyou2(650 + bv, 190 * i + av - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(650 + bv + 100, 190 * i + av - 200 + 30, moji2, 15)
                    gyou2(650 + bv + 100 + 40, 190 * i + av - 200, moji1, 15)
                    gyou2(650 + bv + 100 + 40, 190 * i + av - 200 + 30, moji, 15)
                    g.DrawLine(pen1b, 650 + bv + 100, 190 * i + av - 200 + 72, 650 + bv + 100 + 180 + aoki, 190 * i + av - 200 + 72)
                Else
                    gyou2(0 + bv, 190 * i + 190 + av - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100 + bv, 190 * i + 190 - 200 + av + 30, moji2, 15)
                    gyou2(100 + bv + 40, 190 * i + 190 - 200 + av, moji1, 15)
                    gyou2(100 + bv + 40, 190 * i + 190 - 200 + av + 30, moji, 15)
                    g.DrawLine(pen1b, 100 + bv, 190 * i + av + 190 - 200 + 72, 100 + bv + 180 + aoki, 190 * i + av + 190 - 200 + 72)
                End If
            Next
        End If

        ' The answer half restores the 1040 offset and keeps the same cell layout.
        av = 1040
        bv = 0

        If moniti(1) = 4 Then
            gyou2(0, 90 + av, mondai(0), 20)
            For i = 1 To 4
                moji1 = ""
                moji2 = ""
                moji = ""
                moji3 = mondai(num(i))
                x = moji3.IndexOf("\")
                moji1 = moji3.Substring(0, x)
                moji3 = moji3.Substring(x + 1)
                x = moji3.IndexOf("\")
                moji2 = moji3.Substring(0, x)
                moji = moji3.Substring(x + 1)
                If i Mod 2 = 0 Then
                    gyou2(650 + bv, 190 * i + av - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(650 + bv + 100, 190 * i + av - 200 + 30, moji2, 15)
                    gyou2(650 + bv + 100 + 40, 190 * i + av - 200, moji1, 15)
                    gyou2(650 + bv + 100 + 40, 190 * i + av - 200 + 30, moji, 15)
                    g.DrawLine(pen1b, 650 + bv + 100, 190 * i + av - 200 + 72, 650 + bv + 100 + 180 + aoki, 190 * i + av - 200 + 72)
                    ' monkotas(n) is placed 140 pixels in and 60 pixels below the cell top;
                    ' because gyou2 adds 12 to yy, its text starts at the rule's height of 72.
                    gyou2(650 + bv + 100 + 40, 190 * i + av - 200 + 60, monkotas(num(i)), 15)

                Else
                    gyou2(0 + bv, 190 * i + 190 + av - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100 + bv, 190 * i + 190 - 200 + av + 30, moji2, 15)
                    gyou2(100 + bv + 40, 190 * i + 190 - 200 + av, moji1, 15)
                    gyou2(100 + bv + 40, 190 * i + 190 - 200 + av + 30, moji, 15)
                    g.DrawLine(pen1b, 100 + bv, 190 * i + av + 190 - 200 + 72, 100 + bv + 180 + aoki, 190 * i + av + 190 - 200 + 72)
                    gyou2(100 + bv + 40, 190 * i + av + 190 - 200 + 60, monkotas(num(i)), 15)
                End If
            Next
        End If
        ' pd_PrintPage prints PictureBox1's image and the click handler copies it, so both use the
        ' sheet exactly as drawn here.
        PictureBox1.Image = img
    End Sub
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim rev As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If rev = Windows.Forms.DialogResult.Yes Then
            With PictureBox1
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
