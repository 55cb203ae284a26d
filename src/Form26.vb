' Composes a two-part worksheet image and lets the user print it or copy it to the clipboard. On
' load, the form reads the problem strings, their answers, the six chosen problem numbers and the
' layout options from Form21, and picks one of two font sets. It then paints a question sheet in
' the upper part of img and an answer sheet starting 1040 pixels lower. Text goes through gyou2,
' which walks a string of marker characters and draws plain text, fractions, root signs, stacked
' signs and tall brackets, wrapping lines as it goes. The finished img is put in PictureBox1, and
' both the print handler and the clipboard copy read it from there, so Form26_Load must have run
' first.
Imports System.Drawing.Printing

Public Class Form26
    Inherits Form
    Dim memoryImage As Bitmap
    ''' <summary>
    ''' Public 1310 × 1940 bitmap, the same size as img, with gc as its drawing surface. Being
    ''' Public, both can be reached through the form instance.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' The page being composed, 1310 pixels wide and 1940 high. The question sheet is drawn from y
    ''' = 0 and the answer sheet from y = 1040 (k2 in Form26_Load). g is its Graphics; gyou2, gkakko
    ''' and Form26_Load all draw through it, and Form26_Load finally hands img to PictureBox1.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' A separate 300 × 600 surface. gyou23 and kakko draw through g3 rather than g, so their
    ''' output lands here and not on img, which is what PictureBox1 shows and what gets printed.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Fixed fonts. Most text in gyou2 goes through the fonttype1 to fonttype4 choices made in
    ''' Form26_Load, but some branches use these fonts directly: fnti for the $ span, fnt for the
    ''' root sign of the &amp; span, fntt for the small 2 drawn by ^ inside that span, and fntcc and
    ''' fnt for the content of gyou23's &amp; span.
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
    ''' pen1b, a one-pixel black pen, draws every line and arc in this class: fraction bars, root
    ''' overlines, the arc of the ¢ span, the mode 4 rules and the name box.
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
    ''' Filled from Form21 in Form26_Load, slots 0 to 100 (101 slots each, because VB array bounds
    ''' are inclusive). moniti(1) picks the layout mode, and moniti(10) = 3 lengthens the mode 4
    ''' rules by 30 pixels. mondai holds the problem strings, with mondai(0) drawn as the heading.
    ''' monstkota holds up to three answer lines per problem at offsets 0, +10 and +20, and monkotas
    ''' holds one answer per problem for mode 4. mondai has 121 slots, but only 0 to 100 are copied.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' The four active fonts, chosen in Form26_Load from RadioButton1 on Form21. fonttype1 is for
    ''' ordinary characters, fonttype2 for the small digits, fonttype3 for lowercase Latin letters
    ''' and fonttype4 for the sheet titles. They stay Nothing until Form26_Load assigns them, and
    ''' DrawString rejects a null font, so gyou2 and gyou23 must not run before that point.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Counts the bytes stTarget takes in the Shift_JIS encoding. gyou2 and gyou23 compare this
    ''' count with the character count to tell single-byte characters from double-byte ones: "A"
    ''' gives 1 for both, while "あ" has length 1 but a byte count of 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    '独自定義の RIGHT関数
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Returns the last iLength characters, or the whole string when iLength is longer. For
        ' example, sRight("abcdef", 2) gives "ef" and sRight("ab", 5) gives "ab". iLength must not
        ' be negative, because Substring would then start past the end and throw, and stTarget
        ' must not be Nothing.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function


    '独自定義の LEFT関数
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Returns the first iLength characters, clamped to the string: sLeft("abcdef", 2) gives
        ' "ab" and sLeft("ab", 5) gives "ab". A negative iLength makes Substring throw, and
        ' stTarget must not be Nothing.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Runs two dialogs in a fixed order, printer choice and then page setup, and prints only when
    ''' both return OK; cancelling either one prints nothing. A new PrintDocument is built on each
    ''' click, so pd_PrintPage is attached exactly once to each document.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'PrintDocumentオブジェクトを作成する 
        Dim pd As New PrintDocument()
        '印刷ページが必要になったときに発生するイベントハンドラを追加 
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        'PrintDialogクラスのインスタンスを作成 
        Dim dlg As New PrintDialog()
        '印刷するドキュメントとしてPrintDocumentを指定 
        dlg.Document = pd

        'PageSetupDialogクラスのインスタンスを作成 
        Dim pdlg As New PageSetupDialog()
        '印刷するドキュメントとしてPrintDocumentを指定 
        pdlg.Document = pd
        '余白の設定がされているようにする 
        pdlg.PageSettings.Margins.Top = 150
        ' Margins are in hundredths of an inch, so 150 is 1.5 inches on each side. Because
        ' pdlg.Document is pd, pdlg.PageSettings refers to the document's default page settings,
        ' which is where e.MarginBounds in pd_PrintPage gets these values. The user can still
        ' change them in the page setup dialog before printing.
        pdlg.PageSettings.Margins.Bottom = 150
        pdlg.PageSettings.Margins.Right = 150
        pdlg.PageSettings.Margins.Left = 150

        If dlg.ShowDialog() = DialogResult.OK Then
            If pdlg.ShowDialog() = DialogResult.OK Then
                ' Print raises PrintPage, which scales the whole image to fit the margin
                ' rectangle on a single page, keeping its proportions. On A4 portrait that
                ' rectangle is 527 × 869 hundredths of an inch, proportionally narrower than
                ' 1310 × 1940, so the picture fills its width. PictureBox1.Image must be set;
                ' Form26_Load sets it.
                pd.Print()
            End If
        End If
    End Sub

    '印刷するときに発生するイベントハンドラ 
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        '余白を除いた印刷可能範囲を取得 
        Dim rect As Rectangle = e.MarginBounds
        ' The image comes from PictureBox1 rather than straight from img, so whatever the box
        ' currently shows is what prints. It must not be Nothing, or pimg.Width throws.
        Dim pimg As Image = PictureBox1.Image
        ' Taking the smaller ratio keeps the whole image inside the margins without distortion.
        ' The / operator on two Integers yields a Double in VB, so nothing is truncated before
        ' Math.Min. With the 527 × 869 area: 527 / 1310 ≈ 0.402 and 869 / 1940 ≈ 0.448, so scale ≈
        ' 0.402 and the printed image is 527 × 780.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        ' Only width and height shrink. X and Y stay at the top-left margin corner, so any spare
        ' space ends up to the right of or below the picture rather than being split around it.
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        '印刷可能範囲を使用して画像を印刷 
        e.Graphics.DrawImage(PictureBox1.Image, rect)
        '次のページがないことを知らせる 
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a "{" stretched to a chosen height on g3. The glyph is first rendered at natural size
    ''' into a white 30 × 60 scratch bitmap, then drawn into a box 30 wide and bai pixels tall; bai
    ''' = 120, for example, doubles its height. The box starts 10 pixels left of and 13 pixels above
    ''' (xx, yy), and its white background paints over anything drawn earlier in that box.
    ''' </summary>
    Public Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim symbolbmp As New Bitmap(30, 60)
        Dim symbolg As Graphics = Graphics.FromImage(symbolbmp)
        symbolg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        symbolg.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(symbolbmp, xx - 10, yy - 13, 30, bai)
        symbolg.Dispose()
        symbolbmp.Dispose()
    End Sub
    ''' <summary>
    ''' Same stretched-brace drawing as kakko, but onto g, so the brace lands on img, the page that
    ''' is shown and printed.
    ''' </summary>
    Public Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim symbolbmp As New Bitmap(30, 60)
        Dim symbolg As Graphics = Graphics.FromImage(symbolbmp)
        symbolg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        symbolg.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(symbolbmp, xx - 10, yy - 13, 30, bai)
        symbolg.Dispose()
        symbolbmp.Dispose()
    End Sub

    ''' <summary>
    ''' Draws one block of marked-up text on img, starting at (xx, yy + 12) and wrapping as it goes.
    ''' Each pass looks at the first character of st and removes it at the end; marker characters
    ''' switch to special drawing. Multi-character spans are cut out of st and replaced by trailing
    ''' spaces, so the pass count fixed at entry still fits. m is the horizontal pen offset in
    ''' pixels and k a width count in half-width units. A line breaks when k reaches 2 × su or m
    ''' passes 27 × su, and each new line is sz = 40 pixels lower.
    ''' </summary>
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim k As Integer
        Dim n As Integer
        Dim m As Integer
        Dim sz As Integer
        Dim time As Integer
        Dim k1 As Integer
        Dim nn As Integer
        Dim sx As Integer
        Dim rootflg As Integer
        Dim m1 As Integer
        Dim m2 As Integer
        Dim m3 As Integer
        Dim m4 As Integer
        Dim rootx As Integer
        Dim rootlen As Integer
        Dim temp As String
        Dim temp2 As String
        Dim sttemp As String
        ' Scratch surface for bracket glyphs. Each bracket is drawn at natural size into this 50 ×
        ' 100 bitmap and then stretched to 50 × 200 on the page, doubling its height. It is reused
        ' for every bracket in the string and disposed after the loop.
        Dim symbolbmp As New Bitmap(50, 100)
        Dim symbolg As Graphics = Graphics.FromImage(symbolbmp)
        ' root is switched by the Þ and Ý markers and set by ß and á in a fraction's lower part.
        ' While it is True, plain lower-part characters are drawn 4 pixels lower. It keeps its
        ' value for the rest of the string, not just the current fraction.
        Dim root As Boolean = False
        sz = 40
        ' The 12-pixel shift sets the baseline used throughout. Fraction upper parts are placed at
        ' yy - 12, lower parts at yy + 11 and the bar at yy + 13, all relative to this value.
        yy = 12 + yy
        m = 0
        k = 0

        ' VB evaluates st.Length once, before the first pass, so the loop runs exactly as many
        ' times as st had characters on entry, even though the span branches rewrite st. Each span
        ' branch pads st with spaces so that it never runs empty before the last pass; otherwise
        ' st.Remove(0, 1) at the bottom would throw on an empty string.
        For i As Integer = 1 To st.Length
            ' Þ and Ý only switch root on or off. They draw nothing and leave m and k unchanged,
            ' though each still uses up one pass.
            If Strings.Left(st, 1) = "Þ" Then
                root = True

            Else
                If Strings.Left(st, 1) = "Ý" Then
                    root = False

                Else
                    ' Lowercase Latin letters are drawn in fonttype3, 4 pixels above the
                    ' plain-text position (yy - 6 + 2). m and w get 22 pixels and every other
                    ' letter 15, and each letter counts as one width unit, so the pixel total, not
                    ' the unit count, reflects the wider letters.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                        '変数の値の表示
                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + m, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then

                            m = m + 22
                        Else
                            m += 15
                        End If
                        k = k + 1
                    Else
                        ' A "$…$" span is drawn as one string in the italic fnti. For st =
                        ' "$ab$c", the first Remove leaves "ab$c   ", so time = 2 and temp = "ab".
                        ' Removing temp and appending temp.Length + 2 = 4 spaces leaves "$c
                        ' "; the closing $ is then dropped by the Remove at the bottom of the
                        ' pass, and the next pass sees "c". A closing $ must be present, because
                        ' IndexOf would return -1 and Strings.Left would throw.
                        If Strings.Left(st, 1) = "$" Then
                            '変数の値の表示
                            st = st.Remove(0, 1) + "   "
                            time = st.IndexOf("$")
                            temp = Strings.Left(st, time)
                            temp2 = ""
                            For i2 As Integer = 1 To temp.Length + 2
                                temp2 = temp2 + " "
                            Next
                            ' The appended spaces are reached on the last passes, where the
                            ' plain-character branch draws them like any other single-byte
                            ' character. Each one moves m by 14 and k by 1, so they can still
                            ' trigger a wrap at the very end of the string.
                            st = st.Remove(0, time) + temp2
                            g.DrawString(temp, fnti, Brushes.Black, xx + m + 3, yy)
                            ' The pen moves 32 pixels per character while k grows by only one, so
                            ' a long $ span usually reaches the 27 × su pixel limit well before
                            ' the unit limit. Five characters add 160 pixels but only 5 units.
                            m = m + temp.Length * 32
                            k = k + temp.Length
                        Else
                            ' Ò and Ó draw a small 2 or 3 in fonttype2, raised 12 pixels; ~ and ¡
                            ' draw a small 3 or 4 at the baseline. Each of these moves the pen 12
                            ' pixels and counts as one unit.
                            If Strings.Left(st, 1) = "Ò" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + m + 3, yy - 12)
                                m = m + 12
                                k = k + 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + m + 3, yy - 12)
                                    m = m + 12
                                    k = k + 1
                                Else
                                    If Strings.Left(st, 1) = "~" Then
                                        g.DrawString("3", fonttype2, Brushes.Black, xx + m + 3, yy)
                                        m = m + 12
                                        k = k + 1
                                    Else
                                        If Strings.Left(st, 1) = "¡" Then
                                            g.DrawString("4", fonttype2, Brushes.Black, xx + m + 3, yy)
                                            m = m + 12
                                            k = k + 1
                                        Else

                                            ' Í, Ì, Ú and Ù draw (, ), { and } at twice their
                                            ' normal height through symbolbmp. The glyph is
                                            ' shifted left inside the scratch bitmap, by 7 for
                                            ' opening brackets and 4 for closing ones. The
                                            ' stretched image spans from 12 pixels above the
                                            ' baseline to 188 below it. Opening brackets move m by
                                            ' 11, closing ones by 12 (14 - 5 + 3), and each counts
                                            ' one unit.
                                            If Strings.Left(st, 1) = "Í" Then
                                                ' Because symbolbmp is filled with opaque white, the
                                                ' whole 50 × 200 block on the page turns white.
                                                ' Anything drawn earlier inside that block is
                                                ' painted over, while text drawn afterwards stays
                                                ' visible, so drawing order matters near brackets.
                                                symbolg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                symbolg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                                g.DrawImage(symbolbmp, xx + m + 5, yy - 12, 50, 200)
                                                m = m + 11
                                                k = k + 1

                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then
                                                    symbolg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    symbolg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                    g.DrawImage(symbolbmp, xx + m + 3, yy - 12, 50, 200)
                                                    m = m + 14 - 5 + 3
                                                    k = k + 1

                                                Else
                                                    If Strings.Left(st, 1) = "Ú" Then
                                                        symbolg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                        symbolg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                        g.DrawImage(symbolbmp, xx + m + 5, yy - 12, 50, 200)
                                                        m = m + 11
                                                        k = k + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then
                                                            symbolg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                            symbolg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                            g.DrawImage(symbolbmp, xx + m + 3, yy - 12, 50, 200)
                                                            m = m + 14 - 5 + 3
                                                            k = k + 1
                                                        Else
                                                            ' An "&…&" span draws a root sign in fnt, moving 19
                                                            ' pixels, and then each content character with its
                                                            ' own spacing. Lowercase letters take 18 pixels in
                                                            ' fonttype3 and ^ draws a small 2 in fntt taking 10.
                                                            ' Characters from the apostrophe through 9 in code
                                                            ' order (digits, parentheses and + - , . /) take 15
                                                            ' in fonttype1, and anything else 23. The closing &
                                                            ' must be present, for the same reason as in the $
                                                            ' span.
                                                            If Strings.Left(st, 1) = "&" Then
                                                                '変数の値の表示
                                                                st = st.Remove(0, 1) + "   "
                                                                time = st.IndexOf("&")
                                                                temp = Strings.Left(st, time)
                                                                temp2 = ""
                                                                For i2 As Integer = 1 To temp.Length + 2
                                                                    temp2 = temp2 + " "
                                                                Next
                                                                st = st.Remove(0, time) + temp2
                                                                g.DrawString("√", fnt, Brushes.Black, xx + m + 3, yy)
                                                                m = m + 19
                                                                k = k + 1


                                                                ' sttemp loses one character per inner pass, so
                                                                ' Strings.Left(sttemp, 1) always sees the next
                                                                ' content character, while temp stays whole for the
                                                                ' overline length.
                                                                sttemp = temp
                                                                For i2 As Integer = 1 To temp.Length
                                                                    If Strings.Left(sttemp, 1) >= "a" And Strings.Left(sttemp, i) < "{" Then
                                                                        '変数の値の表示
                                                                        g.DrawString(Strings.Left(sttemp, 1), fonttype3, Brushes.Black, xx + m, yy - 6 + 3)
                                                                        If Strings.Left(sttemp, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                            m = m + 18
                                                                        Else
                                                                            m = m + 18
                                                                        End If
                                                                        k = k + 1
                                                                    Else
                                                                        If Strings.Left(sttemp, 1) = "^" Then
                                                                            '変数の値の表示
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + m, yy)
                                                                            m = m + 10
                                                                            k = k + 1
                                                                        Else
                                                                            If Strings.Left(sttemp, 1) >= "'" And Strings.Left(sttemp, 1) < ":" Then
                                                                                '変数の値の表示
                                                                                g.DrawString(Strings.Left(sttemp, 1), fonttype1, Brushes.Black, xx + m, yy - 6 + 7)
                                                                                m = m + 15
                                                                                k = k + 1
                                                                            Else
                                                                                '変数の値の表示
                                                                                g.DrawString(Strings.Left(sttemp, 1), fonttype1, Brushes.Black, xx + m, yy - 6 + 7)
                                                                                m = m + 23
                                                                                k = k + 1
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    sttemp = sttemp.Remove(0, 1)
                                                                Next
                                                                ' The overline runs at yy + 1, from temp.Length × 16
                                                                ' - 10 pixels before the end of the content to 5
                                                                ' pixels past it. For "&2x&", "2" adds 15 and "x"
                                                                ' adds 18, so the line starts 22 pixels back from
                                                                ' the end and stops 5 beyond it.
                                                                g.DrawLine(pen1b, xx + m - temp.Length * 16 + 10, yy + 1, xx + m + 5, yy + 1)

                                                            Else
                                                                ' An "@…@" span is drawn as one string in fonttype1,
                                                                ' with no marker processing inside, and advances 16
                                                                ' pixels and one unit per character. Padding and the
                                                                ' closing-marker rule match the $ span.
                                                                If Strings.Left(st, 1) = "@" Then
                                                                    '変数の値の表示
                                                                    st = st.Remove(0, 1) + "   "
                                                                    time = st.IndexOf("@")
                                                                    temp = Strings.Left(st, time)
                                                                    temp2 = ""
                                                                    For i2 As Integer = 1 To temp.Length + 2
                                                                        temp2 = temp2 + " "
                                                                    Next
                                                                    st = st.Remove(0, time) + temp2
                                                                    g.DrawString(temp, fonttype1, Brushes.Black, xx + m + 3, yy)
                                                                    m = m + temp.Length * 16
                                                                    k = k + temp.Length
                                                                Else

                                                                    ' A "¢…¢" span is drawn like "@…@", with a
                                                                    ' 10-pixel-high arc over it that starts at 185° and
                                                                    ' sweeps 170°. Since GDI+ measures angles clockwise
                                                                    ' from the x-axis, that is the upper half of the
                                                                    ' ellipse. The arc is 24 pixels wide when the
                                                                    ' content has exactly two characters and 36
                                                                    ' otherwise, so longer content shares the 36-pixel
                                                                    ' arc.
                                                                    If Strings.Left(st, 1) = "¢" Then
                                                                        '変数の値の表示
                                                                        st = st.Remove(0, 1) + "   "
                                                                        time = st.IndexOf("¢")
                                                                        temp = Strings.Left(st, time)
                                                                        temp2 = ""
                                                                        For i2 As Integer = 1 To temp.Length + 2
                                                                            temp2 = temp2 + " "
                                                                        Next
                                                                        st = st.Remove(0, time) + temp2
                                                                        g.DrawString(temp, fonttype1, Brushes.Black, xx + m + 3, yy)
                                                                        If temp.Length = 2 Then
                                                                            g.DrawArc(pen1b, xx + m + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, xx + m + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If

                                                                        m = m + temp.Length * 16
                                                                        k = k + temp.Length
                                                                    Else
                                                                        ' Æ stacks "+" above "-", 10 pixels apart, in one
                                                                        ' 17-pixel slot that counts as one unit.
                                                                        If Strings.Left(st, 1) = "Æ" Then
                                                                            '変数の値の表示

                                                                            g.DrawString("+", fonttype1, Brushes.Black, xx + m + 3, yy - 2)
                                                                            g.DrawString("-", fonttype1, Brushes.Black, xx + m + 3, yy + 8)


                                                                            m = m + 17
                                                                            k = k + 1

                                                                        Else
                                                                            ' ^ at the top level draws a small 2 at the
                                                                            ' baseline, not raised like Ò, and moves the pen 12
                                                                            ' pixels.
                                                                            If Strings.Left(st, 1) = "^" Then
                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + m + 3, yy)
                                                                                m = m + 12
                                                                                k = k + 1

                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then
                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + m + 3, yy - 12)
                                                                                    m = m + 12
                                                                                    k = k + 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then
                                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + m + 3, yy - 12)
                                                                                        m = m + 12
                                                                                        k = k + 1

                                                                                    Else

                                                                                        ' A "#upper/lower#" span draws a stacked fraction.
                                                                                        ' temp takes the text before "/" and temp2 the text
                                                                                        ' up to the closing "#". For "#1/2#x", after the
                                                                                        ' cuts st begins "#x"; the Remove at the bottom
                                                                                        ' drops that "#", and the next pass draws x. Both
                                                                                        ' "/" and the closing "#" must follow, or IndexOf
                                                                                        ' gives -1 and Strings.Left throws.
                                                                                        If Strings.Left(st, 1) = "#" Then
                                                                                            st = st.Remove(0, 1) + "  "
                                                                                            time = st.IndexOf("/")
                                                                                            temp = Strings.Left(st, time)
                                                                                            ' The padding includes ChrW(12288), the full-width
                                                                                            ' space. On its later pass it is treated as a
                                                                                            ' double-byte character and adds 28 pixels and two
                                                                                            ' units, just like the padding spaces add their own
                                                                                            ' width.
                                                                                            st = st.Remove(0, time + 1) + "                   " + ChrW(12288) + "  "
                                                                                            time = st.IndexOf("#")
                                                                                            temp2 = Strings.Left(st, time)
                                                                                            st = st.Remove(0, time) + "                    " + ChrW(12288) + " "
                                                                                            ' The pen moves 2 pixels before any part of the
                                                                                            ' fraction is drawn; all positions below are
                                                                                            ' relative to this new m.
                                                                                            m = m + 2
                                                                                            ' Two short cuts: an upper part of exactly "0" draws
                                                                                            ' only "0", and a lower part of exactly "1" draws
                                                                                            ' only the upper text at 15 pixels per character. No
                                                                                            ' bar is drawn in either case.
                                                                                            If temp = "0" Then
                                                                                                g.DrawString("0", fonttype1, Brushes.Black, xx + m, yy)
                                                                                                m = m + 15
                                                                                                k = k + 1
                                                                                            Else
                                                                                                If temp2 = "1" Then
                                                                                                    g.DrawString(temp, fonttype1, Brushes.Black, xx + m, yy)
                                                                                                    m = m + temp.Length * 15
                                                                                                    k = k + temp.ToString.Length
                                                                                                Else
                                                                                                    ' When the upper part is shorter, it is shifted
                                                                                                    ' right by n = 7 pixels per character of difference,
                                                                                                    ' centring it over the lower part, and the bar
                                                                                                    ' length follows the lower part. For "#1/12#": n = 7
                                                                                                    ' and nn = 2 × 13 + 5 = 31, so the bar runs from 5
                                                                                                    ' to 44 pixels past the pen. m then grows by 43 and
                                                                                                    ' k by 3.
                                                                                                    If temp.ToString.Length < temp2.ToString.Length Then
                                                                                                        n = (temp2.ToString.Length - temp.ToString.Length) * 7
                                                                                                        sx = xx + m + 5
                                                                                                        rootflg = 0
                                                                                                        m1 = 0
                                                                                                        m3 = 0
                                                                                                        m4 = 0
                                                                                                        m2 = 0
                                                                                                        For i2 As Integer = 0 To temp.Length - 1
                                                                                                            ' A √ in the upper part draws the root sign and
                                                                                                            ' records rootx, the pen position just after it, and
                                                                                                            ' rootlen, the number of characters from √ to the
                                                                                                            ' end of temp. The overline drawn after this loop is
                                                                                                            ' 15 pixels per such character less 7: for temp =
                                                                                                            ' "√3", rootlen = 2 and the line is 23 pixels long.
                                                                                                            If temp.Substring(i2, 1) = "√" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, sx + n, yy - 12)

                                                                                                                m1 = sx + 15 + 5
                                                                                                                sx = sx + 15 + 2
                                                                                                                rootflg = 6
                                                                                                                m4 = 2
                                                                                                                rootx = sx
                                                                                                                rootlen = temp.Length - temp.IndexOf("√")
                                                                                                            Else
                                                                                                                ' Inside an upper part, Æ stacks + and - 10 pixels
                                                                                                                ' apart, ^ draws a small 2 shifted 4 pixels right,
                                                                                                                ' lowercase letters use fonttype3, and everything
                                                                                                                ' else uses fonttype1. sx moves 14 per character,
                                                                                                                ' except 10 for ^ and 17 for √.
                                                                                                                If temp.Substring(i2, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, sx + n, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, sx + n, yy - 4)
                                                                                                                    sx = sx + 14
                                                                                                                Else
                                                                                                                    If temp.Substring(i2, 1) = "^" Then
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, sx + n + 4, yy - 12)
                                                                                                                        sx = sx + 10
                                                                                                                    Else
                                                                                                                        If temp.Substring(i2, 1) >= "a" And temp.Substring(i2, 1) <= "z" Then
                                                                                                                            g.DrawString(temp.Substring(i2, 1), fonttype3, Brushes.Black, sx + n, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g.DrawString(temp.Substring(i2, 1), fonttype1, Brushes.Black, sx + n, yy - 12)
                                                                                                                        End If
                                                                                                                        sx = sx + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            If rootflg = 6 Then
                                                                                                                If temp.Substring(i2, 1) = "+" Or temp.Substring(i2, 1) = "-" Then
                                                                                                                    m2 = sx + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        If temp.IndexOf("√") >= 0 Then
                                                                                                            g.DrawLine(pen1b, rootx + n, yy - 11, rootx + n + 15 * rootlen - 7, yy - 11)

                                                                                                        End If

                                                                                                        ' Lower-part characters sit on a fixed 15-pixel grid
                                                                                                        ' starting 5 pixels past the pen, 23 pixels below
                                                                                                        ' the upper part. Lowercase letters use fonttype3,
                                                                                                        ' raised 3, and ^ draws a small 2. ß and á draw a
                                                                                                        ' root sign followed by a 10- or 25-pixel overline
                                                                                                        ' and set root, which drops the plain characters
                                                                                                        ' after them, and those in later fractions of this
                                                                                                        ' string, by 4 pixels.
                                                                                                        For i2 As Integer = 0 To temp2.Length - 1
                                                                                                            If temp2.Substring(i2, 1) >= "a" And temp2.Substring(i2, 1) <= "z" Then
                                                                                                                g.DrawString(temp2.Substring(i2, 1), fonttype3, Brushes.Black, xx + m + 5 + 15 * i2, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If temp2.Substring(i2, 1) = "^" Then
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + m + 5 + 15 * i2, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If temp2.Substring(i2, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + m + 5 + 15 * i2, 23 + yy - 8)
                                                                                                                        root = True
                                                                                                                        g.DrawLine(pen1b, xx + m + 15 + 15 * (i2 + 1), 25 + yy - 9, xx + m + 15 + 15 * (i2 + 1) + 10, 25 + yy - 9)
                                                                                                                    Else

                                                                                                                        If temp2.Substring(i2, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + m + 5 + 15 * i2, 23 + yy - 8)
                                                                                                                            root = True
                                                                                                                            g.DrawLine(pen1b, xx + m + 15 + 15 * (i2 + 1), 25 + yy - 9, xx + m + 15 + 15 * (i2 + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If root = False Then
                                                                                                                                g.DrawString(temp2.Substring(i2, 1), fonttype1, Brushes.Black, xx + m + 5 + 15 * i2, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(temp2.Substring(i2, 1), fonttype1, Brushes.Black, xx + m + 5 + 15 * i2, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        nn = temp2.ToString.Length * 13 + 5
                                                                                                        ' The bar sits at yy + 13, between the upper part at
                                                                                                        ' yy - 12 and the lower part at yy + 11, and starts
                                                                                                        ' 5 pixels past the pen like both parts.
                                                                                                        g.DrawLine(pen1b, xx + m + 5, 25 + yy - 12, xx + m + nn + 13, 25 + yy - 12)
                                                                                                        m = m + nn + 7 + 5
                                                                                                        k = k + temp2.ToString.Length + 1
                                                                                                    Else
                                                                                                        ' When the upper part is at least as long, the lower
                                                                                                        ' part is the one centred. It is shifted right by n
                                                                                                        ' = 7 pixels per character of difference, plus m4 =
                                                                                                        ' 2 if the upper part has a root. The bar follows
                                                                                                        ' the upper part at 14 pixels per character. For
                                                                                                        ' "#12/5#": n = 7 and nn = 33, the bar runs from 5
                                                                                                        ' to 40 pixels past the pen, and m grows by 40 and k
                                                                                                        ' by 3.
                                                                                                        n = (temp.ToString.Length - temp2.ToString.Length) * 7
                                                                                                        sx = xx + m + 5
                                                                                                        rootflg = 0
                                                                                                        m1 = 0
                                                                                                        m3 = 0
                                                                                                        m4 = 0
                                                                                                        m2 = 0
                                                                                                        For i2 As Integer = 0 To temp.Length - 1
                                                                                                            ' In this branch the upper part starts at the pen,
                                                                                                            ' with no centring shift. A root records m1, where
                                                                                                            ' its overline begins, and sets rootflg. After that,
                                                                                                            ' each + or - sets m2 to 5 pixels into that sign's
                                                                                                            ' slot, so when the loop ends m2 holds the last such
                                                                                                            ' sign.
                                                                                                            If temp.Substring(i2, 1) = "√" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, sx, yy - 12)

                                                                                                                m1 = sx + 15 + 5
                                                                                                                sx = sx + 15 + 2
                                                                                                                rootflg = 6
                                                                                                                m4 = 2
                                                                                                            Else
                                                                                                                If temp.Substring(i2, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, sx, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, sx, yy - 4)
                                                                                                                    sx = sx + 14
                                                                                                                Else
                                                                                                                    If temp.Substring(i2, 1) = "^" Then
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, sx + 4, yy - 12)
                                                                                                                        sx = sx + 10
                                                                                                                    Else
                                                                                                                        If temp.Substring(i2, 1) >= "a" And temp.Substring(i2, 1) <= "z" Then
                                                                                                                            g.DrawString(temp.Substring(i2, 1), fonttype3, Brushes.Black, sx, yy - 12 - 5)
                                                                                                                        Else
                                                                                                                            g.DrawString(temp.Substring(i2, 1), fonttype1, Brushes.Black, sx, yy - 12)
                                                                                                                        End If
                                                                                                                        sx = sx + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            If rootflg = 6 Then
                                                                                                                If temp.Substring(i2, 1) = "+" Or temp.Substring(i2, 1) = "-" Then
                                                                                                                    m2 = sx + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The root's overline runs from m1 to m2 when a + or
                                                                                                        ' - followed the root, so it stops at the last such
                                                                                                        ' sign; otherwise it runs to m3, 5 pixels past the
                                                                                                        ' end of the upper part. For "√3+1", m1 is 20 pixels
                                                                                                        ' past the root's start and m2 is 36, so the line
                                                                                                        ' spans the 3 and ends just inside the +.
                                                                                                        If rootflg = 6 Then
                                                                                                            m3 = sx + 5
                                                                                                            If m3 > m2 And m2 > 0 Then
                                                                                                                g.DrawLine(pen1b, m1, yy - 11, m2, yy - 11)
                                                                                                            Else
                                                                                                                g.DrawLine(pen1b, m1, yy - 11, m3, yy - 11)
                                                                                                            End If
                                                                                                        End If
                                                                                                        ' Same lower-part drawing as the other branch, but
                                                                                                        ' every x position adds n and m4, so the shorter
                                                                                                        ' lower part is centred under the upper part.
                                                                                                        For i2 As Integer = 0 To temp2.Length - 1
                                                                                                            If temp2.Substring(i2, 1) >= "a" And temp2.Substring(i2, 1) <= "z" Then
                                                                                                                g.DrawString(temp2.Substring(i2, 1), fonttype3, Brushes.Black, xx + m + 5 + n + m4 + 15 * i2, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If temp2.Substring(i2, 1) = "^" Then
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + m + 5 + n + m4 + 15 * i2, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If temp2.Substring(i2, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + m + 5 + n + m4 + 15 * i2, 23 + yy - 8)
                                                                                                                        root = True
                                                                                                                        g.DrawLine(pen1b, xx + m + 15 + n + m4 + 15 * (i2 + 1), 25 + yy - 9, xx + m + 15 + n + m4 + 15 * (i2 + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If temp2.Substring(i2, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + m + 5 + n + m4 + 15 * i2, 23 + yy - 8)
                                                                                                                            root = True
                                                                                                                            g.DrawLine(pen1b, xx + m + 15 + n + m4 + 15 * (i2 + 1), 25 + yy - 9, xx + m + 15 + n + m4 + 15 * (i2 + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If root = False Then
                                                                                                                                g.DrawString(temp2.Substring(i2, 1), fonttype1, Brushes.Black, xx + m + 5 + n + m4 + 15 * i2, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(temp2.Substring(i2, 1), fonttype1, Brushes.Black, xx + m + 5 + n + m4 + 15 * i2, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        nn = temp.ToString.Length * 14 + 5
                                                                                                        ' rootflg doubles as a width, 6 when the upper part
                                                                                                        ' has a root and 0 otherwise, and extends both the
                                                                                                        ' bar and the pen advance by that amount.
                                                                                                        g.DrawLine(pen1b, xx + m + 5, 25 + yy - 12, xx + m + nn + 7 + rootflg, 25 + yy - 12)

                                                                                                        m = m + nn + 7 + 5 + rootflg - 5
                                                                                                        k = k + temp.ToString.Length + 1

                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        Else
                                                                                            ' Any other character is drawn in fonttype1 at the
                                                                                            ' baseline. Len and LenB both measure this one
                                                                                            ' character, so equality means it takes a single
                                                                                            ' Shift_JIS byte: 14 pixels and one unit. A
                                                                                            ' double-byte character takes 28 pixels and two
                                                                                            ' units, except ° at 12 pixels, which still counts
                                                                                            ' two units.
                                                                                            g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + m, yy)
                                                                                            If Microsoft.VisualBasic.Len(Strings.Left(st, 1)) = LenB(Strings.Left(st, 1)) Then
                                                                                                m = m + 14
                                                                                                k = k + 1
                                                                                            Else
                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    m = m + 12
                                                                                                Else
                                                                                                    m = m + 28
                                                                                                End If
                                                                                                k = k + 2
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
            ' Line-break test after each character: k against 2 × su units, or m against 27 × su
            ' pixels, whichever comes first. With su = 20 the limits are 40 units and 540 pixels.
            ' Twenty double-byte characters reach both at once (560 pixels, 40 units), while
            ' single-byte characters pass 540 pixels at the 39th (546). The test runs only after
            ' drawing, so a line can overshoot by one character or span.
            If k >= su * 2 Or m > 27 * su Then
                ' Position 2 is the character after the current one, which has not been removed
                ' yet. If that character is a comma or full stop in any of the four forms, it is
                ' drawn at the end of this line instead of starting the next. st += " " followed
                ' by Remove(0, 1) drops it while keeping st's length, so the pass count stays in
                ' step.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + m, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If
                '文末に空白があるためもとの実長まで戻す
                k1 = m
                ' The next line restarts at the left edge xx with both counts reset, after k1
                ' records the width reached on the finished line.
                k = 0
                yy = yy + sz
                m = 0
            End If

            ' Removes the character handled in this pass. Every branch relies on this single
            ' removal, including the span branches, which leave their closing marker at the front
            ' for it to drop.
            st = st.Remove(0, 1)

        Next
        symbolg.Dispose()
        symbolbmp.Dispose()
    End Sub
    ''' <summary>
    ''' Same markup walker as gyou2, but it draws on g3, the 300 × 600 surface, instead of the page.
    ''' It has no Þ/Ý markers and no root flag, and it tests lowercase letters against "a" to "z"
    ''' directly. The &amp; span draws its content in fntcc and fnt rather than the chosen font set.
    ''' Fraction lower parts handle only lowercase letters and plain characters, without the ^, ß or
    ''' á cases. Wrapping, padding and spacing otherwise match gyou2.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim k As Integer
        Dim n As Integer
        Dim m As Integer
        Dim sz As Integer
        Dim time As Integer
        Dim k1 As Integer
        Dim nn As Integer
        Dim sx As Integer
        Dim rootflg As Integer
        Dim m1 As Integer
        Dim m2 As Integer
        Dim m3 As Integer
        Dim m4 As Integer
        Dim rootx As Integer
        Dim rootlen As Integer
        Dim temp As String
        Dim temp2 As String
        Dim sttemp As String
        Dim symbolbmp As New Bitmap(50, 100)
        Dim symbolg As Graphics = Graphics.FromImage(symbolbmp)
        sz = 40
        yy = 12 + yy
        m = 0
        k = 0

        ' st is passed ByVal, so the rewriting and padding done here change only this local copy
        ' and never the caller's string. As in gyou2, the pass count is fixed from the length on
        ' entry.
        For i As Integer = 1 To st.Length
            '変数の値の表示
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                '変数の値の表示
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + m, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then

                    m = m + 22
                Else
                    m += 15
                End If
                k = k + 1
            Else
                ' The $ span behaves as in gyou2: fnti, 32 pixels per character, and a closing $
                ' is required.
                If Strings.Left(st, 1) = "$" Then
                    '変数の値の表示
                    st = st.Remove(0, 1) + "   "
                    time = st.IndexOf("$")
                    temp = Strings.Left(st, time)
                    temp2 = ""
                    For i2 As Integer = 1 To temp.Length + 2
                        temp2 = temp2 + " "
                    Next
                    st = st.Remove(0, time) + temp2
                    g3.DrawString(temp, fnti, Brushes.Black, xx + m + 3, yy)
                    m = m + temp.Length * 32
                    k = k + temp.Length
                Else
                    If Strings.Left(st, 1) = "Ò" Then
                        g3.DrawString("2", fonttype2, Brushes.Black, xx + m + 3, yy - 12)
                        m = m + 12
                        k = k + 1
                    Else
                        If Strings.Left(st, 1) = "Ó" Then
                            g3.DrawString("3", fonttype2, Brushes.Black, xx + m + 3, yy - 12)
                            m = m + 12
                            k = k + 1
                        Else
                            If Strings.Left(st, 1) = "~" Then
                                g3.DrawString("3", fonttype2, Brushes.Black, xx + m + 3, yy)
                                m = m + 12
                                k = k + 1
                            Else
                                If Strings.Left(st, 1) = "¡" Then
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + m + 3, yy)
                                    m = m + 12
                                    k = k + 1
                                Else

                                    ' Bracket drawing matches gyou2 and paints a 50 × 200 white
                                    ' block onto g3 around each stretched glyph, covering anything
                                    ' drawn there earlier.
                                    If Strings.Left(st, 1) = "Í" Then
                                        symbolg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        symbolg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                        g3.DrawImage(symbolbmp, xx + m + 5, yy - 12, 50, 200)
                                        m = m + 11
                                        k = k + 1

                                    Else
                                        If Strings.Left(st, 1) = "Ì" Then
                                            symbolg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            symbolg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                            g3.DrawImage(symbolbmp, xx + m + 3, yy - 12, 50, 200)
                                            m = m + 14 - 5 + 3
                                            k = k + 1

                                        Else
                                            If Strings.Left(st, 1) = "Ú" Then
                                                symbolg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                symbolg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                g3.DrawImage(symbolbmp, xx + m + 5, yy - 12, 50, 200)
                                                m = m + 11
                                                k = k + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ù" Then
                                                    symbolg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    symbolg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                    g3.DrawImage(symbolbmp, xx + m + 3, yy - 12, 50, 200)
                                                    m = m + 14 - 5 + 3
                                                    k = k + 1
                                                Else
                                                    ' The content of the & span uses fntcc for letters
                                                    ' and fnt for everything else. It therefore ignores
                                                    ' the bold or regular choice made in Form26_Load,
                                                    ' while the surrounding text follows it.
                                                    If Strings.Left(st, 1) = "&" Then
                                                        '変数の値の表示
                                                        st = st.Remove(0, 1) + "   "
                                                        time = st.IndexOf("&")
                                                        temp = Strings.Left(st, time)
                                                        temp2 = ""
                                                        For i2 As Integer = 1 To temp.Length + 2
                                                            temp2 = temp2 + " "
                                                        Next
                                                        st = st.Remove(0, time) + temp2
                                                        g3.DrawString("√", fnt, Brushes.Black, xx + m + 3, yy)
                                                        m = m + 19
                                                        k = k + 1


                                                        sttemp = temp
                                                        For i2 As Integer = 1 To temp.Length
                                                            If Strings.Left(sttemp, 1) >= "a" And Strings.Left(sttemp, i) < "{" Then
                                                                '変数の値の表示
                                                                g3.DrawString(Strings.Left(sttemp, 1), fntcc, Brushes.Black, xx + m, yy - 6 + 3)
                                                                If Strings.Left(sttemp, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                                                    m = m + 18
                                                                Else
                                                                    m = m + 18
                                                                End If
                                                                k = k + 1
                                                            Else
                                                                If Strings.Left(sttemp, 1) = "^" Then
                                                                    '変数の値の表示
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + m, yy)
                                                                    m = m + 10
                                                                    k = k + 1
                                                                Else
                                                                    If Strings.Left(sttemp, 1) >= "'" And Strings.Left(sttemp, 1) < ":" Then
                                                                        '変数の値の表示
                                                                        g3.DrawString(Strings.Left(sttemp, 1), fnt, Brushes.Black, xx + m, yy - 6 + 7)
                                                                        m = m + 15
                                                                        k = k + 1
                                                                    Else
                                                                        '変数の値の表示
                                                                        g3.DrawString(Strings.Left(sttemp, 1), fnt, Brushes.Black, xx + m, yy - 6 + 7)
                                                                        m = m + 23
                                                                        k = k + 1
                                                                    End If
                                                                End If
                                                            End If

                                                            sttemp = sttemp.Remove(0, 1)
                                                        Next
                                                        g3.DrawLine(pen1b, xx + m - temp.Length * 16 + 10, yy + 1, xx + m + 5, yy + 1)

                                                    Else
                                                        If Strings.Left(st, 1) = "@" Then
                                                            '変数の値の表示
                                                            st = st.Remove(0, 1) + "   "
                                                            time = st.IndexOf("@")
                                                            temp = Strings.Left(st, time)
                                                            temp2 = ""
                                                            For i2 As Integer = 1 To temp.Length + 2
                                                                temp2 = temp2 + " "
                                                            Next
                                                            st = st.Remove(0, time) + temp2
                                                            g3.DrawString(temp, fonttype1, Brushes.Black, xx + m + 3, yy)
                                                            m = m + temp.Length * 16
                                                            k = k + temp.Length
                                                        Else

                                                            If Strings.Left(st, 1) = "¢" Then
                                                                '変数の値の表示
                                                                st = st.Remove(0, 1) + "   "
                                                                time = st.IndexOf("¢")
                                                                temp = Strings.Left(st, time)
                                                                temp2 = ""
                                                                For i2 As Integer = 1 To temp.Length + 2
                                                                    temp2 = temp2 + " "
                                                                Next
                                                                st = st.Remove(0, time) + temp2
                                                                g3.DrawString(temp, fonttype1, Brushes.Black, xx + m + 3, yy)
                                                                If temp.Length = 2 Then
                                                                    g3.DrawArc(pen1b, xx + m + 8, yy - 2, 24, 10, 185, 170)
                                                                Else
                                                                    g3.DrawArc(pen1b, xx + m + 8, yy - 2, 36, 10, 185, 170)
                                                                End If

                                                                m = m + temp.Length * 16
                                                                k = k + temp.Length
                                                            Else
                                                                If Strings.Left(st, 1) = "Æ" Then
                                                                    '変数の値の表示

                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + m + 3, yy - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + m + 3, yy + 8)


                                                                    m = m + 17
                                                                    k = k + 1

                                                                Else
                                                                    If Strings.Left(st, 1) = "^" Then
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + m + 3, yy)
                                                                        m = m + 12
                                                                        k = k + 1

                                                                    Else
                                                                        If Strings.Left(st, 1) = "Ò" Then
                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + m + 3, yy - 12)
                                                                            m = m + 12
                                                                            k = k + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "Ó" Then
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + m + 3, yy - 12)
                                                                                m = m + 12
                                                                                k = k + 1

                                                                            Else

                                                                                ' Fraction splitting, padding and the "0" and "1"
                                                                                ' short cuts match gyou2. The lower parts below
                                                                                ' treat only a to z specially, so ^, ß and á there
                                                                                ' are drawn as ordinary characters in fonttype1.
                                                                                If Strings.Left(st, 1) = "#" Then
                                                                                    st = st.Remove(0, 1) + "  "
                                                                                    time = st.IndexOf("/")
                                                                                    temp = Strings.Left(st, time)
                                                                                    st = st.Remove(0, time + 1) + "                   " + ChrW(12288) + "  "
                                                                                    time = st.IndexOf("#")
                                                                                    temp2 = Strings.Left(st, time)
                                                                                    st = st.Remove(0, time) + "                    " + ChrW(12288) + " "
                                                                                    m = m + 2
                                                                                    If temp = "0" Then
                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + m, yy)
                                                                                        m = m + 15
                                                                                        k = k + 1
                                                                                    Else
                                                                                        If temp2 = "1" Then
                                                                                            g3.DrawString(temp, fonttype1, Brushes.Black, xx + m, yy)
                                                                                            m = m + temp.Length * 15
                                                                                            k = k + temp.ToString.Length
                                                                                        Else
                                                                                            If temp.ToString.Length < temp2.ToString.Length Then
                                                                                                n = (temp2.ToString.Length - temp.ToString.Length) * 7
                                                                                                sx = xx + m + 5
                                                                                                rootflg = 0
                                                                                                m1 = 0
                                                                                                m3 = 0
                                                                                                m4 = 0
                                                                                                m2 = 0
                                                                                                For i2 As Integer = 0 To temp.Length - 1
                                                                                                    If temp.Substring(i2, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, sx + n, yy - 12)

                                                                                                        m1 = sx + 15 + 5
                                                                                                        sx = sx + 15 + 2
                                                                                                        rootflg = 6
                                                                                                        m4 = 2
                                                                                                        rootx = sx
                                                                                                        rootlen = temp.Length - temp.IndexOf("√")
                                                                                                    Else
                                                                                                        If temp.Substring(i2, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, sx + n, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, sx + n, yy - 4)
                                                                                                            sx = sx + 14
                                                                                                        Else
                                                                                                            If temp.Substring(i2, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, sx + n + 4, yy - 12)
                                                                                                                sx = sx + 10
                                                                                                            Else
                                                                                                                If temp.Substring(i2, 1) >= "a" And temp.Substring(i2, 1) <= "z" Then
                                                                                                                    g3.DrawString(temp.Substring(i2, 1), fonttype3, Brushes.Black, sx + n, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(temp.Substring(i2, 1), fonttype1, Brushes.Black, sx + n, yy - 12)
                                                                                                                End If
                                                                                                                sx = sx + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If rootflg = 6 Then
                                                                                                        If temp.Substring(i2, 1) = "+" Or temp.Substring(i2, 1) = "-" Then
                                                                                                            m2 = sx + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next

                                                                                                If temp.IndexOf("√") >= 0 Then
                                                                                                    g3.DrawLine(pen1b, rootx + n, yy - 11, rootx + n + 15 * rootlen - 7, yy - 11)
                                                                                                End If

                                                                                                ' Lower part on the same 15-pixel grid, 23 pixels
                                                                                                ' below the upper part, without gyou2's 4-pixel drop
                                                                                                ' after a root.
                                                                                                For i2 As Integer = 0 To temp2.Length - 1
                                                                                                    If temp2.Substring(i2, 1) >= "a" And temp2.Substring(i2, 1) <= "z" Then
                                                                                                        g3.DrawString(temp2.Substring(i2, 1), fonttype3, Brushes.Black, xx + m + 5 + 15 * i2, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(temp2.Substring(i2, 1), fonttype1, Brushes.Black, xx + m + 5 + 15 * i2, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next
                                                                                                nn = temp2.ToString.Length * 13 + 5
                                                                                                g3.DrawLine(pen1b, xx + m + 5, 25 + yy - 12, xx + m + nn + 13, 25 + yy - 12)

                                                                                                m = m + nn + 7 + 5
                                                                                                k = k + temp2.ToString.Length + 1
                                                                                            Else
                                                                                                n = (temp.ToString.Length - temp2.ToString.Length) * 7
                                                                                                sx = xx + m + 5
                                                                                                rootflg = 0
                                                                                                m1 = 0
                                                                                                m3 = 0
                                                                                                m4 = 0
                                                                                                m2 = 0
                                                                                                For i2 As Integer = 0 To temp.Length - 1
                                                                                                    If temp.Substring(i2, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, sx, yy - 12)

                                                                                                        m1 = sx + 15 + 5
                                                                                                        sx = sx + 15 + 2
                                                                                                        rootflg = 6
                                                                                                        m4 = 2
                                                                                                    Else
                                                                                                        If temp.Substring(i2, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, sx, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, sx, yy - 4)
                                                                                                            sx = sx + 14
                                                                                                        Else
                                                                                                            If temp.Substring(i2, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, sx + 4, yy - 12)
                                                                                                                sx = sx + 10
                                                                                                            Else
                                                                                                                If temp.Substring(i2, 1) >= "a" And temp.Substring(i2, 1) <= "z" Then
                                                                                                                    g3.DrawString(temp.Substring(i2, 1), fonttype3, Brushes.Black, sx, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(temp.Substring(i2, 1), fonttype1, Brushes.Black, sx, yy - 12)
                                                                                                                End If
                                                                                                                sx = sx + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If rootflg = 6 Then
                                                                                                        If temp.Substring(i2, 1) = "+" Or temp.Substring(i2, 1) = "-" Then
                                                                                                            m2 = sx + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                If rootflg = 6 Then
                                                                                                    m3 = sx + 5
                                                                                                    If m3 > m2 And m2 > 0 Then
                                                                                                        g3.DrawLine(pen1b, m1, yy - 11, m2, yy - 11)
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, m1, yy - 11, m3, yy - 11)
                                                                                                    End If
                                                                                                End If
                                                                                                For i2 As Integer = 0 To temp2.Length - 1
                                                                                                    If temp2.Substring(i2, 1) >= "a" And temp2.Substring(i2, 1) <= "z" Then
                                                                                                        g3.DrawString(temp2.Substring(i2, 1), fonttype3, Brushes.Black, xx + m + 5 + n + m4 + 15 * i2, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(temp2.Substring(i2, 1), fonttype1, Brushes.Black, xx + m + 5 + n + m4 + 15 * i2, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next
                                                                                                nn = temp.ToString.Length * 14 + 5
                                                                                                g3.DrawLine(pen1b, xx + m + 5, 25 + yy - 12, xx + m + nn + 7 + rootflg, 25 + yy - 12)

                                                                                                m = m + nn + 7 + 5 + rootflg - 5
                                                                                                k = k + temp.ToString.Length + 1

                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Else
                                                                                    ' Byte-count spacing as in gyou2: 14 pixels for
                                                                                    ' single-byte characters, 28 for double-byte ones
                                                                                    ' and 12 for °.
                                                                                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + m, yy)
                                                                                    If Microsoft.VisualBasic.Len(Strings.Left(st, 1)) = LenB(Strings.Left(st, 1)) Then
                                                                                        m = m + 14
                                                                                        k = k + 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "°" Then
                                                                                            m = m + 12
                                                                                        Else
                                                                                            m = m + 28
                                                                                        End If
                                                                                        k = k + 2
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
            ' Same wrap rule as gyou2: 2 × su units or 27 × su pixels, with a trailing comma or
            ' full stop kept on the finished line.
            If k >= su * 2 Or m > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + m, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If
                '文末に空白があるためもとの実長まで戻す
                k1 = m
                k = 0
                yy = yy + sz
                m = 0
            End If

            st = st.Remove(0, 1)

        Next
        symbolg.Dispose()
        symbolbmp.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the whole sheet when the form loads. It copies Form21's data and options, then draws
    ''' the titles and optional name box for both halves. Next it draws the six chosen problems in
    ''' layout mode 1 or mode 4 (moniti(1)): once without answers in the upper half and again with
    ''' answers 1040 pixels lower. Finally it shows img in PictureBox1. Any other moniti(1) value
    ''' leaves only the titles and name boxes on the page.
    ''' </summary>
    Private Sub Form26_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim m As Integer
        ' hairetu(1) to hairetu(6) hold the indices of the six problems to place; slot 0 is not
        ' used.
        Dim hairetu(6) As Integer
        Dim ss As String
        Dim ss2 As String
        Dim ss3 As String
        Dim ss4 As String
        Dim k1 As Integer
        Dim k2 As Integer
        Dim zz As Integer


        ' RadioButton1 on Form21 selects the bold font set, otherwise the regular one. This has to
        ' happen before any call to gyou2, which draws through these four fonts.
        If Form21.RadioButton1.Checked Then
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

        ' Copies slots 0 to 100 of each array. mondai's slots above 100 stay Nothing, and these
        ' arrays are then read below by index through hairetu.
        For i As Integer = 0 To 100
            mondai(i) = Form21.mondai(i)
            moniti(i) = Form21.moniti(i)
            monstkota(i) = Form21.monstkota(i)
            monkotas(i) = Form21.monkotas(i)

        Next

        ' Each text box must hold a whole number: the text is converted implicitly to Integer, and
        ' non-numeric text makes that conversion throw. The answer half also reads monstkota at
        ' the index plus 10 and plus 20, so values must stay at or below 80 to remain within
        ' monstkota's last slot, 100.
        hairetu(1) = Form21.TextBox3.Text
        hairetu(2) = Form21.TextBox4.Text
        hairetu(3) = Form21.TextBox5.Text
        hairetu(4) = Form21.TextBox6.Text
        hairetu(5) = Form21.TextBox7.Text
        hairetu(6) = Form21.TextBox8.Text

        ' A mode value of 2 is drawn exactly like mode 1.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If

        ' Clears the whole page to white first; every later drawing call paints on top of this.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 chooses between the fixed "小テスト" prefix plus TextBox1, drawn at x = 190,
        ' and the free title in TextBox2, drawn at x = 100.
        If Form21.RadioButton40.Checked Then
            g.DrawString("小テスト" + Form21.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form21.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds the class, number and name line inside a 550 × 60 box at the top
        ' right, spanning x = 740 to 1290.
        If Form21.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' k2 = 1040 is the vertical offset of the answer half, so anything drawn with + k2 lands
        ' in the lower part of the 1940-pixel page. m = 70 is the indent of the answer lines in
        ' mode 1.
        k2 = 1040
        m = 70
        If Form21.RadioButton40.Checked Then
            ' The answer half repeats the title with "解答" appended, and the name box at the same
            ' offset.
            g.DrawString("小テスト" + Form21.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + k2)
        Else
            g.DrawString(Form21.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + k2)
        End If
        If Form21.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + k2)
            g.DrawRectangle(pen1b, 740, 30 + k2, 550, 60)
        End If

        ' Mode 1 question half: mondai(0) as the heading at y = 90, wrapped at su = 20, then six
        ' problems in a two-column grid. Odd numbers go left at x = 0 with y = 125 × i + 25, and
        ' even numbers right at x = 650 with y = 125 × i - 100. So (1)/(2), (3)/(4) and (5)/(6)
        ' share rows at y = 150, 400 and 650. StrConv with Wide turns each number into its
        ' full-width form for the label.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For i As Integer = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(0 + 650, 125 * i - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " + mondai(hairetu(i)), 30)

                Else
                    gyou2(0, 125 * i + 125 - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " + mondai(hairetu(i)), 30)

                End If

            Next
        End If

        ' Mode 1 answer half: the same grid shifted down by k2. Each problem is followed by up to
        ' three lines of "=" plus an answer from monstkota at the problem's index, +10 and +20.
        ' These lines sit 50, 100 and 150 pixels below the problem, indented by m = 70. For
        ' problem (1) the question is at y = 1190 and the answers at 1240, 1290 and 1340.
        If moniti(1) = 1 Then
            gyou2(0, 90 + k2, mondai(0), 20)
            For i As Integer = 1 To 6
                If i Mod 2 = 0 Then
                    ' Questions here wrap at su = 35, but at 30 in the question half, so the same
                    ' problem can break at different points in the two halves.
                    gyou2(0 + 650, 125 * i + k2 - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " + mondai(hairetu(i)), 35)
                    ' An empty or Nothing entry skips its line and leaves that slot blank, because
                    ' VB compares Nothing as equal to an empty string.
                    If monstkota(hairetu(i)) <> "" Then
                        gyou2(m + 650, 125 * i + k2 - 100 + 50, "=" + monstkota(hairetu(i)), 35)
                    End If
                    ' The +10 and +20 offsets overlap between problems: monstkota(13) is both the
                    ' second answer of problem 3 and the first answer of problem 13.
                    If monstkota(hairetu(i) + 10) <> "" Then
                        gyou2(m + 650, 125 * i + k2 + 50 - 100 + 50, "=" + monstkota(hairetu(i) + 10), 35)
                    End If
                    If monstkota(hairetu(i) + 20) <> "" Then
                        gyou2(m + 650, 125 * i + k2 + 100 - 100 + 50, "=" + monstkota(hairetu(i) + 20), 35)

                    End If
                Else


                    gyou2(0, 125 * i + 125 + k2 - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " + mondai(hairetu(i)), 35)
                    If monstkota(hairetu(i)) <> "" Then
                        gyou2(m, 125 * i + 125 + k2 - 100 + 50, "=" + monstkota(hairetu(i)), 35)
                    End If
                    If monstkota(hairetu(i) + 10) <> "" Then
                        gyou2(m, 125 * i + 125 + k2 + 50 - 100 + 50, "=" + monstkota(hairetu(i) + 10), 35)
                    End If

                    If monstkota(hairetu(i) + 20) <> "" Then
                        gyou2(m, 125 * i + 125 + k2 + 100 - 100 + 50, "=" + monstkota(hairetu(i) + 20), 35)

                    End If
                End If
            Next
        End If
        ' k2 goes back to 0 for the mode 4 question half. k1 adds 30 pixels to the rule drawn
        ' under each mode 4 problem when moniti(10) = 3.
        k2 = 0
        If moniti(10) = 3 Then
            k1 = 30
        Else
            k1 = 0
        End If
        ' Mode 4: each problem string must contain two backslashes and is split into three parts,
        ' ss before the first, ss2 between them and ss3 after the second. "a\b\c" gives ss = "a",
        ' ss2 = "b" and ss3 = "c". With fewer backslashes, IndexOf returns -1 and Substring
        ' throws.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i As Integer = 1 To 6
                ss = ""
                ss2 = ""
                ss3 = ""
                ss4 = mondai(hairetu(i))
                zz = ss4.IndexOf("\")
                ss = ss4.Substring(0, zz)
                ss4 = ss4.Substring(zz + 1)
                zz = ss4.IndexOf("\")
                ss2 = ss4.Substring(0, zz)
                ss3 = ss4.Substring(zz + 1)

                ' Mode 4 layout relative to the problem's corner (x, y), with x = 0 or 650 and
                ' rows as in mode 1. The label goes at (x, y), ss2 at (x + 100, y + 30), ss at (x
                ' + 140, y) and ss3 at (x + 140, y + 30). A rule runs from x + 100 to x + 280 + k1
                ' at y + 72.
                If i Mod 2 = 0 Then
                    gyou2(0 + 650, 125 * i + k2 - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(0 + 650 + 100, 125 * i + k2 - 100 + 30, ss2, 15)
                    gyou2(0 + 650 + 100 + 40, 125 * i + k2 - 100, ss, 15)
                    gyou2(0 + 650 + 100 + 40, 125 * i + k2 - 100 + 30, ss3, 15)
                    g.DrawLine(pen1b, 0 + 650 + 100, 125 * i + k2 - 100 + 72, 0 + 650 + 100 + 180 + k1, 125 * i + k2 - 100 + 72)


                Else
                    gyou2(0, 125 * i + 125 + k2 - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(100, 125 * i + 125 - 100 + k2 + 30, ss2, 15)
                    gyou2(100 + 40, 125 * i + 125 - 100 + k2, ss, 15)
                    gyou2(100 + 40, 125 * i + 125 - 100 + k2 + 30, ss3, 15)
                    ' The rule's y leaves out k2 here, which is 0 in the question half, so it
                    ' lines up with the right column's rule.
                    g.DrawLine(pen1b, 100, 125 * i + 125 - 100 + 72, 100 + 180 + k1, 125 * i + 125 - 100 + 72)


                End If


            Next
        End If
        ' The answer half repeats the mode 4 layout 1040 pixels lower, with m reset to 0 so no
        ' indent is added. It also writes the problem's monkotas entry at (x + 140, y + 60), just
        ' above the rule at y + 72.
        m = 0
        k2 = 1040
        If moniti(1) = 4 Then
            gyou2(0, 90 + k2, mondai(0), 20)
            For i As Integer = 1 To 6
                ss = ""
                ss2 = ""
                ss3 = ""
                ss4 = mondai(hairetu(i))
                zz = ss4.IndexOf("\")
                ss = ss4.Substring(0, zz)
                ss4 = ss4.Substring(zz + 1)
                zz = ss4.IndexOf("\")
                ss2 = ss4.Substring(0, zz)
                ss3 = ss4.Substring(zz + 1)

                If i Mod 2 = 0 Then
                    gyou2(0 + 650 + m, 125 * i + k2 - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(0 + 650 + m + 100, 125 * i + k2 - 100 + 30, ss2, 15)
                    gyou2(0 + 650 + m + 100 + 40, 125 * i + k2 - 100, ss, 15)
                    gyou2(0 + 650 + m + 100 + 40, 125 * i + k2 - 100 + 30, ss3, 15)
                    g.DrawLine(pen1b, 0 + 650 + m + 100, 125 * i + k2 - 100 + 72, 0 + 650 + m + 100 + 180 + k1, 125 * i + k2 - 100 + 72)
                    gyou2(0 + 650 + m + 100 + 40, 125 * i + k2 - 100 + 60, monkotas(hairetu(i)), 15)


                Else
                    gyou2(0 + m, 125 * i + 125 + k2 - 100, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(100 + m, 125 * i + 125 - 100 + k2 + 30, ss2, 15)
                    gyou2(100 + m + 40, 125 * i + 125 - 100 + k2, ss, 15)
                    gyou2(100 + m + 40, 125 * i + 125 - 100 + k2 + 30, ss3, 15)
                    g.DrawLine(pen1b, 100 + m, 125 * i + k2 + 125 - 100 + 72, 100 + m + 180 + k1, 125 * i + k2 + 125 - 100 + 72)
                    gyou2(100 + m + 40, 125 * i + k2 + 125 - 100 + 60, monkotas(hairetu(i)), 15)


                End If
            Next
        End If

        ' PictureBox1 refers to the img bitmap itself. Printing and the clipboard copy both read
        ' the image from the box, so they see exactly what was drawn above.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks for confirmation and, on Yes, puts the image shown in PictureBox1 on the clipboard; on
    ''' No, nothing happens.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
                                        MessageBoxButtons.YesNo,
                                            MessageBoxIcon.Information)

        If result = DialogResult.Yes Then

            With PictureBox1
                ' The Nothing check keeps SetDataObject from being handed a null object. Passing
                ' True asks for the data to stay on the clipboard after this application exits.
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With

            MessageBox.Show("クリックボードにコピーしました。")

        End If

    End Sub
End Class
