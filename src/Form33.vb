' Renders a worksheet of six math problems and its answer key onto one 1310x1940 bitmap, then lets
' the user print it or copy it to the clipboard. Form33_Load copies the problem, answer and mode
' arrays from Form31 and picks fonts from Form31's radio buttons. It then draws titles and calls
' gyou2 for every text run. gyou2 walks a marked-up string one character at a time, drawing each
' glyph or markup span through the shared Graphics g and wrapping lines. The problem sheet fills
' the top half and the answer sheet is drawn 1040 pixels lower. The fonttype fields must be set in
' Load before gyou2 or gyou23 runs, and PictureBox1 shows img, which the print and clipboard
' handlers read back.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Public Class Form33

    Private memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the worksheet bitmap. It is 1310 wide and 1940 tall so that the problem half at the
    ''' top and the answer half, offset by 1040, both fit. Load assigns it to PictureBox1, so the
    ''' printed and copied image is this same object.
    ''' </summary>
    Private img As New Bitmap(1310, 1940)
    ''' <summary>
    ''' g is the Graphics that gyou2, gkakko and the layout code in Load all draw through. It is
    ''' created once with the field, so what ends up on img follows the order of the calls.
    ''' </summary>
    Private g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' img2 and g2 form a separate 600x600 surface with its own Graphics.
    ''' </summary>
    Private img2 As New Bitmap(600, 600)
    Private g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 and g3 form a separate 300x600 surface; gyou23 and kakko draw onto it rather than onto
    ''' img.
    ''' </summary>
    Private img3 As New Bitmap(300, 600)
    Private g3 As Graphics = Graphics.FromImage(img3)

    ''' <summary>
    ''' kakko and gkakko declare locals with these same names, which shadow these fields, so those
    ''' methods draw into their own temporary bitmaps.
    ''' </summary>
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Fonts are built once per form instance. The four fonttype fields later point at some of
    ''' these, so the bold and regular variants that Load pairs up must keep matching sizes:
    ''' fntb/fnt, fnttb/fntt, fntccb/fntcc and fntTaitol2/fntTaitol1.
    ''' </summary>
    Private fntcm As New Font("Times New Roman", 23)     'フォント               CM 23pt
    Private fnts As New Font("ＭＳ Ｐ明朝", 16)          'フォント
    Private fnt As New Font("ＭＳ 明朝", 20)             'フォント
    Private fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)             'フォント
    Private fntTaitol1 As New Font("ＭＳ 明朝", 40)             'フォント
    Private fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)             'フォント

    Private fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic) 'フォント 斜体
    Private fntc As New Font("Times New Roman", 26) 'フォント
    Private fntcc As New Font("Times New Roman", 22, FontStyle.Italic) 'フォント 小文字
    Private fntccb As New Font("Times New Roman", 22, FontStyle.Italic Or FontStyle.Bold) 'フォント 小文字
    Private fntg As New Font("ＭＳ 明朝", 16) 'フォント  
    Private fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic) 'フォント  
    Private fntge As New Font("Times New Roman", 16, FontStyle.Italic) 'フォント  

    Private fnt1 As New Font("ＭＳ Ｐゴシック", 20) 'フォント
    Private fntt As New Font("ＭＳ Ｐゴシック", 12) 'フォント
    Private fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold) 'フォント
    Private fnte As New Font("Times New Roman", 32, FontStyle.Italic) 'フォント    32pt
    ''' <summary>
    ''' pen1b draws every fraction bar, root overline, arc and name-box rectangle in this class.
    ''' </summary>
    Private pen1b As New Pen(Color.Black, 1)    '黒 １ピクセル
    Private pen2b As New Pen(Color.Black, 2)    '黒 ２ピクセル
    Private pen3b As New Pen(Color.Black, 3)    '黒 ３ピクセル
    Private pen4b As New Pen(Color.Black, 4)    '黒 4ピクセル

    Private hpen As New Pen(Color.Black, 1)    '黒 1ピクセル
    Private npen As New Pen(Color.Black, 1)    '黒 1ピクセル

    Private pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random()

    ''' <summary>
    ''' moniti, monkotas, mondai and monstkota are filled from Form31's arrays in Load. Only indices
    ''' 0 to 100 are copied, so mondai(101) to mondai(120) stay Nothing. moniti(1) selects the
    ''' layout and moniti(10) lengthens the layout-4 bars.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String '問題 
    Public monstkota(100) As String '小問
    Public monnum As Integer
    ''' <summary>
    ''' fonttype1 is the body font, fonttype2 the small font for exponent digits, fonttype3 the
    ''' italic letter font and fonttype4 the title font. They are assigned only in Form33_Load, and
    ''' gyou2 and gyou23 read them, so calling those methods earlier would pass Nothing to
    ''' DrawString, which rejects it.
    ''' </summary>
    Private fonttype1 As Font
    Private fonttype2 As Font
    Private fonttype3 As Font
    Private fonttype4 As Font

    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS, where half-width ASCII and half-width
    ''' katakana use one byte and full-width characters use two. For example "A" gives 1 and "あ"
    ''' gives 2. gyou2 compares this count with the character count to choose a glyph's width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer

        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter. For example
    ''' sRight("abcdef", 2) is "ef" and sRight("ab", 5) is "ab". A negative iLength makes Substring
    ''' throw, because the start index then lies past the end.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String,
                                  ByVal iLength As Integer) As String

        If stTarget.Length >= iLength Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If

    End Function

    '---------------------------------------------------------------------------

    '---------------------------------------------------------------------------
    '　機能：文字列の左部分を取得する
    '　引数：String stTarget 取得したい文字列
    '　　　：Integer 取得する文字数
    '　戻値：String 取得できた文字列
    '---------------------------------------------------------------------------
    Public Shared Function sLeft(ByVal stTarget As String,
                                 ByVal iLength As Integer) As String

        ' Applies the same clamping as sRight from the other end: sLeft("abcdef", 2) is "ab", and
        ' a request longer than the string returns the input unchanged.
        If stTarget.Length >= iLength Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If

    End Function
    ''' <summary>
    ''' Creates a fresh PrintDocument on each click and ties both dialogs to it, so the page
    ''' settings chosen in setup are the ones Print uses. Printing starts only if both dialogs
    ''' return OK, so cancelling either one prints nothing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim pd As System.Drawing.Printing.PrintDocument
        Dim pdialog As System.Windows.Forms.PrintDialog
        Dim psdialog As System.Windows.Forms.PageSetupDialog
        'PrintDocumentオブジェクトの作成
        pd = New System.Drawing.Printing.PrintDocument()
        '印刷ページがあるときに発生するイベントハンドラの追加
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        'PrintDialogオブジェクトの作成
        pdialog = New System.Windows.Forms.PrintDialog()
        'PrintDocumentをPrintDialogに関連付け
        pdialog.Document = pd

        'PageSetupDialogオブジェクトの作成
        psdialog = New System.Windows.Forms.PageSetupDialog()
        'PrintDocumentをPageSetupDialogに関連付け
        psdialog.Document = pd
        ' Once Document is set, the dialog's PageSettings is the document's default page settings.
        ' These values, in hundredths of an inch, give 1.5-inch margins on every side, appear as
        ' the dialog's defaults and reach pd_PrintPage through MarginBounds.
        psdialog.PageSettings.Margins.Top = 150
        psdialog.PageSettings.Margins.Bottom = 150
        psdialog.PageSettings.Margins.Right = 150
        psdialog.PageSettings.Margins.Left = 150

        'ダイアログを表示する
        If pdialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' The page-setup dialog appears only after the printer choice has been confirmed.
            If psdialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                'OKボタンがクリックされた時は、印刷開始
                pd.Print()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Draws the PictureBox image as a single page, scaled uniformly to fit inside the margins.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)

        Dim Area As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' Dividing two Integers with / gives a Double in Visual Basic, so the ratios are not
        ' truncated. The smaller ratio is taken so that neither side overflows. Example: Letter
        ' paper with 1.5-inch margins gives MarginBounds of 550x800; 550/1310 ≈ 0.420 and 800/1940
        ' ≈ 0.412, so the scale is 0.412 and the image is drawn 540x800.
        Dim scale As Double = Math.Min(Area.Width / pimg.Width, Area.Height / pimg.Height)
        ' The rectangle keeps the margin's top-left corner and takes the scaled size, so any spare
        ' space is left at the right or at the bottom.
        Area = New Rectangle(Area.X, Area.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        ' The bitmap is scaled to fit the margin bounds, keeping its 1310x1940 aspect ratio.
        e.Graphics.DrawImage(Me.PictureBox1.Image, Area)
        ' Only one page is printed; the whole sheet, problems and answers together, is scaled onto
        ' it.
        e.HasMorePages = False

    End Sub
    ''' <summary>
    ''' Draws a stretched "{" onto g3. The brace is rendered into a white 30x60 temporary bitmap and
    ''' then drawn 30 wide and bai tall at (xx-10, yy-13), so bai sets the brace height: 120 doubles
    ''' the source height. The white fill makes the whole box opaque, covering anything beneath it.
    ''' </summary>
    Public Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)

        Dim pic As New Bitmap(30, 60)
        Dim pg As Graphics = Graphics.FromImage(pic)

        pg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        ' The brace uses fntc, a 26pt Times New Roman, drawn from the bitmap's top-left corner.
        pg.DrawString("{", fntc, Brushes.Black, 0, 0)

        g3.DrawImage(pic, xx - 10, yy - 13, 30, bai)
        ' The Graphics is disposed before the bitmap it was created from.
        pg.Dispose()
        pic.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the same stretched brace as kakko, but through g, so it lands on the worksheet bitmap
    ''' img.
    ''' </summary>
    Public Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)

        Dim pic As New Bitmap(30, 60)
        Dim pg As Graphics = Graphics.FromImage(pic)

        pg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        pg.DrawString("{", fntc, Brushes.Black, 0, 0)

        g.DrawImage(pic, xx - 10, yy - 13, 30, bai)
        pg.Dispose()
        pic.Dispose()

    End Sub
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim c As Integer
        Dim tensu As Integer
        Dim lx As Integer
        Dim p12 As Integer
        Dim syo As Integer
        Dim w2 As Integer
        Dim w3 As Integer
        Dim w4 As Integer
        Dim haba As Integer
        Dim aa1 As Integer
        Dim moji As String
        Dim moji2 As String
        Dim moji0 As String

        ' picc and pgg are a scratch 50x100 bitmap reused for every bracket glyph. Each glyph is
        ' drawn into it and then stretched to double height on img; both are disposed at the end.
        Dim picc As New Bitmap(50, 100)
        Dim pgg As Graphics = Graphics.FromImage(picc)
        ' ryutuflg is switched by the "Þ" and "Ý" markers and by root glyphs in a denominator.
        ' While it is True, plain denominator characters are drawn 4 pixels lower.
        Dim ryutuflg As Boolean = False
        Dim px As Integer
        Dim py As Integer

        ' c is the line pitch: each wrap moves yy down 40 pixels. yy starts 12 pixels lower so
        ' that fraction numerators and raised exponents, drawn at yy-12, begin at the caller's y.
        c = 40
        yy = 12 + yy
        px = 0
        py = 0

        Dim ytx As Integer
        Dim tr As Integer

        ' For evaluates st.Length only once, so the number of passes is the original length even
        ' though st changes inside. Every branch ends at rrr, where the wrap check runs and one
        ' character is removed.
        For tr = 1 To st.Length
            ' The Þ and Ý markers only switch ryutuflg and are never drawn. They still pass
            ' through rrr, so each is removed and uses one pass without moving px.
            If Strings.Left(st, 1) = "Þ" Then
                ryutuflg = True
                GoTo rrr
            End If
            If Strings.Left(st, 1) = "Ý" Then
                ryutuflg = False
                GoTo rrr
            End If

            ' Characters that pass this range test are drawn one at a time in fonttype3, 4 pixels
            ' above the body baseline at yy-4. "m" and "w" advance 22 pixels and the others 15.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, tr) < "{" Then

                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + px, yy - 6 + 2)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    px = px + 22
                Else
                    px = px + 15

                End If
                py = py + 1

                GoTo rrr
            End If

            ' $...$ draws the enclosed text as one italic string in fnti. Trace for "$ab$c": the
            ' marker is cut and 3 spaces appended, giving "ab$c   "; ytx is 2, so moji2 is "ab";
            ' cutting 2 characters and adding 4 spaces leaves "$c" followed by 7 spaces, and rrr
            ' removes the "$". The string grows by 3 overall, so it never empties before the loop
            ' ends.
            If Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                ytx = st.IndexOf("$")
                moji2 = Strings.Left(st, ytx)
                moji = ""
                ' moji holds moji2.Length + 2 spaces, appended after the span text is cut so that
                ' st does not get shorter.
                For sha = 1 To moji2.Length + 2
                    moji = moji & " "
                Next

                ' After this cut the closing "$" is the first character of st, and the removal at
                ' rrr takes it away.
                st = st.Remove(0, ytx) & moji


                g.DrawString(moji2, fnti, Brushes.Black, xx + px + 3, yy)
                ' Each enclosed character advances 32 pixels and adds 1 to py, whatever its width.
                px = px + moji2.Length * 32
                py = py + moji2.Length
                GoTo rrr
            End If
            ' Ò and Ó draw a small "2" or "3" in fonttype2, 12 pixels above the baseline as an
            ' exponent; each takes 12 pixels.
            If Strings.Left(st, 1) = "Ò" Then  '2乗
                g.DrawString("2", fonttype2, Brushes.Black, xx + px + 3, yy - 12)
                px = px + 12
                py = py + 1
                GoTo rrr
            End If

            If Strings.Left(st, 1) = "Ó" Then  '3乗
                g.DrawString("3", fonttype2, Brushes.Black, xx + px + 3, yy - 12)
                px = px + 12
                py = py + 1
                GoTo rrr
            End If
            ' ~ and ¡ draw a small "3" or "4" on the baseline instead of raising it.
            If Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + px + 3, yy)
                px = px + 12
                py = py + 1
                GoTo rrr
            End If
            If Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + px + 3, yy)
                px = px + 12
                py = py + 1
                GoTo rrr
            End If
            ' For the bracket markers, the scratch bitmap is first filled with white so no earlier
            ' glyph remains. The glyph is drawn 7 pixels left of the bitmap's edge, and the 50x100
            ' image is stretched to 50x200, so the bracket is twice as tall as in the font and
            ' starts 12 pixels above the baseline.
            If Strings.Left(st, 1) = "Í" Then  '(

                pgg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                pgg.DrawString("(", fonttype1, Brushes.Black, -7, 0)

                g.DrawImage(picc, xx + px + 5, yy - 12, 50, 200)

                px = px + 11
                py = py + 1
                GoTo rrr
            End If
            If Strings.Left(st, 1) = "Ì" Then  ')

                pgg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                pgg.DrawString(")", fonttype1, Brushes.Black, -4, 0)

                g.DrawImage(picc, xx + px + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 pixels (14 - 5 + 3); opening brackets advance 11.
                px = px + 14 - 5 + 3
                py = py + 1
                GoTo rrr
            End If
            If Strings.Left(st, 1) = "Ú" Then  '{

                pgg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                pgg.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                g.DrawImage(picc, xx + px + 5, yy - 12, 50, 200)

                px = px + 11
                py = py + 1
                GoTo rrr
            End If
            If Strings.Left(st, 1) = "Ù" Then  '}

                pgg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                pgg.DrawString("}", fonttype1, Brushes.Black, -4, 0)

                g.DrawImage(picc, xx + px + 3, yy - 12, 50, 200)

                px = px + 14 - 5 + 3
                py = py + 1
                GoTo rrr
            End If

            ' &...& draws a radical. A √ is drawn in fnt, the regular font whichever set Load
            ' chose, then each enclosed character is drawn with its own width rule, then an
            ' overline at yy+1. The span is cut and padded the same way as $...$.
            If Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                ytx = st.IndexOf("&")
                moji2 = Strings.Left(st, ytx)
                moji = ""
                For sha = 1 To moji2.Length + 2
                    moji = moji & " "
                Next
                st = st.Remove(0, ytx) & moji

                ' The root sign advances 19 pixels and adds 1 to py. The radicand is then laid out
                ' glyph by glyph from moji0, a copy of moji2 that shrinks as it is read.
                g.DrawString("√", fnt, Brushes.Black, xx + px + 3, yy)
                px = px + 19
                py = py + 1
                moji0 = moji2

                For tt = 1 To moji2.Length
                    If Strings.Left(moji0, 1) >= "a" And Strings.Left(moji0, tr) < "{" Then

                        g.DrawString(Strings.Left(moji0, 1), fonttype3, Brushes.Black, xx + px, yy - 6 + 3)

                        If Strings.Left(moji0, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            px = px + 18
                        Else
                            px = px + 18
                        End If
                        py = py + 1
                    Else
                        ' Inside a radical, ^ draws a small "2" in fntt, the fixed 12pt Gothic,
                        ' not fonttype2, and advances 10 pixels.
                        If Strings.Left(moji0, 1) = "^" Then  '2乗
                            g.DrawString("2", fntt, Brushes.Black, xx + px, yy)
                            px = px + 10
                            py = py + 1
                        Else
                            ' Characters from "'" to "9" in character-code order, that is digits
                            ' and symbols such as ( ) + - . /, take 15 pixels. Anything else, such
                            ' as full-width text, takes 23.
                            If Strings.Left(moji0, 1) >= "'" And Strings.Left(moji0, 1) < ":" Then
                                g.DrawString(Strings.Left(moji0, 1), fonttype1, Brushes.Black, xx + px, yy - 6 + 7)
                                px = px + 15
                                py = py + 1
                            Else
                                g.DrawString(Strings.Left(moji0, 1), fonttype1, Brushes.Black, xx + px, yy - 6 + 7)
                                px = px + 23
                                py = py + 1
                            End If
                        End If

                    End If
                    ' Removing the front of moji0 makes Strings.Left read the next radicand
                    ' character on the following pass.
                    moji0 = moji0.Remove(0, 1)
                Next
                ' The overline ends 5 pixels past the final px and starts 16 pixels per radicand
                ' character, less 10, back from it. Example "&12&": √ adds 19 and each digit adds
                ' 15, so px grows by 49, and the line runs from 27 to 54 pixels past the starting
                ' px.
                g.DrawLine(pen1b, xx + px - moji2.Length * 16 + 10, yy + 1, xx + px + 5, yy + 1)

                GoTo rrr
            End If
            ' @...@ draws the enclosed text as one string in fonttype1 and advances 16 pixels per
            ' character, with no per-glyph width rules.
            If Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                ytx = st.IndexOf("@")
                moji2 = Strings.Left(st, ytx)
                moji = ""
                For sha = 1 To moji2.Length + 2
                    moji = moji & " "
                Next

                st = st.Remove(0, ytx) & moji

                g.DrawString(moji2, fonttype1, Brushes.Black, xx + px + 3, yy)
                px = px + moji2.Length * 16
                py = py + moji2.Length

                GoTo rrr
            End If
            ' ¢...¢ draws the text with an arc above it. DrawArc starting at 185° and sweeping
            ' 170° traces the upper half of an ellipse 10 pixels tall. The ellipse is 24 pixels
            ' wide for a two-character span and 36 for any other length.
            If Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                ytx = st.IndexOf("¢")
                moji2 = Strings.Left(st, ytx)
                moji = ""
                For sha = 1 To moji2.Length + 2
                    moji = moji & " "
                Next

                st = st.Remove(0, ytx) & moji

                g.DrawString(moji2, fonttype1, Brushes.Black, xx + px + 3, yy)

                If moji2.Length = 2 Then
                    g.DrawArc(pen1b, xx + px + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + px + 8, yy - 2, 36, 10, 185, 170)
                End If

                px = px + moji2.Length * 16
                py = py + moji2.Length

                GoTo rrr
            End If
            ' Æ draws a "+" 2 pixels above and a "-" 8 pixels below the baseline, forming a
            ' plus-minus sign 17 pixels wide.
            If Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + px + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + px + 3, yy + 8)
                px = px + 17
                py = py + 1
                GoTo rrr
            End If
            ' ^ outside a radical draws a small "2" in fonttype2 on the baseline.
            If Strings.Left(st, 1) = "^" Then  '2乗
                g.DrawString("2", fonttype2, Brushes.Black, xx + px + 3, yy)
                px = px + 12
                py = py + 1
                GoTo rrr
            End If
            If Strings.Left(st, 1) = "Ò" Then  '2乗
                g.DrawString("2", fonttype2, Brushes.Black, xx + px + 3, yy - 12)
                px = px + 12
                py = py + 1
                GoTo rrr
            End If

            If Strings.Left(st, 1) = "Ó" Then  '3乗
                g.DrawString("3", fonttype2, Brushes.Black, xx + px + 3, yy - 12)
                px = px + 12
                py = py + 1
                GoTo rrr
            End If
            ' #numerator/denominator# draws a stacked fraction: the numerator at yy-12, the
            ' denominator at yy+11 and the bar at yy+13. The text before "/" becomes moji2 and the
            ' text before the next "#" becomes moji0. Long runs of spaces, including a full-width
            ' space, are appended after each cut so the loop keeps its supply of characters.
            If (Strings.Left(st, 1) = "#") Then '分子分母

                st = st.Remove(0, 1) & "  "
                ytx = st.IndexOf("/")
                moji2 = Strings.Left(st, ytx)
                ' A "#" with no later "/" or closing "#" makes ytx -1, which Strings.Left rejects
                ' with an exception, so the fraction markup must be complete.
                st = st.Remove(0, ytx + 1) & "                   　  "


                ytx = st.IndexOf("#")
                moji0 = Strings.Left(st, ytx)
                st = st.Remove(0, ytx) & "                    　 "

                ' Two pixels of space are left before the fraction.
                px = px + 2

                ' A numerator of "0" prints only "0", and a denominator of exactly "1" prints the
                ' numerator alone on the baseline: "#0/5#" shows 0 and "#7/1#" shows 7.
                If moji2 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + px, yy)
                    px = px + 15
                    py = py + 1
                    GoTo rrr
                End If
                If moji0 = "1" Then
                    g.DrawString(moji2, fonttype1, Brushes.Black, xx + px, yy)
                    px = px + moji2.Length * 15
                    py = py + moji2.ToString.Length
                    GoTo rrr
                End If
                ' When the denominator is longer, the numerator is shifted right by aa1, 7 pixels
                ' per extra denominator character, which is half of the 14-pixel numerator step.
                ' For example, "1" over "12" gives aa1 = 7.
                If moji2.ToString.Length < moji0.ToString.Length Then


                    aa1 = moji0.ToString.Length - moji2.ToString.Length
                    aa1 = aa1 * 7
                    ' lx is the absolute x of the next numerator glyph. aa1 is added only when
                    ' drawing, so p12, w2 and w3 are stored without it.
                    lx = xx + px + 5

                    tensu = 0
                    p12 = 0
                    w2 = 0
                    w4 = 0
                    w3 = 0
                    Dim data2 As String
                    ' Numerator glyphs advance 17 pixels for √, 10 for ^ and 14 for everything
                    ' else. A √ records w2 as the overline start and sets tensu to 6 to mark that
                    ' a root has appeared; after that, any + or - stores its position in w3.
                    For f2 = 0 To moji2.Length - 1

                        data2 = moji2.Substring(f2, 1)
                        If data2 = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, lx + aa1, yy - 12)
                            p12 = lx + 15 + 5
                            lx = lx + 15 + 2
                            tensu = 6
                            w4 = 2
                            w2 = lx
                            ' syo counts the characters from the √ to the end of the numerator;
                            ' the overline drawn below is 15 pixels per such character, less 7.
                            ' For "√3" that is 2 characters and 23 pixels.
                            syo = moji2.Length - moji2.IndexOf("√")
                        Else
                            If data2 = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, lx + aa1, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, lx + aa1, yy - 4)
                                lx = lx + 14
                            Else
                                If data2 = "^" Then  '2乗
                                    g.DrawString("2", fonttype2, Brushes.Black, lx + aa1 + 4, yy - 12)
                                    lx = lx + 10
                                Else
                                    If data2 >= "a" And data2 <= "z" Then

                                        g.DrawString(data2, fonttype3, Brushes.Black, lx + aa1, yy - 12 - 5 + 2)
                                    Else
                                        g.DrawString(data2, fonttype1, Brushes.Black, lx + aa1, yy - 12)
                                    End If
                                    lx = lx + 14
                                End If
                            End If

                        End If
                        If tensu = 6 Then
                            If data2 = "+" Or data2 = "-" Then
                                w3 = lx + 5 - 14
                            End If
                        End If
                    Next

                    ' The overline starts at w2 + aa1, just past the root sign, at yy-11, the top
                    ' of the numerator row.
                    If moji2.IndexOf("√") >= 0 Then

                        g.DrawLine(pen1b, w2 + aa1, yy - 11, w2 + aa1 + (15 * (syo) - 7), yy - 11)
                    End If

                    ' Denominator characters are spaced a fixed 15 pixels apart from xx+px+5.
                    ' Letters use fonttype3 at yy+8; other characters use fonttype1 at yy+11, or
                    ' at yy+15 while ryutuflg is True.
                    For f2 = 0 To moji0.Length - 1
                        data2 = moji0.Substring(f2, 1)
                        If data2 >= "a" And data2 <= "z" Then
                            g.DrawString(data2, fonttype3, Brushes.Black,
                                         xx + px + 5 + (15) * f2, 23 + yy - 12 - 5 + 2)
                        Else

                            If data2 = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black,
                                  xx + px + 5 + (15) * f2, 23 + yy - 12 + 2)
                            Else
                                If data2 = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black,
                                    xx + px + 5 + 15 * (f2), 23 + yy - 8)
                                    ryutuflg = True
                                    ' ß and á draw a √ and then an overline one slot to the right
                                    ' at yy+16, 10 pixels long for ß and 25 for á. ryutuflg stays
                                    ' True for the rest of this call unless a "Ý" marker resets
                                    ' it.
                                    g.DrawLine(pen1b, xx + px + 15 + 15 * (f2 + 1), 25 + yy - 9, xx + px + 15 + 15 * (f2 + 1) + 10, 25 + yy - 9)
                                Else
                                    If data2 = "á" Then
                                        g.DrawString("√", fonttype1, Brushes.Black,
                                        xx + px + 5 + 15 * (f2), 23 + yy - 8)
                                        ryutuflg = True
                                        g.DrawLine(pen1b, xx + px + 15 + 15 * (f2 + 1), 25 + yy - 9, xx + px + 15 + 15 * (f2 + 1) + 25, 25 + yy - 9)
                                    Else
                                        If ryutuflg = False Then
                                            g.DrawString(data2, fonttype1, Brushes.Black,
                                            xx + px + 5 + (15) * f2, 23 + yy - 12)
                                        Else
                                            g.DrawString(data2, fonttype1, Brushes.Black,
                                            xx + px + 5 + (15) * f2, 23 + yy - 8)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' Here the bar and the advance depend only on the denominator length. "#1/12#"
                    ' gives tensu = 2*13 + 5 = 31, a bar from px+5 to px+44, px advancing 43 and
                    ' py by 3.
                    tensu = moji0.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + px + 5, 25 + yy - 12, xx + px + tensu + 13, 25 + yy - 12)
                    px = px + tensu + 7 + 5
                    py = py + moji0.ToString.Length + 1
                Else
                    ' When the numerator is at least as long, the denominator is shifted right by
                    ' 7 pixels per character of difference instead, and the numerator starts at
                    ' the left edge.
                    aa1 = moji2.ToString.Length - moji0.ToString.Length


                    aa1 = aa1 * 7

                    lx = xx + px + 5
                    tensu = 0
                    p12 = 0
                    w2 = 0
                    w4 = 0
                    w3 = 0
                    Dim data2 As String
                    ' In this branch numerator letters sit at yy-17, 2 pixels higher than in the
                    ' other branch, and the overline end is worked out after the loop rather than
                    ' from syo.
                    For f2 = 0 To moji2.Length - 1

                        data2 = moji2.Substring(f2, 1)
                        If data2 = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, lx, yy - 12)
                            p12 = lx + 15 + 5
                            lx = lx + 15 + 2
                            tensu = 6

                            w4 = 2
                        Else

                            If data2 = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, lx, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, lx, yy - 4)
                                lx = lx + 14
                            Else
                                If data2 = "^" Then  '2乗
                                    g.DrawString("2", fonttype2, Brushes.Black, lx + 4, yy - 12)
                                    lx = lx + 10
                                Else
                                    If data2 >= "a" And data2 <= "z" Then
                                        g.DrawString(data2, fonttype3, Brushes.Black, lx, yy - 12 - 5)
                                    Else
                                        g.DrawString(data2, fonttype1, Brushes.Black, lx, yy - 12)
                                    End If
                                    lx = lx + 14
                                End If

                            End If
                        End If

                        If tensu = 6 Then
                            If data2 = "+" Or data2 = "-" Then
                                w3 = lx + 5 - 14

                            End If


                        End If
                    Next

                    ' The root overline runs from p12, 3 pixels past the end of the √ advance, to
                    ' the end of the numerator at lx+5. If a + or - followed the root it stops at
                    ' w3 instead. Trace for "√2+1": p12 = lx0+20 and w3 = lx0+36, so only the "2",
                    ' drawn from lx0+17, is covered.
                    If tensu = 6 Then
                        w2 = lx + 5
                        If w2 > w3 And w3 > 0 Then
                            g.DrawLine(pen1b, p12, yy - 11, w3, yy - 11)

                        Else
                            g.DrawLine(pen1b, p12, yy - 11, w2, yy - 11)

                        End If
                    End If
                    ' w4 moves the denominator 2 pixels further right when the numerator contains
                    ' a root. Otherwise the denominator is offset only by aa1.
                    For f2 = 0 To moji0.Length - 1
                        data2 = moji0.Substring(f2, 1)
                        If data2 >= "a" And data2 <= "z" Then

                            g.DrawString(data2, fonttype3, Brushes.Black,
                             xx + px + 5 + aa1 + w4 + (15) * f2, 23 + yy - 12 - 5 + 2)
                        Else

                            If data2 = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black,
                             xx + px + 5 + aa1 + w4 + (15) * f2, 23 + yy - 12 + 2)
                            Else
                                If data2 = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black,
                                    xx + px + 5 + aa1 + w4 + 15 * (f2), 23 + yy - 8)
                                    ryutuflg = True
                                    g.DrawLine(pen1b, xx + px + 15 + aa1 + w4 + 15 * (f2 + 1), 25 + yy - 9, xx + px + 15 + aa1 + w4 + 15 * (f2 + 1) + 10, 25 + yy - 9)
                                Else
                                    If data2 = "á" Then
                                        g.DrawString("√", fonttype1, Brushes.Black,
                                        xx + px + 5 + aa1 + w4 + 15 * (f2), 23 + yy - 8)
                                        ryutuflg = True
                                        g.DrawLine(pen1b, xx + px + 15 + aa1 + w4 + 15 * (f2 + 1), 25 + yy - 9, xx + px + 15 + aa1 + w4 + 15 * (f2 + 1) + 25, 25 + yy - 9)
                                    Else
                                        If ryutuflg = False Then
                                            g.DrawString(data2, fonttype1, Brushes.Black,
                                             xx + px + 5 + aa1 + w4 + (15) * f2, 23 + yy - 12)
                                        Else
                                            g.DrawString(data2, fonttype1, Brushes.Black,
                                         xx + px + 5 + aa1 + w4 + (15) * f2, 23 + yy - 8)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next

                    ' haba is 14 pixels per numerator character plus 5. The bar runs from px+5 to
                    ' px+haba+7+tensu, where tensu is 6 if a root was drawn. For "#12/3#": haba =
                    ' 33, the bar runs from px+5 to px+40, px advances 40, py grows by 3 and the
                    ' "3" is drawn at xx+px+12.
                    haba = moji2.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + px + 5, 25 + yy - 12, xx + px + haba + 7 + tensu, 25 + yy - 12)
                    px = px + haba + 7 + 5 + tensu - 5
                    py = py + moji2.ToString.Length + 1
                End If


            Else
                ' Any other character is drawn in fonttype1 on the baseline, and LenB decides how
                ' far it advances.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + px, yy)
                ' Equal character and Shift_JIS byte counts mean a one-byte, half-width character:
                ' 14 pixels and 1 added to py. Otherwise the character counts as full-width: 28
                ' pixels and 2 added to py, except that a "°" reaching this branch advances only
                ' 12.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    px = px + 14
                    py = py + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        px = px + 12
                    Else
                        px = px + 28

                    End If
                    py = py + 2
                End If

            End If


' Every branch ends here. A line breaks when py reaches 2*su or px passes 27*su. With su = 35 that
' is 70 half-width units or 945 pixels; with su = 15 it is 30 units or 405 pixels.
rrr:
            If py >= su * 2 Or px > 27 * su Then

                ' If the next character is a Japanese or ASCII comma or period, it is drawn at the
                ' end of the current line instead of starting the next one. Appending a space and
                ' removing the current character, together with the removal below, drops both
                ' characters while keeping the string long enough for the loop.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + px, yy)
                    st = st & " "
                    st = st.Remove(0, 1)

                End If

                tensu = px

                py = 0
                ' A wrap resets both counters and moves down one 40-pixel line. xx is kept, so
                ' every wrapped line starts at the caller's left edge.
                yy = yy + c
                px = 0
            End If

            ' Removes the character just handled; after a span this is the closing marker.
            st = st.Remove(0, 1)
        Next
        pgg.Dispose()
        picc.Dispose()

    End Sub
    ''' <summary>
    ''' Typesets the same markup as gyou2 onto g3 and img3, using nested If/Else instead of GoTo. It
    ''' has no Þ/Ý handling. Radicand letters use fntcc and other radicand text uses fnt, whichever
    ''' font set is active. Denominators have no root markers, so every non-letter denominator
    ''' character uses the standard offset.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim c As Integer
        Dim tensu As Integer
        Dim lx As Integer
        Dim p12 As Integer
        Dim w2 As Integer
        Dim w3 As Integer
        Dim w4 As Integer
        Dim haba As Integer
        Dim aa1 As Integer
        Dim moji As String
        Dim moji2 As String
        Dim moji0 As String

        Dim picc As New Bitmap(50, 100)
        Dim pgg As Graphics = Graphics.FromImage(picc)
        Dim px As Integer
        Dim py As Integer

        c = 40
        yy = 12 + yy
        px = 0
        py = 0


        Dim ytx As Integer
        Dim tr As Integer
        ' Whichever branch runs, the shared wrap check and the single-character removal follow it,
        ' as at rrr in gyou2.
        For tr = 1 To st.Length

            ' Letters a to z are drawn in fonttype3 with the same advances as gyou2: 22 pixels for
            ' m and w, 15 for the rest.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + px, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    px = px + 22
                Else
                    px = px + 15
                End If
                py = py + 1

            Else
                ' $ spans are cut, padded and drawn as one italic string in the same way as gyou2,
                ' at 32 pixels per character.
                If Strings.Left(st, 1) = "$" Then
                    st = st.Remove(0, 1) & "   "
                    ytx = st.IndexOf("$")
                    moji2 = Strings.Left(st, ytx)
                    moji = ""
                    For sha = 1 To moji2.Length + 2
                        moji = moji & " "
                    Next

                    st = st.Remove(0, ytx) & moji

                    g3.DrawString(moji2, fnti, Brushes.Black, xx + px + 3, yy)
                    px = px + moji2.Length * 32
                    py = py + moji2.Length
                Else

                    If Strings.Left(st, 1) = "Ò" Then  '2乗
                        g3.DrawString("2", fonttype2, Brushes.Black, xx + px + 3, yy - 12)
                        px = px + 12
                        py = py + 1
                    Else
                        If Strings.Left(st, 1) = "Ó" Then  '3乗
                            g3.DrawString("3", fonttype2, Brushes.Black, xx + px + 3, yy - 12)
                            px = px + 12
                            py = py + 1
                        Else
                            If Strings.Left(st, 1) = "~" Then
                                g3.DrawString("3", fonttype2, Brushes.Black, xx + px + 3, yy)
                                px = px + 12
                                py = py + 1
                            Else
                                If Strings.Left(st, 1) = "¡" Then
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + px + 3, yy)
                                    px = px + 12
                                    py = py + 1
                                Else
                                    If Strings.Left(st, 1) = "Í" Then  '(

                                        pgg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        pgg.DrawString("(", fonttype1, Brushes.Black, -7, 0)

                                        g3.DrawImage(picc, xx + px + 5, yy - 12, 50, 200)

                                        px = px + 11
                                        py = py + 1
                                    Else
                                        If Strings.Left(st, 1) = "Ì" Then  ')

                                            pgg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            pgg.DrawString(")", fonttype1, Brushes.Black, -4, 0)

                                            g3.DrawImage(picc, xx + px + 3, yy - 12, 50, 200)
                                            px = px + 14 - 5 + 3
                                            py = py + 1
                                        Else
                                            If Strings.Left(st, 1) = "Ú" Then  '{

                                                pgg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                pgg.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                                                g3.DrawImage(picc, xx + px + 5, yy - 12, 50, 200)

                                                px = px + 11
                                                py = py + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ù" Then  '}

                                                    pgg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    pgg.DrawString("}", fonttype1, Brushes.Black, -4, 0)

                                                    g3.DrawImage(picc, xx + px + 3, yy - 12, 50, 200)

                                                    px = px + 14 - 5 + 3
                                                    py = py + 1
                                                Else
                                                    ' In a radical the √ is drawn in fnt and the
                                                    ' per-character advances are 18, 10, 15 or 23 pixels
                                                    ' as in gyou2, but letters are drawn in fntcc and
                                                    ' other characters in fnt.
                                                    If Strings.Left(st, 1) = "&" Then
                                                        st = st.Remove(0, 1) & "   "
                                                        ytx = st.IndexOf("&")
                                                        moji2 = Strings.Left(st, ytx)
                                                        moji = ""
                                                        For sha = 1 To moji2.Length + 2
                                                            moji = moji & " "
                                                        Next
                                                        st = st.Remove(0, ytx) & moji

                                                        g3.DrawString("√", fnt, Brushes.Black, xx + px + 3, yy)
                                                        px = px + 19
                                                        py = py + 1
                                                        moji0 = moji2

                                                        For tt = 1 To moji2.Length
                                                            If Strings.Left(moji0, 1) >= "a" And Strings.Left(moji0, tr) < "{" Then

                                                                g3.DrawString(Strings.Left(moji0, 1), fntcc, Brushes.Black, xx + px, yy - 6 + 3)

                                                                If Strings.Left(moji0, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                    px = px + 18
                                                                Else
                                                                    px = px + 18
                                                                End If
                                                                py = py + 1
                                                            Else
                                                                If Strings.Left(moji0, 1) = "^" Then  '2乗
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + px, yy)
                                                                    px = px + 10
                                                                    py = py + 1
                                                                Else
                                                                    If Strings.Left(moji0, 1) >= "'" And Strings.Left(moji0, 1) < ":" Then
                                                                        g3.DrawString(Strings.Left(moji0, 1), fnt, Brushes.Black, xx + px, yy - 6 + 7)
                                                                        px = px + 15
                                                                        py = py + 1
                                                                    Else
                                                                        g3.DrawString(Strings.Left(moji0, 1), fnt, Brushes.Black, xx + px, yy - 6 + 7)
                                                                        px = px + 23
                                                                        py = py + 1
                                                                    End If
                                                                End If

                                                            End If
                                                            moji0 = moji0.Remove(0, 1)
                                                        Next
                                                        g3.DrawLine(pen1b, xx + px - moji2.Length * 16 + 10, yy + 1, xx + px + 5, yy + 1)

                                                    Else
                                                        If Strings.Left(st, 1) = "@" Then
                                                            st = st.Remove(0, 1) & "   "
                                                            ytx = st.IndexOf("@")
                                                            moji2 = Strings.Left(st, ytx)
                                                            moji = ""
                                                            For sha = 1 To moji2.Length + 2
                                                                moji = moji & " "
                                                            Next

                                                            st = st.Remove(0, ytx) & moji

                                                            g3.DrawString(moji2, fonttype1, Brushes.Black, xx + px + 3, yy)
                                                            px = px + moji2.Length * 16
                                                            py = py + moji2.Length
                                                        Else
                                                            If Strings.Left(st, 1) = "¢" Then
                                                                st = st.Remove(0, 1) & "   "
                                                                ytx = st.IndexOf("¢")
                                                                moji2 = Strings.Left(st, ytx)
                                                                moji = ""
                                                                For sha = 1 To moji2.Length + 2
                                                                    moji = moji & " "
                                                                Next

                                                                st = st.Remove(0, ytx) & moji

                                                                g3.DrawString(moji2, fonttype1, Brushes.Black, xx + px + 3, yy)
                                                                If moji2.Length = 2 Then
                                                                    g3.DrawArc(pen1b, xx + px + 8, yy - 2, 24, 10, 185, 170)
                                                                Else
                                                                    g3.DrawArc(pen1b, xx + px + 8, yy - 2, 36, 10, 185, 170)
                                                                End If
                                                                px = px + moji2.Length * 16
                                                                py = py + moji2.Length
                                                            Else
                                                                If Strings.Left(st, 1) = "Æ" Then
                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + px + 3, yy - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + px + 3, yy + 8)
                                                                    px = px + 17
                                                                    py = py + 1
                                                                Else
                                                                    If Strings.Left(st, 1) = "^" Then  '2乗
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + px + 3, yy)
                                                                        px = px + 12
                                                                        py = py + 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Ò" Then  '2乗
                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + px + 3, yy - 12)
                                                                            px = px + 12
                                                                            py = py + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "Ó" Then  '3乗
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + px + 3, yy - 12)
                                                                                px = px + 12
                                                                                py = py + 1
                                                                            Else
                                                                                ' Fraction cutting and layout follow gyou2. The "0"
                                                                                ' numerator and "1" denominator cases are ElseIf
                                                                                ' arms, so they and the two layout cases exclude
                                                                                ' each other.
                                                                                If (Strings.Left(st, 1) = "#") Then '分子分母

                                                                                    st = st.Remove(0, 1) & "  "
                                                                                    ytx = st.IndexOf("/")
                                                                                    moji2 = Strings.Left(st, ytx)
                                                                                    st = st.Remove(0, ytx + 1) & "                   　  "


                                                                                    ytx = st.IndexOf("#")
                                                                                    moji0 = Strings.Left(st, ytx)
                                                                                    st = st.Remove(0, ytx) & "                    　 "

                                                                                    px = px + 2

                                                                                    If moji2 = "0" Then
                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + px, yy)
                                                                                        px = px + 15
                                                                                        py = py + 1
                                                                                    ElseIf moji0 = "1" Then
                                                                                        g3.DrawString(moji2, fonttype1, Brushes.Black, xx + px, yy)
                                                                                        px = px + moji2.Length * 15
                                                                                        py = py + moji2.ToString.Length
                                                                                    ElseIf moji2.ToString.Length < moji0.ToString.Length Then


                                                                                        aa1 = moji0.ToString.Length - moji2.ToString.Length
                                                                                        aa1 = aa1 * 7
                                                                                        lx = xx + px + 5

                                                                                        tensu = 0
                                                                                        p12 = 0
                                                                                        w2 = 0
                                                                                        w4 = 0
                                                                                        w3 = 0
                                                                                        Dim data2 As String
                                                                                        For f2 = 0 To moji2.Length - 1

                                                                                            data2 = moji2.Substring(f2, 1)
                                                                                            If data2 = "√" Then
                                                                                                g3.DrawString("√", fonttype1, Brushes.Black, lx + aa1, yy - 12)
                                                                                                p12 = lx + 15 + 5
                                                                                                lx = lx + 15 + 2
                                                                                                tensu = 6
                                                                                                w4 = 2
                                                                                                w2 = lx
                                                                                            Else
                                                                                                If data2 = "Æ" Then
                                                                                                    g3.DrawString("+", fonttype1, Brushes.Black, lx + aa1, yy - 14)
                                                                                                    g3.DrawString("-", fonttype1, Brushes.Black, lx + aa1, yy - 4)
                                                                                                    lx = lx + 14
                                                                                                Else
                                                                                                    If data2 = "^" Then  '2乗
                                                                                                        g3.DrawString("2", fonttype2, Brushes.Black, lx + aa1 + 4, yy - 12)
                                                                                                        lx = lx + 10
                                                                                                    Else
                                                                                                        If data2 >= "a" And data2 <= "z" Then

                                                                                                            g3.DrawString(data2, fonttype3, Brushes.Black, lx + aa1, yy - 12 - 5 + 2)
                                                                                                        Else
                                                                                                            g3.DrawString(data2, fonttype1, Brushes.Black, lx + aa1, yy - 12)
                                                                                                        End If
                                                                                                        lx = lx + 14
                                                                                                    End If
                                                                                                End If

                                                                                            End If
                                                                                            If tensu = 6 Then
                                                                                                If data2 = "+" Or data2 = "-" Then
                                                                                                    w3 = lx + 5 - 14
                                                                                                End If
                                                                                            End If
                                                                                        Next

                                                                                        If moji2.IndexOf("√") >= 0 Then
                                                                                            ' Here the overline length is computed inline: 15
                                                                                            ' pixels per character from the √ to the end of the
                                                                                            ' numerator, less 7.
                                                                                            g3.DrawLine(pen1b, w2 + aa1, yy - 11, w2 + aa1 + (15 * (moji2.Length - moji2.IndexOf("√")) - 7), yy - 11)
                                                                                        End If
                                                                                        For f2 = 0 To moji0.Length - 1
                                                                                            data2 = moji0.Substring(f2, 1)
                                                                                            If data2 >= "a" And data2 <= "z" Then
                                                                                                g3.DrawString(data2, fonttype3, Brushes.Black,
                                                                                                              xx + px + 5 + (15) * f2, 23 + yy - 12 - 5 + 2)
                                                                                            Else
                                                                                                g3.DrawString(data2, fonttype1, Brushes.Black,
                                                                                                              xx + px + 5 + (15) * f2, 23 + yy - 12)
                                                                                            End If
                                                                                        Next
                                                                                        tensu = moji0.ToString.Length * 13 + 5
                                                                                        g3.DrawLine(pen1b, xx + px + 5, 25 + yy - 12, xx + px + tensu + 13, 25 + yy - 12)
                                                                                        px = px + tensu + 7 + 5
                                                                                        py = py + moji0.ToString.Length + 1

                                                                                    Else
                                                                                        ' When the numerator is at least as long, the
                                                                                        ' denominator is shifted right by 7 pixels per
                                                                                        ' character of difference, plus w4 when a root
                                                                                        ' appears.
                                                                                        aa1 = moji2.ToString.Length - moji0.ToString.Length


                                                                                        aa1 = aa1 * 7

                                                                                        lx = xx + px + 5
                                                                                        tensu = 0
                                                                                        p12 = 0
                                                                                        w2 = 0
                                                                                        w4 = 0
                                                                                        w3 = 0
                                                                                        Dim data2 As String
                                                                                        For f2 = 0 To moji2.Length - 1

                                                                                            data2 = moji2.Substring(f2, 1)
                                                                                            If data2 = "√" Then
                                                                                                g3.DrawString("√", fonttype1, Brushes.Black, lx, yy - 12)
                                                                                                p12 = lx + 15 + 5
                                                                                                lx = lx + 15 + 2
                                                                                                tensu = 6

                                                                                                w4 = 2
                                                                                            Else

                                                                                                If data2 = "Æ" Then
                                                                                                    g3.DrawString("+", fonttype1, Brushes.Black, lx, yy - 14)
                                                                                                    g3.DrawString("-", fonttype1, Brushes.Black, lx, yy - 4)
                                                                                                    lx = lx + 14
                                                                                                Else
                                                                                                    If data2 = "^" Then  '2乗
                                                                                                        g3.DrawString("2", fonttype2, Brushes.Black, lx + 4, yy - 12)
                                                                                                        lx = lx + 10
                                                                                                    Else
                                                                                                        If data2 >= "a" And data2 <= "z" Then
                                                                                                            g3.DrawString(data2, fonttype3, Brushes.Black, lx, yy - 12 - 5 + 2)
                                                                                                        Else
                                                                                                            g3.DrawString(data2, fonttype1, Brushes.Black, lx, yy - 12)
                                                                                                        End If
                                                                                                        lx = lx + 14
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                            If tensu = 6 Then
                                                                                                If data2 = "+" Or data2 = "-" Then
                                                                                                    w3 = lx + 5 - 14
                                                                                                End If
                                                                                            End If
                                                                                        Next
                                                                                        If tensu = 6 Then
                                                                                            w2 = lx + 5
                                                                                            If w2 > w3 And w3 > 0 Then
                                                                                                g3.DrawLine(pen1b, p12, yy - 11, w3, yy - 11)
                                                                                            Else
                                                                                                g3.DrawLine(pen1b, p12, yy - 11, w2, yy - 11)
                                                                                            End If
                                                                                        End If
                                                                                        ' Denominator characters are either letters in
                                                                                        ' fonttype3 or anything else in fonttype1 at yy+11;
                                                                                        ' ^, ß and á get no special drawing here.
                                                                                        For f2 = 0 To moji0.Length - 1
                                                                                            data2 = moji0.Substring(f2, 1)
                                                                                            If data2 >= "a" And data2 <= "z" Then
                                                                                                g3.DrawString(data2, fonttype3, Brushes.Black,
                                                                                                              xx + px + 5 + aa1 + w4 + (15) * f2, 23 + yy - 12 - 5 + 2)
                                                                                            Else
                                                                                                g3.DrawString(data2, fonttype1, Brushes.Black,
                                                                                                              xx + px + 5 + aa1 + w4 + (15) * f2, 23 + yy - 12)
                                                                                            End If
                                                                                        Next
                                                                                        haba = moji2.ToString.Length * 14 + 5
                                                                                        g3.DrawLine(pen1b, xx + px + 5, 25 + yy - 12, xx + px + haba + 7 + tensu, 25 + yy - 12)
                                                                                        px = px + haba + 7 + 5 + tensu - 5
                                                                                        py = py + moji2.ToString.Length + 1

                                                                                    End If

                                                                                Else
                                                                                    ' Any other character takes the same LenB-based
                                                                                    ' widths as in gyou2: 14, 28, or 12 for "°".
                                                                                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + px, yy)
                                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                        px = px + 14
                                                                                        py = py + 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "°" Then
                                                                                            px = px + 12
                                                                                        Else
                                                                                            px = px + 28

                                                                                        End If
                                                                                        py = py + 2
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
            ' The wrap limits and the rule that keeps punctuation on the current line are the same
            ' as in gyou2, applied to g3.
            If py >= su * 2 Or px > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + px, yy)
                    st = st & " "
                    st = st.Remove(0, 1)

                End If

                tensu = px

                py = 0
                yy = yy + c
                px = 0

            End If

            st = st.Remove(0, 1)
        Next
        pgg.Dispose()
        picc.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the whole worksheet. It picks fonts, copies Form31's data, clears img, draws the two
    ''' titles and optional name boxes, and lays out six problems in the top half and six with
    ''' answers 1040 pixels lower. It then shows img in PictureBox1.
    ''' </summary>
    Private Sub Form33_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Form31.RadioButton1 chooses the bold font set. gyou2's pixel advances are fixed numbers,
        ' so bold changes the weight of the glyphs but not their spacing.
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
        Dim fentu1 As String
        Dim fentu2 As String
        Dim fentu3 As String
        Dim fentu4 As String

        Dim fnc As Integer
        Dim bai As Integer
        Dim ky As Integer

        ' w1 holds each backslash position in turn while a layout-4 problem is split. w2 shifts
        ' the answer copy horizontally.
        Dim w1 As Integer
        Dim w2 As Integer


        ' Copies indices 0 to 100 of each Form31 array. mondai(0) is drawn as the lead line and
        ' mondai(1) to mondai(6) as the problems.
        For i = 0 To 100

            mondai(i) = Form31.mondai(i)
            moniti(i) = Form31.moniti(i)
            monstkota(i) = Form31.monstkota(i)
            monkotas(i) = Form31.monkotas(i)
        Next


        ' Layout 2 is drawn exactly like layout 1.
        If moniti(1) = 2 Then moniti(1) = 1
        ' Fills img with white before anything else is drawn, because gyou2 paints only glyphs,
        ' never a background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 selects a title made of "小テスト" and TextBox1's text at x 190; otherwise
        ' TextBox2's text is drawn at x 100.
        If Form31.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form31.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form31.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)

        End If

        ' RadioButton3 adds a name box: the label at (800, 50) inside a 550x60 rectangle at (740,
        ' 30).
        If Form31.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)

        End If
        ' fnc is the vertical offset of the answer half: 1040 of the 1940-pixel height. bai here
        ' is the 70-pixel indent of the answer lines, not a brace height.
        fnc = 1040
        bai = 70

        If Form31.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form31.TextBox1.Text & "解答", fonttype4, Brushes.Black,
                190, 10 + fnc)
        Else
            g.DrawString(Form31.TextBox2.Text & "解答", fonttype4, Brushes.Black,
                100, 10 + fnc)

        End If

        If Form31.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + fnc)
            g.DrawRectangle(pen1b, 740, 30 + fnc, 550, 60)
        End If


        ' In layout 1, mondai(0) wraps at 20 full-width characters and the problems go in a
        ' two-column grid. Odd ia uses x 0 and y 125*ia + 25; even ia uses x 650 and y 125*ia -
        ' 100. So (1) and (2) share y 150, (3) and (4) y 400, and (5) and (6) y 650.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)

            For ia = 1 To 6
                If ia Mod 2 = 0 Then
                    ' The label is "(", the number in full-width digits from StrConv with vbWide,
                    ' ")" and two spaces. "(２)  " therefore adds 1 + 2 + 1 + 2 = 6 to gyou2's py.
                    gyou2(650, 125 * ia - 100, "(" & StrConv(ia.ToString, vbWide) & ")  " & mondai(ia), 30)
                Else
                    gyou2(0, 125 * ia + 125 - 100, "(" & StrConv(ia.ToString, vbWide) & ")  " & mondai(ia), 30)
                End If
            Next
        End If
        ' The answer half repeats the grid 1040 pixels lower with 35-character lines. It then adds
        ' up to three answer lines from monstkota(ia), monstkota(ia+10) and monstkota(ia+20), each
        ' prefixed with "=", indented 70 pixels and placed 50, 100 and 150 pixels below the
        ' problem. Empty entries are skipped, and a Nothing entry equals "" in Visual Basic, so it
        ' is skipped too.
        If moniti(1) = 1 Then
            gyou2(0, 90 + fnc, mondai(0), 20)

            For ia = 1 To 6
                If ia Mod 2 = 0 Then
                    gyou2(650, 125 * ia + fnc - 100, "(" & StrConv(ia.ToString, vbWide) & ")  " & mondai(ia), 35)
                    If monstkota(ia) <> "" Then
                        gyou2(bai + 650, 125 * ia + fnc - 100 + 50, "=" & monstkota(ia), 35)
                    End If
                    If monstkota(ia + 10) <> "" Then
                        gyou2(bai + 650, 125 * ia + fnc + 50 - 100 + 50, "=" & monstkota(ia + 10), 35)
                    End If
                    If monstkota(ia + 20) <> "" Then
                        gyou2(bai + 650, 125 * ia + fnc + 100 - 100 + 50, "=" & monstkota(ia + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * ia + 125 + fnc - 100, "(" & StrConv(ia.ToString, vbWide) & ")  " & mondai(ia), 35)
                    If monstkota(ia) <> "" Then
                        gyou2(bai, 125 * ia + 125 + fnc - 100 + 50, "=" & monstkota(ia), 35)
                    End If
                    If monstkota(ia + 10) <> "" Then
                        gyou2(bai, 125 * ia + 125 + fnc + 50 - 100 + 50, "=" & monstkota(ia + 10), 35)
                    End If
                    If monstkota(ia + 20) <> "" Then
                        gyou2(bai, 125 * ia + 125 + fnc + 100 - 100 + 50, "=" & monstkota(ia + 20), 35)
                    End If
                End If
            Next
        End If

        fnc = 0
        ' ky lengthens every layout-4 fraction bar by 30 pixels when moniti(10) is 3.
        If moniti(10) = 3 Then
            ky = 30
        Else
            ky = 0
        End If


        ' In layout 4, each problem string holds three parts separated by "\", split into fentu1,
        ' fentu2 and fentu3. A string with fewer than two backslashes makes IndexOf return -1 and
        ' Substring throw, so this layout needs both separators.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)

            For ia = 1 To 6
                fentu1 = ""
                fentu2 = ""
                fentu3 = ""
                fentu4 = mondai(ia)
                w1 = fentu4.IndexOf("\")
                fentu1 = fentu4.Substring(0, w1)
                fentu4 = fentu4.Substring(w1 + 1)
                w1 = fentu4.IndexOf("\")
                fentu2 = fentu4.Substring(0, w1)
                fentu3 = fentu4.Substring(w1 + 1)

                ' The parts are placed around a bar: fentu1 at x+140 on the upper row, fentu2 at
                ' x+100 and fentu3 at x+140 on the lower row, and the bar at y+72. For (1) the
                ' label is at (0, 150), fentu1 at (140, 150), fentu2 at (100, 180), fentu3 at
                ' (140, 180), and the bar runs from 100 to 280 at y 222 when ky is 0.
                If ia Mod 2 = 0 Then
                    gyou2(650, 125 * ia + fnc - 100, "(" & StrConv(ia.ToString, vbWide) & ")", 35)
                    gyou2(650 + 100, 125 * ia + fnc - 100 + 30, fentu2, 15)

                    gyou2(650 + 100 + 40, 125 * ia + fnc - 100, fentu1, 15)
                    gyou2(650 + 100 + 40, 125 * ia + fnc - 100 + 30, fentu3, 15)
                    ' For even ia the bar runs from x 750 to 930 + ky. For (2) it lies at y 222,
                    ' level with the bar of (1).
                    g.DrawLine(pen1b, 650 + 100, 125 * ia + fnc - 100 + 72, 650 + 100 + 280 - 100 + ky, 125 * ia + fnc - 100 + 72)

                Else
                    gyou2(0, 125 * ia + 125 + fnc - 100, "(" & StrConv(ia.ToString, vbWide) & ")", 35)
                    gyou2(100, 125 * ia + 125 - 100 + fnc + 30, fentu2, 15)

                    gyou2(100 + 40, 125 * ia + 125 - 100 + fnc, fentu1, 15)
                    gyou2(100 + 40, 125 * ia + 125 - 100 + fnc + 30, fentu3, 15)
                    g.DrawLine(pen1b, 100, 125 * ia + 125 - 100 + 72, 100 + 280 - 100 + ky, 125 * ia + 125 - 100 + 72)

                End If
            Next

        End If

        ' w2 stays 0, so the answer copy keeps the problem half's x positions; fnc moves it down
        ' to the answer half.
        w2 = 0
        fnc = 1040
        If moniti(1) = 4 Then
            gyou2(0, 90 + fnc, mondai(0), 20)

            For ia = 1 To 6
                fentu1 = ""
                fentu2 = ""
                fentu3 = ""
                fentu4 = mondai(ia)
                w1 = fentu4.IndexOf("\")
                fentu1 = fentu4.Substring(0, w1)
                fentu4 = fentu4.Substring(w1 + 1)
                w1 = fentu4.IndexOf("\")
                fentu2 = fentu4.Substring(0, w1)
                fentu3 = fentu4.Substring(w1 + 1)


                If ia Mod 2 = 0 Then
                    ' The answer copy places the label and the three parts at the same positions
                    ' as the problem half, shifted by fnc and w2.
                    gyou2(650 + w2, 125 * ia + fnc - 100, "(" & StrConv(ia.ToString, vbWide) & ")", 35)
                    gyou2(650 + w2 + 100, 125 * ia + fnc - 100 + 30, fentu2, 15)
                    gyou2(650 + w2 + 100 + 40, 125 * ia + fnc - 100, fentu1, 15)
                    gyou2(650 + w2 + 100 + 40, 125 * ia + fnc - 100 + 30, fentu3, 15)
                    g.DrawLine(pen1b, 650 + w2 + 100, 125 * ia + fnc - 100 + 72, 650 + w2 + 100 + 180 + ky, 125 * ia + fnc - 100 + 72)
                    ' monkotas(ia) is passed y+60, which gyou2 moves to y+72, the bar's height, so
                    ' the answer text starts on the bar under the parts.
                    gyou2(650 + w2 + 100 + 40, 125 * ia + fnc - 100 + 60, monkotas(ia), 15)
                Else
                    gyou2(0 + w2, 125 * ia + 125 + fnc - 100, "(" & StrConv(ia.ToString, vbWide) & ")", 35)
                    gyou2(100 + w2, 125 * ia + 125 - 100 + fnc + 30, fentu2, 15)
                    gyou2(100 + w2 + 40, 125 * ia + 125 - 100 + fnc, fentu1, 15)
                    gyou2(100 + w2 + 40, 125 * ia + 125 - 100 + fnc + 30, fentu3, 15)
                    g.DrawLine(pen1b, 100 + w2, 125 * ia + fnc + 125 - 100 + 72, 100 + w2 + 180 + ky, 125 * ia + fnc + 125 - 100 + 72)
                    gyou2(100 + w2 + 40, 125 * ia + fnc + 125 - 100 + 60, monkotas(ia), 15)
                End If
            Next
        End If

        ' Assigning img makes PictureBox1 show the bitmap itself; pd_PrintPage and
        ' PictureBox1_Click both read it back through PictureBox1.Image.
        PictureBox1.Image = img
    End Sub


    ''' <summary>
    ''' Asks before copying the shown bitmap to the clipboard. Passing True as the second argument
    ''' keeps the data on the clipboard after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show(
            "クリックボードにコピーしますか？",
            "",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Information)
        '結果に応じて、処理を行う
        If result = DialogResult.Yes Then
            Dim pb As System.Windows.Forms.PictureBox =
                PictureBox1
            ' When no image is shown, nothing is copied, but the confirmation message below still
            ' appears.
            If Not pb.Image Is Nothing Then
                System.Windows.Forms.Clipboard.SetDataObject(
                    pb.Image, True)
            End If
            pb = Nothing
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
