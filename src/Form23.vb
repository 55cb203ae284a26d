' Builds a printable worksheet as one image. On load it copies problem data from Form21 and picks
' a regular or bold font set. It then draws the question sheet on the top part of a 1310x1940
' bitmap and the matching answer sheet 1040 pixels lower, and shows the bitmap in PictureBox1.
' Each piece of text goes through gyou2, which walks a marked-up string one character at a time,
' turns marker characters into stacked fractions, roots, italic runs, small digits and tall
' brackets, and wraps lines by width. Button1 prints the picture scaled to one page, and clicking
' the picture copies it to the clipboard.
Imports System.Drawing.Printing
Public Class Form23
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Sheet bitmap that g draws into; Form23_Load hands this same object to PictureBox1, so
    ''' printing and copying use it. Its 1310x1940 size is the ratio the print handler keeps.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' 300x600 target surface; kakko and gyou23 draw onto it through g3, while gyou2 and gkakko
    ''' draw onto the sheet through g.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Fixed font pool; Form23_Load copies either the bold or the regular members into fonttype1 to
    ''' fonttype4, and the layout routines read those slots instead of these fields.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    ''' <summary>
    ''' Title-size fonts; one of them becomes fonttype4, used only for the sheet and answer
    ''' headings.
    ''' </summary>
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)

    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' Italic body font used for runs enclosed in a pair of $ markers.
    ''' </summary>
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' Used by kakko and gkakko to render the brace glyph that they then stretch.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' Italic Latin fonts; one of them becomes fonttype3, used for lowercase letters a to z in
    ''' running text and in fractions.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)

    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' Small fonts; one of them becomes fonttype2 for small digits, and fntt is also used directly
    ''' for the small 2 inside a root.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b draws every fraction rule, root bar, arc and table rule in this form.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)

    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)

    Dim rnd As New Random()


    '宣言
    Public moniti(100) As Integer
    ''' <summary>
    ''' Problem arrays filled from Form21 in Form23_Load, indexes 0 to 100 only. moniti(1) picks the
    ''' layout (1 for the list, 4 for the table), and moniti(10) = 3 widens the table rules by 30
    ''' pixels. mondai(0) is the header text and mondai(1 to 6) the items. For item i, monstkota
    ''' holds up to three answer lines at i, i + 10 and i + 20, and monkotas(i) holds the table
    ''' answer.
    ''' </summary>
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Font slots chosen in Form23_Load: 1 is body text, 2 is small digits, 3 is lowercase Latin,
    ''' and 4 is the heading. gyou2 and gyou23 read them, so they must be set before either routine
    ''' runs.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Counts Shift_JIS bytes. gyou2 compares this count with the string length to tell single-byte
    ''' characters from double-byte ones, for example "A" gives 1 byte and "あ" gives 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function


    '右から切り出す
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' A requested length longer than the string returns the whole string unchanged:
        ' sRight("abc", 5) is "abc" and sRight("abcde", 2) is "de".
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    '左から切り出す
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Same clamping as sRight but from the front: sLeft("abcde", 2) is "ab" and sLeft("ab", 9)
        ' is "ab".
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' The PrintPage handler is attached before any dialog appears, so pd.Print raises it. Both
    ''' dialogs are bound to the same pd, so the chosen printer and page settings apply to one
    ''' document.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        'プリンタなどを選択するダイアログボックスを作成します
        Dim dlg As New PrintDialog()
        '印刷するドキュメントを指定します
        dlg.Document = pd
        'プリント設定ダイアログの作成
        Dim psd As New System.Windows.Forms.PageSetupDialog
        psd.Document = pd
        ' Margins are in hundredths of an inch, so 150 leaves 1.5 inches on every side. They are
        ' set before the setup dialog opens so that it starts from these values.
        psd.PageSettings.Margins.Top = 150
        psd.PageSettings.Margins.Bottom = 150
        psd.PageSettings.Margins.Right = 150
        psd.PageSettings.Margins.Left = 150
        'ダイアログボックスを表示し、[OK]がクリックされたときは印刷する
        If dlg.ShowDialog() = DialogResult.OK Then
            If psd.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scales the whole sheet to fit the margin box on one page, keeping its 1310x1940
    ''' proportions.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As PrintPageEventArgs)
        ' 印刷する領域を取得
        Dim rect As Rectangle = e.MarginBounds   'マージン内を指定
        Dim pimg As Image = PictureBox1.Image
        ' The smaller of the two ratios wins, so the image fits both ways. For example, a 550x800
        ' margin box gives 550/1310 ≈ 0.420 and 800/1940 ≈ 0.412, so the scale is 0.412 and the
        ' image prints at about 540x800 from the margin corner.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        ' 画像を描画
        e.Graphics.DrawImage(PictureBox1.Image, rect)
        ' 次ページは無し
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a tall "{" onto g3. The glyph is rendered on a white 30x60 tile, then stretched to 30
    ''' pixels wide and bai pixels tall; bai = 120 doubles its height. The -10 and -13 offsets pull
    ''' the glyph's padding back so that it lines up with xx and yy. The tile is disposed on every
    ''' call.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Same stretched brace as kakko, but drawn onto the sheet through g. The local img3 and g3
    ''' hide the class fields inside this method, so the shared 300x600 image is left untouched.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img3 As New Bitmap(30, 60)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        g3.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g3.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img3, xx - 10, yy - 13, 30, bai)
        g3.Dispose()
        img3.Dispose()
    End Sub
    ''' <summary>
    ''' Lays out st on the sheet from (xx, yy). Each pass reads the leading character, draws it or
    ''' the construct it opens, and removes it at the end of the pass. x is the pixel advance. y
    ''' counts width in half-width units, with double-byte characters adding 2. The loop count is
    ''' fixed from the starting length, so constructs that swallow several characters append spaces
    ''' to keep st long enough for the remaining passes.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) 'su:最大文字数
        Dim x, y, dy, i2, kk, bun_kari2, ten, teni, tenx, teny, ritu, baix, tenito, tenitoi As Integer
        Dim bun1, bun2, bun_kari, messyo, mo2, mo3 As String
        ' Scratch tile for the stretched brackets; it hides the class-level img3 and g3, so this
        ' routine draws only onto the sheet.
        Dim img3 As New Bitmap(50, 100)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        ' Turned on by Þ and off by Ý, and also turned on by a root mark in a denominator. While
        ' it is on, plain denominator characters are drawn 4 pixels lower. It persists to later
        ' fractions in the same call until Ý resets it.
        Dim hanno As Boolean = False
        dy = 40 ' 行間

        ' Shifts the baseline down 12 pixels, so that numerators and raised digits drawn at yy -
        ' 12 start at the caller's yy.
        yy = 12 + yy



        x = 0
        y = 0
        Dim lll As Integer
        ' The upper bound is evaluated once. For example, "$ab$" runs four passes: the first draws
        ' "ab" and leaves "$" plus seven spaces, the end of that pass drops the "$", and the three
        ' remaining passes draw spaces.
        For lll = 1 To st.Length
            ' The toggles draw nothing but still go through the wrap check and the removal step,
            ' like any other character.
            If Strings.Left(st, 1) = "Þ" Then hanno = True : GoTo yyy
            If Strings.Left(st, 1) = "Ý" Then hanno = False : GoTo yyy
            '説明文字
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, lll) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then x += 22 Else x += 15
                y += 1
                GoTo yyy
            End If
            ' The text between this $ and the next is drawn as one italic run. Each character
            ' costs 32 pixels and 1 width unit. The removed span is padded with its length plus
            ' two spaces, so the loop cannot run out of characters.
            If Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                i2 = st.IndexOf("$")
                bun_kari = Strings.Left(st, i2)
                Dim smp As String = "" : For i = 1 To bun_kari.Length + 2 : smp &= " " : Next
                st = st.Remove(0, i2) & smp
                g.DrawString(bun_kari, fnti, Brushes.Black, xx + x + 3, yy)
                x += bun_kari.Length * 32
                y += bun_kari.Length
                GoTo yyy
            End If
            ' Small digits: Ò and Ó give a raised 2 and 3, drawn 12 pixels up, while ~ and ¡ give
            ' a small 3 and 4 at the normal top. Each advances 12 pixels.
            If Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x += 12
                y += 1
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x += 12
                y += 1
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                x += 12
                y += 1
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                x += 12
                y += 1
                GoTo yyy
            End If
            ' Tall bracket: the glyph is drawn on the 50x100 white tile and stretched to 50x200,
            ' so it stands twice as tall as normal text and can enclose a stacked fraction. The x
            ' offsets differ between opening and closing marks so the glyph sits close to its
            ' contents.
            If Strings.Left(st, 1) = "Í" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img3, xx + x + 5, yy - 12, 50, 200)
                x += 11
                y += 1
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "Ì" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img3, xx + x + 3, yy - 12, 50, 200)
                x += 14 - 5 + 3
                y += 1
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "Ú" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img3, xx + x + 5, yy - 12, 50, 200)
                x += 11
                y += 1
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "Ù" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img3, xx + x + 3, yy - 12, 50, 200)
                x += 14 - 5 + 3
                y += 1
                GoTo yyy
            End If
            'ルート
            If Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                i2 = st.IndexOf("&")
                bun_kari = Strings.Left(st, i2)
                Dim smp As String = "" : For i = 1 To bun_kari.Length + 2 : smp &= " " : Next
                st = st.Remove(0, i2) & smp
                g.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                x += 19
                y += 1
                messyo = bun_kari
                For j = 1 To bun_kari.Length
                    If Strings.Left(messyo, 1) >= "a" And Strings.Left(messyo, lll) < "{" Then
                        g.DrawString(Strings.Left(messyo, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 3)
                        If Strings.Left(messyo, 1) = "m" Or Strings.Left(st, 1) = "w" Then x += 18 Else x += 18
                        y += 1
                    ElseIf Strings.Left(messyo, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + x, yy)
                        x += 10
                        y += 1
                    ElseIf Strings.Left(messyo, 1) >= "'" And Strings.Left(messyo, 1) < ":" Then
                        g.DrawString(Strings.Left(messyo, 1), fonttype1, Brushes.Black, xx + x, yy - 6 + 7)
                        x += 15
                        y += 1
                    Else
                        g.DrawString(Strings.Left(messyo, 1), fonttype1, Brushes.Black, xx + x, yy - 6 + 7)
                        x += 23
                        y += 1
                    End If
                    messyo = messyo.Remove(0, 1)
                Next
                ' The overbar runs from 16 pixels per enclosed character, less 10, to the left of
                ' the current x, ending 5 pixels past it at yy + 1.
                g.DrawLine(pen1b, xx + x - bun_kari.Length * 16 + 10, yy + 1, xx + x + 5, yy + 1)
                GoTo yyy
            End If
            ' Plain run: the text up to the next @ is drawn in one call at 16 pixels per
            ' character.
            If Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                i2 = st.IndexOf("@")
                bun_kari = Strings.Left(st, i2)
                Dim smp As String = "" : For i = 1 To bun_kari.Length + 2 : smp &= " " : Next
                st = st.Remove(0, i2) & smp
                g.DrawString(bun_kari, fonttype1, Brushes.Black, xx + x + 3, yy)
                x += bun_kari.Length * 16
                y += bun_kari.Length
                GoTo yyy
            End If
            ' Run with an arc over it: the angles 185 to 355 sweep across the top of the ellipse.
            ' A 2-character run gets a 24-pixel arc; any other length gets 36.
            If Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                i2 = st.IndexOf("¢")
                bun_kari = Strings.Left(st, i2)
                Dim smp As String = "" : For i = 1 To bun_kari.Length + 2 : smp &= " " : Next
                st = st.Remove(0, i2) & smp
                g.DrawString(bun_kari, fonttype1, Brushes.Black, xx + x + 3, yy)
                If bun_kari.Length = 2 Then
                    g.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                End If
                x += bun_kari.Length * 16
                y += bun_kari.Length
                GoTo yyy
            End If
            ' Plus-minus sign: + and - are drawn 10 pixels apart vertically at one x position.
            If Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                x += 17
                y += 1
                GoTo yyy
            End If
            ' ^ is a small 2 drawn at the same top as body text, so its smaller size leaves it in
            ' superscript position.
            If Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                x += 12
                y += 1
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x += 12
                y += 1
                GoTo yyy
            End If

            If Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x += 12
                y += 1
                GoTo yyy
            End If
            ' Fraction #num/den#. For "#1/2#", bun1 becomes "1" and bun2 becomes "2", and st is
            ' left starting with the closing "#", which the removal at the end of the pass drops.
            ' The long space padding covers the passes that the swallowed characters would have
            ' used.
            If Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  " : i2 = st.IndexOf("/") : bun1 = Strings.Left(st, i2) : st = st.Remove(0, i2 + 1) & "                   　  " : i2 = st.IndexOf("#") : bun2 = Strings.Left(st, i2) : st = st.Remove(0, i2) & "                    　 "

                x += 2

                ' A numerator of "0" prints as a bare 0, and a denominator of "1" prints the
                ' numerator inline, so neither case draws a rule.
                If bun1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                    x += 15
                    y += 1
                Else
                    If bun2 = "1" Then
                        g.DrawString(bun1, fonttype1, Brushes.Black, xx + x, yy)
                        x += bun1.Length * 15
                        y += bun1.ToString.Length
                    Else
                        ' The numerator is narrower than the denominator, so it is centered by 7
                        ' pixels for each extra denominator character; "1" over "12" gives teni =
                        ' 7.
                        If bun1.ToString.Length < bun2.ToString.Length Then
                            teni = (bun2.ToString.Length - bun1.ToString.Length) * 7
                            baix = xx + x + 5 : teny = 0 : tenx = 0 : tenito = 0 : ten = 0 : tenitoi = 0
                            For i = 0 To bun1.Length - 1
                                ' √ in the numerator: kk marks where the bar starts and ritu
                                ' counts the characters from the root to the end, so the bar after
                                ' the loop is 15 × ritu - 7 pixels long.
                                If bun1.Substring(i, 1) = "√" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, baix + teni, yy - 12)
                                    tenx = baix + 15 + 5 : baix = baix + 15 + 2 : teny = 6 : ten = 2
                                    kk = baix
                                    ritu = bun1.Length - bun1.IndexOf("√")
                                ElseIf bun1.Substring(i, 1) = "Æ" Then
                                    g.DrawString("+", fonttype1, Brushes.Black, baix + teni, yy - 14)
                                    g.DrawString("-", fonttype1, Brushes.Black, baix + teni, yy - 4)
                                    baix = baix + 14
                                Else
                                    If bun1.Substring(i, 1) = "^" Then
                                        g.DrawString("2", fonttype2, Brushes.Black, baix + teni + 4, yy - 12)
                                        baix = baix + 10
                                    Else
                                        If bun1.Substring(i, 1) >= "a" And bun1.Substring(i, 1) <= "z" Then
                                            g.DrawString(bun1.Substring(i, 1), fonttype3, Brushes.Black, baix + teni, yy - 12 - 5 + 2)
                                        Else
                                            g.DrawString(bun1.Substring(i, 1), fonttype1, Brushes.Black, baix + teni, yy - 12)
                                        End If
                                        baix = baix + 14
                                    End If
                                End If
                                ' teny = 6 flags a root in the numerator. tenitoi records the x
                                ' just before a later + or -, so the root bar can stop at that
                                ' sign.
                                If teny = 6 Then
                                    If bun1.Substring(i, 1) = "+" Or bun1.Substring(i, 1) = "-" Then tenitoi = baix + 5 - 14
                                End If
                            Next

                            If bun1.IndexOf("√") >= 0 Then g.DrawLine(pen1b, kk + teni, yy - 11, kk + teni + 15 * ritu - 7, yy - 11)

                            ' Denominator characters sit on a fixed 15-pixel grid, 23 pixels below
                            ' the numerator. ß and á draw a root with a 10 or 25 pixel bar and
                            ' switch on the lowered mode.
                            For i = 0 To bun2.Length - 1
                                If bun2.Substring(i, 1) >= "a" And bun2.Substring(i, 1) <= "z" Then
                                    g.DrawString(bun2.Substring(i, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12 - 5 + 2)
                                ElseIf bun2.Substring(i, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12 + 2)
                                ElseIf bun2.Substring(i, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 8)
                                    hanno = True
                                    g.DrawLine(pen1b, xx + x + 15 + 15 * (i + 1), 25 + yy - 9, xx + x + 15 + 15 * (i + 1) + 10, 25 + yy - 9)
                                ElseIf bun2.Substring(i, 1) = "á" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 8)
                                    hanno = True
                                    g.DrawLine(pen1b, xx + x + 15 + 15 * (i + 1), 25 + yy - 9, xx + x + 15 + 15 * (i + 1) + 25, 25 + yy - 9)
                                Else
                                    If hanno = False Then
                                        g.DrawString(bun2.Substring(i, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12)
                                    Else
                                        g.DrawString(bun2.Substring(i, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 8)
                                    End If
                                End If
                            Next
                            ' Rule width comes from the denominator: 13 pixels per character plus
                            ' 5. For a denominator of "12": tenitoi = 31, the rule spans xx + x +
                            ' 5 to xx + x + 44, x grows by 43 and the width count by 3.
                            tenitoi = bun2.ToString.Length * 13 + 5
                            g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + tenitoi + 13, 25 + yy - 12)
                            x += tenitoi + 7 + 5
                            y += bun2.ToString.Length + 1
                        Else
                            ' The denominator is the same length or shorter, so it is shifted
                            ' right by teni, plus 2 more when the numerator holds a root.
                            teni = (bun1.ToString.Length - bun2.ToString.Length) * 7
                            baix = xx + x + 5 : teny = 0 : tenx = 0 : tenito = 0 : ten = 0 : tenitoi = 0
                            For i = 0 To bun1.Length - 1
                                If bun1.Substring(i, 1) = "√" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, baix, yy - 12) : tenx = baix + 15 + 5 : baix = baix + 15 + 2 : teny = 6 : ten = 2
                                ElseIf bun1.Substring(i, 1) = "Æ" Then
                                    g.DrawString("+", fonttype1, Brushes.Black, baix, yy - 14) : g.DrawString("-", fonttype1, Brushes.Black, baix, yy - 4) : baix = baix + 14
                                Else
                                    If bun1.Substring(i, 1) = "^" Then
                                        g.DrawString("2", fonttype2, Brushes.Black, baix + 4, yy - 12) : baix = baix + 10
                                    Else
                                        If bun1.Substring(i, 1) >= "a" And bun1.Substring(i, 1) <= "z" Then
                                            g.DrawString(bun1.Substring(i, 1), fonttype3, Brushes.Black, baix, yy - 12 - 5)
                                        Else
                                            g.DrawString(bun1.Substring(i, 1), fonttype1, Brushes.Black, baix, yy - 12)
                                        End If
                                        baix = baix + 14
                                    End If
                                End If
                                If teny = 6 Then
                                    If bun1.Substring(i, 1) = "+" Or bun1.Substring(i, 1) = "-" Then tenitoi = baix + 5 - 14
                                End If
                            Next
                            ' The root bar stops at the first + or - after the √ when there is
                            ' one, so in √2+1 only the 2 is covered. Otherwise it runs to 5 pixels
                            ' past the numerator.
                            If teny = 6 Then
                                tenito = baix + 5
                                If tenito > tenitoi And tenitoi > 0 Then
                                    g.DrawLine(pen1b, tenx, yy - 11, tenitoi, yy - 11)
                                Else
                                    g.DrawLine(pen1b, tenx, yy - 11, tenito, yy - 11)
                                End If
                            End If
                            For i = 0 To bun2.Length - 1
                                If bun2.Substring(i, 1) >= "a" And bun2.Substring(i, 1) <= "z" Then
                                    g.DrawString(bun2.Substring(i, 1), fonttype3, Brushes.Black, xx + x + 5 + teni + ten + 15 * i, 23 + yy - 12 - 5 + 2)
                                ElseIf bun2.Substring(i, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + teni + ten + 15 * i, 23 + yy - 12 + 2)
                                ElseIf bun2.Substring(i, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + teni + ten + 15 * i, 23 + yy - 8)
                                    hanno = True
                                    g.DrawLine(pen1b, xx + x + 15 + teni + ten + 15 * (i + 1), 25 + yy - 9, xx + x + 15 + teni + ten + 15 * (i + 1) + 10, 25 + yy - 9)
                                ElseIf bun2.Substring(i, 1) = "á" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + teni + ten + 15 * i, 23 + yy - 8)
                                    hanno = True
                                    g.DrawLine(pen1b, xx + x + 15 + teni + ten + 15 * (i + 1), 25 + yy - 9, xx + x + 15 + teni + ten + 15 * (i + 1) + 25, 25 + yy - 9)
                                Else
                                    If hanno = False Then
                                        g.DrawString(bun2.Substring(i, 1), fonttype1, Brushes.Black, xx + x + 5 + teni + ten + 15 * i, 23 + yy - 12)
                                    Else
                                        g.DrawString(bun2.Substring(i, 1), fonttype1, Brushes.Black, xx + x + 5 + teni + ten + 15 * i, 23 + yy - 8)
                                    End If
                                End If
                            Next
                            ' Here the numerator sets the rule: 14 pixels per character plus 5,
                            ' and 6 more when a root is present.
                            tenitoi = bun1.ToString.Length * 14 + 5
                            g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + tenitoi + 7 + teny, 25 + yy - 12)
                            x += tenitoi + 7 + 5 + teny - 5
                            y += bun1.ToString.Length + 1
                        End If
                    End If
                End If
                GoTo yyy
            End If
            ' Default character: drawn in fonttype1. A single-byte character advances 14 pixels
            ' and 1 width unit; a double-byte one advances 28 pixels and 2 units, except "°",
            ' which takes only 12 pixels.
            g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)
            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                x += 14
                y += 1
                GoTo yyy
            Else
                If Strings.Left(st, 1) = "°" Then
                    x += 12
                Else
                    x += 28
                End If
                y += 2
            End If
' Wrap check: with su = 30 a line breaks at 60 width units or past 810 pixels. If the next
' character is a period or comma, it is drawn at the end of this line so the new line never starts
' with it. One space is appended to keep the pass count covered, and the current character is
' removed early so that the end of the pass drops the punctuation.
yyy:
            If y >= su * 2 Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                i2 = x
                y = 0
                yy = yy + dy
                x = 0
            End If
            ' Consumes the character handled in this pass; this removal is what moves the loop
            ' through st.
            st = st.Remove(0, 1)
        Next
        g3.Dispose()
        img3.Dispose()
    End Sub
    ''' <summary>
    ''' Same markup as gyou2, but the marks are drawn onto g3 (the 300x600 image), and there is no
    ''' lowered denominator mode.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) 'su:最大文字数
        Dim x, y, dy, i2, kk, bun_kari2, ten, teni, tenx, teny, ritu, baix, tenito, tenitoi As Integer
        Dim bun1, bun2, bun_kari, messyo, mo2, mo3 As String

        ' Scratch tile for the stretched brackets; it is named g4 because g3 here is the
        ' class-level drawing target.
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)

        dy = 40 ' 行間

        yy = 12 + yy
        x = 0
        y = 0
        For lll = 1 To st.Length
            '説明文字
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then x += 22 Else x += 15
                y += 1
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                i2 = st.IndexOf("$")
                bun_kari = Strings.Left(st, i2)
                Dim smp As String = "" : For i = 1 To bun_kari.Length + 2 : smp &= " " : Next
                st = st.Remove(0, i2) & smp
                g3.DrawString(bun_kari, fnti, Brushes.Black, xx + x + 3, yy)
                x += bun_kari.Length * 32
                y += bun_kari.Length
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x += 12
                y += 1
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x += 12
                y += 1
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                x += 12
                y += 1
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                x += 12
                y += 1
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "Í" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + x + 5, yy - 12, 50, 200)
                x += 11
                y += 1
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + x + 3, yy - 12, 50, 200)
                x += 14 - 5 + 3
                y += 1
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + x + 5, yy - 12, 50, 200)
                x += 11
                y += 1
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + x + 3, yy - 12, 50, 200)
                x += 14 - 5 + 3
                y += 1
                GoTo yyy
            End If
            'ルート
            If Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                i2 = st.IndexOf("&")
                bun_kari = Strings.Left(st, i2)
                Dim smp As String = "" : For i = 1 To bun_kari.Length + 2 : smp &= " " : Next
                st = st.Remove(0, i2) & smp
                g3.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                x += 19
                y += 1
                messyo = bun_kari
                For j = 1 To bun_kari.Length
                    ' Inside roots, letters use fntcc and other characters use fnt directly, so
                    ' the bold font set does not apply there.
                    If Strings.Left(messyo, 1) >= "a" And Strings.Left(messyo, lll) < "{" Then
                        g3.DrawString(Strings.Left(messyo, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 3)
                        If Strings.Left(messyo, 1) = "m" Or Strings.Left(st, 1) = "w" Then x += 18 Else x += 18
                        y += 1
                    ElseIf Strings.Left(messyo, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + x, yy)
                        x += 10
                        y += 1
                    ElseIf Strings.Left(messyo, 1) >= "'" And Strings.Left(messyo, 1) < ":" Then
                        g3.DrawString(Strings.Left(messyo, 1), fnt, Brushes.Black, xx + x, yy - 6 + 7)
                        x += 15
                        y += 1
                    Else
                        g3.DrawString(Strings.Left(messyo, 1), fnt, Brushes.Black, xx + x, yy - 6 + 7)
                        x += 23
                        y += 1
                    End If

                    messyo = messyo.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + x - bun_kari.Length * 16 + 10, yy + 1, xx + x + 5, yy + 1)
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                i2 = st.IndexOf("@")
                bun_kari = Strings.Left(st, i2)
                Dim smp As String = "" : For i = 1 To bun_kari.Length + 2 : smp &= " " : Next
                st = st.Remove(0, i2) & smp
                g3.DrawString(bun_kari, fonttype1, Brushes.Black, xx + x + 3, yy)
                x += bun_kari.Length * 16
                y += bun_kari.Length
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                i2 = st.IndexOf("¢")
                bun_kari = Strings.Left(st, i2)
                Dim smp As String = "" : For i = 1 To bun_kari.Length + 2 : smp &= " " : Next
                st = st.Remove(0, i2) & smp
                g3.DrawString(bun_kari, fonttype1, Brushes.Black, xx + x + 3, yy)
                If bun_kari.Length = 2 Then
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                End If
                x += bun_kari.Length * 16
                y += bun_kari.Length
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                x += 17
                y += 1
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                x += 12
                y += 1
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x += 12
                y += 1
                GoTo yyy
            End If

            If Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x += 12
                y += 1
                GoTo yyy
            End If
            If Strings.Left(st, 1) = "#" Then
                ' Same fraction parsing and padding as gyou2: bun1 is the text before "/" and bun2
                ' the text up to the closing "#".
                st = st.Remove(0, 1) & "  " : i2 = st.IndexOf("/") : bun1 = Strings.Left(st, i2) : st = st.Remove(0, i2 + 1) & "                   　  " : i2 = st.IndexOf("#") : bun2 = Strings.Left(st, i2) : st = st.Remove(0, i2) & "                    　 "

                x += 2

                If bun1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                    x += 15
                    y += 1
                Else
                    If bun2 = "1" Then
                        g3.DrawString(bun1, fonttype1, Brushes.Black, xx + x, yy)
                        x += bun1.Length * 15
                        y += bun1.ToString.Length
                    Else
                        If bun1.ToString.Length < bun2.ToString.Length Then
                            teni = (bun2.ToString.Length - bun1.ToString.Length) * 7
                            baix = xx + x + 5 : teny = 0 : tenx = 0 : tenito = 0 : ten = 0 : tenitoi = 0
                            For i = 0 To bun1.Length - 1
                                If bun1.Substring(i, 1) = "√" Then
                                    g3.DrawString("√", fonttype1, Brushes.Black, baix + teni, yy - 12) : tenx = baix + 15 + 5 : baix = baix + 15 + 2 : teny = 6 : ten = 2
                                ElseIf bun1.Substring(i, 1) = "Æ" Then
                                    g3.DrawString("+", fonttype1, Brushes.Black, baix + teni, yy - 14) : g3.DrawString("-", fonttype1, Brushes.Black, baix + teni, yy - 4) : baix = baix + 14
                                Else
                                    If bun1.Substring(i, 1) = "^" Then
                                        g3.DrawString("2", fonttype2, Brushes.Black, baix + teni + 4, yy - 12) : baix = baix + 10
                                    Else
                                        If bun1.Substring(i, 1) >= "a" And bun1.Substring(i, 1) <= "z" Then
                                            g3.DrawString(bun1.Substring(i, 1), fonttype3, Brushes.Black, baix + teni, yy - 12 - 5 + 2)
                                        Else
                                            g3.DrawString(bun1.Substring(i, 1), fonttype1, Brushes.Black, baix + teni, yy - 12)
                                        End If
                                        baix = baix + 14
                                    End If
                                End If
                                If teny = 6 Then
                                    If bun1.Substring(i, 1) = "+" Or bun1.Substring(i, 1) = "-" Then tenitoi = baix + 5 - 14
                                End If
                            Next
                            ' The root bar starts 3 pixels before tenx and spans 15 pixels for
                            ' each character from the √ to the end, less 7.
                            If bun1.IndexOf("√") >= 0 Then g3.DrawLine(pen1b, tenx - 3 + teni, yy - 11, tenx - 3 + teni + 15 * (bun1.Length - bun1.IndexOf("√")) - 7, yy - 11)
                            ' Denominator letters use fonttype3 and every other character uses
                            ' fonttype1, with no root or ^ handling.
                            For i = 0 To bun2.Length - 1
                                If bun2.Substring(i, 1) >= "a" And bun2.Substring(i, 1) <= "z" Then
                                    g3.DrawString(bun2.Substring(i, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(bun2.Substring(i, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12)
                                End If
                            Next
                            tenitoi = bun2.ToString.Length * 13 + 5
                            g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + tenitoi + 13, 25 + yy - 12)
                            x += tenitoi + 7 + 5
                            y += bun2.ToString.Length + 1
                        Else
                            teni = (bun1.ToString.Length - bun2.ToString.Length) * 7
                            baix = xx + x + 5 : teny = 0 : tenx = 0 : tenito = 0 : ten = 0 : tenitoi = 0
                            For i = 0 To bun1.Length - 1
                                If bun1.Substring(i, 1) = "√" Then
                                    g3.DrawString("√", fonttype1, Brushes.Black, baix, yy - 12) : tenx = baix + 15 + 5 : baix = baix + 15 + 2 : teny = 6 : ten = 2
                                ElseIf bun1.Substring(i, 1) = "Æ" Then
                                    g3.DrawString("+", fonttype1, Brushes.Black, baix, yy - 14) : g3.DrawString("-", fonttype1, Brushes.Black, baix, yy - 4) : baix = baix + 14
                                Else
                                    If bun1.Substring(i, 1) = "^" Then
                                        g3.DrawString("2", fonttype2, Brushes.Black, baix + 4, yy - 12) : baix = baix + 10
                                    Else
                                        If bun1.Substring(i, 1) >= "a" And bun1.Substring(i, 1) <= "z" Then
                                            g3.DrawString(bun1.Substring(i, 1), fonttype3, Brushes.Black, baix, yy - 12 - 5 + 2)
                                        Else
                                            g3.DrawString(bun1.Substring(i, 1), fonttype1, Brushes.Black, baix, yy - 12)
                                        End If
                                        baix = baix + 14
                                    End If
                                End If
                                If teny = 6 Then
                                    If bun1.Substring(i, 1) = "+" Or bun1.Substring(i, 1) = "-" Then tenitoi = baix + 5 - 14
                                End If
                            Next
                            ' As in gyou2, the bar ends at a + or - recorded after the root, or
                            ' else 5 pixels past the numerator.
                            If teny = 6 Then
                                tenito = baix + 5
                                If tenito > tenitoi And tenitoi > 0 Then
                                    g3.DrawLine(pen1b, tenx, yy - 11, tenitoi, yy - 11)
                                Else
                                    g3.DrawLine(pen1b, tenx, yy - 11, tenito, yy - 11)
                                End If
                            End If
                            For i = 0 To bun2.Length - 1
                                If bun2.Substring(i, 1) >= "a" And bun2.Substring(i, 1) <= "z" Then
                                    g3.DrawString(bun2.Substring(i, 1), fonttype3, Brushes.Black, xx + x + 5 + teni + ten + 15 * i, 23 + yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(bun2.Substring(i, 1), fonttype1, Brushes.Black, xx + x + 5 + teni + ten + 15 * i, 23 + yy - 12)
                                End If
                            Next
                            tenitoi = bun1.ToString.Length * 14 + 5
                            g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + tenitoi + 7 + teny, 25 + yy - 12)
                            x += tenitoi + 7 + 5 + teny - 5
                            y += bun1.ToString.Length + 1
                        End If
                    End If
                End If
                GoTo yyy
            End If
            g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)
            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                x += 14
                y += 1
                GoTo yyy
            Else
                If Strings.Left(st, 1) = "°" Then
                    x += 12
                Else
                    x += 28
                End If
                y += 2
            End If
yyy:
            ' Same wrap rule and punctuation carry as gyou2, drawing onto g3.
            If y >= su * 2 Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                i2 = x
                y = 0
                yy = yy + dy
                x = 0
            End If
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()

    End Sub

    Private Sub Form23_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Picks the font set before any text is drawn; gyou2 reads these slots on every call. When
        ' Form21.RadioButton1 is checked, the bold members are used.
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

        Dim ii As Integer = 0
        ' Copies indexes 0 to 100 only, so mondai(101) to mondai(120) stay Nothing here.
        For ii = 0 To 100
            mondai(ii) = Form21.mondai(ii)
            moniti(ii) = Form21.moniti(ii)
            monstkota(ii) = Form21.monstkota(ii)
            monkotas(ii) = Form21.monkotas(ii)
        Next
        ' Layout 2 is folded into layout 1, so it is drawn as the two-column list.
        If moniti(1) = 2 Then moniti(1) = 1
        Dim x, y, dy, i2, haba, kk, bun_kari, bun_kari2, ten, teni, tenx, teny, ritu, baix, tenito, tenitoi As Integer
        Dim bun1, bun2, messyo, mo2, mo3 As String
        ' A new Bitmap starts transparent, so the sheet is filled white first; the print and the
        ' clipboard copy then show a white page.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' The heading is either the prefix 小テスト with the number from TextBox1 at x = 190, or the
        ' free title from TextBox2 at x = 100.
        If Form21.RadioButton40.Checked Then
            g.DrawString("小テスト" & Form21.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form21.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        ' An optional box for class, number and name, drawn at the top right.
        If Form21.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' x now serves as the vertical offset of the answer half (1040 pixels down). y serves as a
        ' 70-pixel indent for list answers.
        x = 1040 : y = 70
        If Form21.RadioButton40.Checked Then
            g.DrawString("小テスト" & Form21.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + x)
        Else
            g.DrawString(Form21.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + x)
        End If

        If Form21.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + x)
            g.DrawRectangle(pen1b, 740, 30 + x, 550, 60)
        End If


        ' List layout: odd items go in the left column and even items at x = 650, two per row 250
        ' pixels apart. Items 1 and 2 sit at 150, 3 and 4 at 400, and 5 and 6 at 650. The question
        ' side wraps at 30 units.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 30)
                End If
            Next
        End If


        If moniti(1) = 1 Then
            gyou2(0, 90 + x, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + x - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 35)
                    ' Up to three answer lines per item, each prefixed with "=" and placed 50
                    ' pixels apart below the question. Empty entries are skipped, and so are
                    ' Nothing entries, because in VB Nothing compares equal to "".
                    If monstkota(i) <> "" Then gyou2(y + 650, 125 * i + x - 100 + 50, "=" & monstkota(i), 35)
                    If monstkota(i + 10) <> "" Then gyou2(y + 650, 125 * i + x + 50 - 100 + 50, "=" & monstkota(i + 10), 35)
                    If monstkota(i + 20) <> "" Then gyou2(y + 650, 125 * i + x + 100 - 100 + 50, "=" & monstkota(i + 20), 35)
                Else
                    gyou2(0, 125 * i + 125 + x - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 35)
                    If monstkota(i) <> "" Then gyou2(y, 125 * i + 125 + x - 100 + 50, "=" & monstkota(i), 35)
                    If monstkota(i + 10) <> "" Then gyou2(y, 125 * i + 125 + x + 50 - 100 + 50, "=" & monstkota(i + 10), 35)
                    If monstkota(i + 20) <> "" Then gyou2(y, 125 * i + 125 + x + 100 - 100 + 50, "=" & monstkota(i + 20), 35)
                End If
            Next
        End If
        '========================================================
        '表 
        '========================================================
        x = 0 : If moniti(10) = 3 Then haba = 30 Else haba = 0

        ' Table layout: each item must hold two backslashes. "a\b\c" splits into ttt = "a", ttt2 =
        ' "b" and ttt3 = "c"; without them IndexOf returns -1 and Substring throws. ttt is drawn
        ' on the top row, with ttt2 and ttt3 side by side on the row below, and a rule 72 pixels
        ' under the top.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                Dim ttt As String = ""
                Dim ttt2 As String = ""
                Dim ttt3 As String = ""
                mo2 = mondai(i)
                i2 = mo2.IndexOf("\")

                ttt = mo2.Substring(0, i2)
                mo2 = mo2.Substring(i2 + 1)
                i2 = mo2.IndexOf("\")

                ttt2 = mo2.Substring(0, i2)
                ttt3 = mo2.Substring(i2 + 1)


                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + x - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(750, 125 * i + x - 100 + 30, ttt2, 15)
                    gyou2(790, 125 * i + x - 100, ttt, 15)
                    gyou2(790, 125 * i + x - 100 + 30, ttt3, 15)
                    g.DrawLine(pen1b, 750, 125 * i + x - 100 + 72, 930 + haba, 125 * i + x - 100 + 72)
                Else
                    gyou2(0, 125 * i + 125 + x - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100, 125 * i + 125 - 100 + x + 30, ttt2, 15)
                    gyou2(140, 125 * i + 125 - 100 + x, ttt, 15)
                    gyou2(140, 125 * i + 125 - 100 + x + 30, ttt3, 15)
                    g.DrawLine(pen1b, 100, 125 * i + 125 - 100 + 72, 280 + haba, 125 * i + 125 - 100 + 72)
                End If
            Next
        End If


        ' y is reset to 0, so table answers are not indented, and x moves the drawing to the
        ' answer half.
        y = 0 : x = 1040


        '========================================================
        '表の解答
        '========================================================

        If moniti(1) = 4 Then
            gyou2(0, 90 + x, mondai(0), 20)
            For i = 1 To 6
                Dim ttt As String = ""
                Dim ttt2 As String = ""
                Dim ttt3 As String = ""
                mo2 = mondai(i)
                i2 = mo2.IndexOf("\")

                ttt = mo2.Substring(0, i2)
                mo2 = mo2.Substring(i2 + 1)
                i2 = mo2.IndexOf("\")

                ttt2 = mo2.Substring(0, i2)
                ttt3 = mo2.Substring(i2 + 1)


                If i Mod 2 = 0 Then
                    gyou2(650 + y, 125 * i + x - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(650 + y + 100, 125 * i + x - 100 + 30, ttt2, 15)
                    gyou2(650 + y + 100 + 40, 125 * i + x - 100, ttt, 15)
                    gyou2(650 + y + 100 + 40, 125 * i + x - 100 + 30, ttt3, 15)
                    g.DrawLine(pen1b, 650 + y + 100, 125 * i + x - 100 + 72, 650 + y + 100 + 180 + haba, 125 * i + x - 100 + 72)
                    ' The answer starts 60 pixels below the row top. With gyou2's 12-pixel shift
                    ' it begins at the rule's height, under ttt.
                    gyou2(650 + y + 100 + 40, 125 * i + x - 100 + 60, monkotas(i), 15)
                Else
                    gyou2(0 + y, 125 * i + 125 + x - 100, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100 + y, 125 * i + 125 - 100 + x + 30, ttt2, 15)
                    gyou2(100 + y + 40, 125 * i + 125 - 100 + x, ttt, 15)
                    gyou2(100 + y + 40, 125 * i + 125 - 100 + x + 30, ttt3, 15)
                    g.DrawLine(pen1b, 100 + y, 125 * i + x + 125 - 100 + 72, 100 + y + 180 + haba, 125 * i + x + 125 - 100 + 72)
                    gyou2(100 + y + 40, 125 * i + x + 125 - 100 + 60, monkotas(i), 15)
                End If
            Next
        End If


        ' The picture box shares this bitmap object, so printing and clipboard copy read whatever
        ' has been drawn into img.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks before copying. The second argument True keeps the image on the clipboard after the
    ''' application exits, and nothing is copied while the picture box is empty.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult =
        MessageBox.Show(
        "クリックボードにコピーしますか？",
        "",
        MessageBoxButtons.YesNo,
        MessageBoxIcon.Asterisk)

        If result = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then Clipboard.SetDataObject(.Image, True)
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
