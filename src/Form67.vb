''' <summary>
''' Builds a printable quiz page as one 1310 by 1940 bitmap: Load reads settings, item texts and
''' chosen item numbers from Form61, draws the question sheet on the upper half and the matching
''' answer sheet 1040 pixels lower. Text is placed by gyou2, which walks a string holding inline
''' marker characters for raised digits, tall brackets, root signs, arcs and stacked fractions,
''' advancing a pen offset and wrapping lines; gyou23 and kakko draw the same way onto the separate
''' img3 surface. The finished bitmap goes into PictureBox1, from which Button1 prints it scaled
''' into the page margins and a click can copy it to the clipboard. All routines share the
''' class-level Graphics objects and the fonttype fields, and Load sets those fonts before its first
''' layout call.
''' </summary>
Public Class Form67
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The page bitmap. Load paints both sheets on it through g, gyou2 and gkakko draw here too,
    ''' and it becomes PictureBox1.Image, so it is the image that is printed and copied.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Drawing surface for kakko and gyou23 through g3; at 300 by 600 pixels, anything they place
    ''' outside that area is clipped.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic) ' <=2年テスト を追加する時
    ''' <summary>
    ''' Fonts are created once with the form and shared by every drawing call; Load picks fonttype1
    ''' to fonttype4 from among them.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic) '2020/4/8 追加
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic) '2020/6/23 追加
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
    ''' Nothing until Load assigns them from the bold or regular set. gyou2 and gyou23 draw with
    ''' fonttype1, 2 and 3 and the titles use fonttype4, so drawing with them before Load has run
    ''' would pass a null font to DrawString.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' pen1b draws every overline, fraction bar, arc and name-box rectangle in this class.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    '-----------------------------------
    Dim rnd As New Random
    ''' <summary>
    ''' Filled from Form61 in Load for indices 0 to 100. moniti(1) picks the layout in Load (1 for
    ''' plain items with up to three answer lines, 4 for items split into three parts), and
    ''' moniti(10) = 3 lengthens the mode-4 answer rule by 30 pixels.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Answer text printed under each mode-4 item on the answer half, looked up by the same item
    ''' number as mondai.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' mondai(0) is the heading drawn above the items; the entries picked by the four numbers in
    ''' q23 are the items. It has 121 slots, but Load copies only 0 to 100.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Read at stride 10: for item number q, entries q, q + 10 and q + 20 hold up to three answer
    ''' lines, and an empty string means that line is skipped.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Counts bytes in Shift_JIS, which gives 1 for a half-width character and 2 for a full-width
    ''' one; gyou2 and gyou23 compare this with the character count to choose the advance width.
    ''' </summary>
    Public Shared Function LenB(stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the whole string when iLength exceeds its length, else the last iLength characters,
    ''' so sRight("abcde", 2) is "de". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(stTarget As String, iLength As Integer) As String
        Return If(iLength > stTarget.Length, stTarget, stTarget.Substring(stTarget.Length - iLength))
    End Function
    ''' <summary>
    ''' Same rule from the left: sLeft("abc", 5) is "abc" and sLeft("abcde", 2) is "ab".
    ''' </summary>
    Public Shared Function sLeft(stTarget As String, ByVal iLength As Integer) As String
        Return If(iLength > stTarget.Length, stTarget, stTarget.Substring(0, iLength))
    End Function

    ''' <summary>
    ''' Wires pd to pd_PrintPage, then shows the printer dialog and the page setup dialog on the
    ''' same document, so the printer, paper and margins chosen there are what PrintPage receives in
    ''' its event arguments.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '印刷ボタン

        Dim pd As New System.Drawing.Printing.PrintDocument()
        ' イベントハンドラー追加
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        'PrintDialog作成
        Dim pdlg As New PrintDialog()
        'プリントドキュメントを設定
        pdlg.Document = pd

        'PageSetupDialog作成
        Dim psd As New PageSetupDialog()
        'プリントドキュメントを設定
        psd.Document = pd

        ' Margins are in hundredths of an inch, so 150 is 1.5 inches on each side. They are set
        ' before the page setup dialog opens, so they appear there as starting values the user can
        ' change.
        psd.PageSettings.Margins.Top = 150 '上余白
        psd.PageSettings.Margins.Bottom = 150 '下余白
        psd.PageSettings.Margins.Right = 150 '右余白
        psd.PageSettings.Margins.Left = 150 '左余白
        ' Printing happens only if both dialogs return OK, in this order; Cancel in either one
        ' leaves nothing printed.
        If pdlg.ShowDialog() = DialogResult.OK Then
            'ページ設定ダイアログを表示
            If psd.ShowDialog() = DialogResult.OK Then
                ' Print raises PrintPage, and because the handler sets HasMorePages to False it is
                ' raised once, giving a single sheet.
                pd.Print()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scales the page image to fit the margin rectangle, keeping its aspect ratio.
    ''' PictureBox1.Image must be set, which Load does.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        'Margins（）は、余白、ページの戦闘を起点とした座標を入れる。
        Dim bounds As Rectangle = e.MarginBounds
        ' Example: on letter paper with these margins the bounds are 550 by 800. For the 1310 by
        ' 1940 page the width ratio is about 0.420 and the height ratio about 0.412, so the
        ' smaller 0.412 wins and the image prints at 540 by 800.
        Dim pimg As Image = PictureBox1.Image
        Dim scale As Double = Math.Min(bounds.Width / pimg.Width, bounds.Height / pimg.Height)
        ' The rectangle keeps the margin's top-left corner, so any leftover space falls to the
        ' right or below the image instead of being split around it.
        bounds = New Rectangle(bounds.X, bounds.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        ' 印刷するイメージを余白内に描画
        e.Graphics.DrawImage(PictureBox1.Image, bounds)
        ' 印刷ページが用紙一枚で終わるかどうか
        e.HasMorePages = False 'Falseは一枚だけ
    End Sub

    ''' <summary>
    ''' Renders "{" with fntc on a 30 by 60 white tile, then stretches the tile onto g3 so the brace
    ''' is bai pixels tall; the white background also covers whatever g3 held in that rectangle. The
    ''' tile is made and disposed on every call.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        '↑カッコの描画サブルーチン

        Dim img8 As New Bitmap(30, 60)
        Dim g8 As Graphics = Graphics.FromImage(img8)
        g8.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g8.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The -10 and -13 offsets place the tile's top-left corner up and to the left of (xx, yy);
        ' the width stays 30 and only the height follows bai.
        g3.DrawImage(img8, xx - 10, yy - 13, 30, bai)
        g8.Dispose()
        img8.Dispose()
    End Sub
    ''' <summary>
    ''' Same brace drawing as kakko, but it lands on the main page through g instead of g3.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        '↑カッコの描画サブルーチン

        Dim img8 As New Bitmap(30, 60)
        Dim g8 As Graphics = Graphics.FromImage(img8)
        g8.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g8.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img8, xx - 10, yy - 13, 30, bai)
        g8.Dispose()
        img8.Dispose()

    End Sub

    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        '↑2行描画サブルーチン

        Dim kigoum, kigouh, kigour, stmin As String
        Dim x1, x2, a, b, c, d, e, f, h, i, j, k, l, m, n As Integer
        Dim img13 As New Bitmap(50, 100)
        Dim g13 As Graphics = Graphics.FromImage(img13)
        Dim flg As Boolean = False
        ' c is the line spacing used on wrap, and the extra 12 on yy lets raised digits and
        ' numerators drawn at yy - 12 stay at or below the yy the caller passed.
        c = 40
        yy = 12 + yy
        a = 0
        b = 0
        ' The pass count is taken once from the starting length. Each pass reads only the first
        ' character of st and drops it at the end of the pass, so st shrinks as it is drawn.
        For f1 As Integer = 1 To st.Length
            ' The two toggle markers set or clear flg without drawing or moving the pen; flg
            ' matters only when fraction denominators are drawn later in the same call.
            If Strings.Left(st, 1) = "Þ" Then
                flg = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                flg = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, f1) < "{" Then   'aからzのアルファベットであれば
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 2)
                ' "m" and "w" advance 22 pixels, other letters 15, and each letter counts one unit
                ' toward the wrap limit.
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    a = a + 22
                Else
                    a = a + 15
                End If
                b = b + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' The token is cut out and spaces are appended (three here, length + 2 more below)
                ' because the pass count was fixed from the starting length. The padding keeps st
                ' from running empty, so the Remove at the end of every pass has a character to
                ' drop; the leftover passes draw those spaces, each adding 14 to a and 1 to b.
                ' Without a closing "$", IndexOf gives -1 and Left throws.
                st = st.Remove(0, 1) & "   "
                e = st.IndexOf("$")
                kigouh = Strings.Left(st, e)
                stmin = ""
                For hh As Integer = 1 To kigouh.Length + 2
                    stmin += " "
                Next
                st = st.Remove(0, e) & stmin
                g.DrawString(kigouh, fnti, Brushes.Black, xx + a + 3, yy)
                a = a + kigouh.Length * 32
                b = b + kigouh.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Í" Then '’(’カッコ
                g13.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g13.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img13, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then '’)'カッコ
                g13.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g13.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img13, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then '’{’ 2020/2/3 追加
                g13.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g13.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img13, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then '’}’
                g13.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g13.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img13, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                e = st.IndexOf("&")
                kigouh = Strings.Left(st, e)
                stmin = ""
                For hh As Integer = 1 To kigouh.Length + 2
                    stmin += " "
                Next
                st = st.Remove(0, e) & stmin
                ' The sign uses fnt, so it does not follow the bold setting held in fonttype1, and
                ' moves the pen 19 pixels.
                g.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy) '2014/8/11　追加

                a = a + 19
                b = b + 1
                '2023/10/7 追加
                kigoum = kigouh
                ' Walks kigoum, a copy of the run, one character per step. Letters use fonttype3
                ' and advance 18, "^" draws a small "2" and advances 10, characters from "'" up to
                ' "9" advance 15, and any other character advances 23.
                For hh As Integer = 1 To kigouh.Length
                    If Strings.Left(kigoum, 1) >= "a" And Strings.Left(kigoum, f1) < "{" Then
                        g.DrawString(Strings.Left(kigoum, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 3)
                        If Strings.Left(kigoum, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            a = a + 18
                        Else
                            a = a + 18
                        End If
                        b = b + 1
                    ElseIf Strings.Left(kigoum, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + a, yy) '14/12/23追加
                        a = a + 10
                        b = b + 1
                    ElseIf Strings.Left(kigoum, 1) >= "'" And Strings.Left(kigoum, 1) < ":" Then  '23/10/7追加
                        g.DrawString(Strings.Left(kigoum, 1), fonttype1, Brushes.Black, xx + a, yy - 6 + 7)    '14/12/23追加
                        a = a + 15
                        b = b + 1
                    Else
                        g.DrawString(Strings.Left(kigoum, 1), fonttype1, Brushes.Black, xx + a, yy - 6 + 7)    '14/12/23追加
                        a = a + 23
                        b = b + 1
                    End If
                    kigoum = kigoum.Remove(0, 1)
                Next
                ' The overline is measured back from the final pen position by 16 pixels per
                ' character. For "&12&" starting at a0: the sign brings a to a0 + 19 and two
                ' digits to a0 + 49, so the line runs from xx + a0 + 27 to xx + a0 + 54 at yy + 1.
                g.DrawLine(pen1b, xx + a - kigouh.Length * 16 + 10, yy + 1, xx + a + 5, yy + 1)    '2倍角　2014/1/27
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                e = st.IndexOf("@")
                kigouh = Strings.Left(st, e)
                stmin = ""
                For hh As Integer = 1 To kigouh.Length + 2
                    stmin += " "
                Next
                st = st.Remove(0, e) & stmin
                g.DrawString(kigouh, fonttype1, Brushes.Black, xx + a + 3, yy) '14/12/23追加
                a = a + kigouh.Length * 16 '2倍角　2014/1/21
                b = b + kigouh.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                e = st.IndexOf("¢")
                kigouh = Strings.Left(st, e)
                stmin = ""
                For hh As Integer = 1 To kigouh.Length + 2
                    stmin += " "
                Next
                st = st.Remove(0, e) & stmin
                g.DrawString(kigouh, fonttype1, Brushes.Black, xx + a + 3, yy) '14/12/23追加　2倍角
                If kigouh.Length = 2 Then
                    g.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170) '14/12/23追加
                Else
                    g.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170) '14/12/23追加
                End If
                a = a + kigouh.Length * 16 '2倍角　2014/1/21
                b = b + kigouh.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + a + 3, yy - 2) '2倍角　14/7/7　追加
                g.DrawString("-", fonttype1, Brushes.Black, xx + a + 3, yy + 8) '2倍角　14/7/7　追加
                a = a + 17
                b = b + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy) '14/12/23追加
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12) '14/12/23追加
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12) '14/12/23追加
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "    '2014/1/27追加
                e = st.IndexOf("/")
                kigouh = Strings.Left(st, e)
                ' The long space padding here and after the closing "#" again keeps st from
                ' running empty over the fixed pass count.
                st = st.Remove(0, e + 1) & "                   　  "    '2014/3/20 変更
                e = st.IndexOf("#")
                kigour = Strings.Left(st, e)
                st = st.Remove(0, e) & "                    　 "
                a = a + 2
                ' A numerator of "0" is drawn as a plain "0" and the denominator is ignored.
                If kigouh = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + a, yy) '14/12/23追加
                    a = a + 15
                    b = b + 1
                ElseIf kigour = "1" Then
                    g.DrawString(kigouh, fonttype1, Brushes.Black, xx + a, yy) '14/12/23追加
                    a = a + kigouh.Length * 15
                    b = b + kigouh.ToString.Length
                ElseIf kigouh.ToString.Length < kigour.ToString.Length Then      '根号な分母が短い時

                    h = (kigour.ToString.Length - kigouh.ToString.Length) * 7
                    i = xx + a + 5
                    j = 0
                    k = 0
                    l = 0
                    n = 0
                    m = 0
                    ' Numerator characters are drawn 12 pixels above the line, stepping i by 14,
                    ' or by 10 after a small raised digit. A "√" steps i by 17 and records in x2
                    ' where its radicand starts and in f how many characters run from the sign to
                    ' the end of the numerator.
                    For a1 As Integer = 0 To kigouh.Length - 1
                        If kigouh.Substring(a1, 1) = "√" Then '2014/6/30
                            g.DrawString("√", fonttype1, Brushes.Black, i + h, yy - 12) '14/12/23追加
                            k = i + 15 + 5
                            i = i + 15 + 2
                            j = 6
                            n = 2
                            x2 = i
                            ' Example: for a numerator "√2", f = 2, so the overline drawn after
                            ' the loop is 15 * 2 - 7 = 23 pixels long and starts at the radicand.
                            f = kigouh.Length - kigouh.IndexOf("√")
                        ElseIf kigouh.Substring(a1, 1) = "Æ" Then   '2014/6/2
                            g.DrawString("+", fonttype1, Brushes.Black, i + h, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, i + h, yy - 4)
                            i = i + 14
                        ElseIf kigouh.Substring(a1, 1) = "^" Then    '2014/1/15
                            g.DrawString("2", fonttype2, Brushes.Black, i + h + 4, yy - 12) '14/12/23追加
                            i = i + 10
                        ElseIf kigouh.Substring(a1, 1) = "~" Then    '2014/6/5
                            g.DrawString("3", fonttype2, Brushes.Black, i + h + 4, yy - 12) '14/12/23追加
                            i = i + 10
                        ElseIf kigouh.Substring(a1, 1) >= "a" And kigouh.Substring(a1, 1) <= "z" Then
                            g.DrawString(kigouh.Substring(a1, 1), fonttype3, Brushes.Black, i + h, yy - 12 - 5 + 2) '14/12/23追加
                            i = i + 14
                        Else
                            g.DrawString(kigouh.Substring(a1, 1), fonttype1, Brushes.Black, i + h, yy - 12) '14/12/23追加
                            i = i + 14
                        End If
                        ' After a root sign, a "+" or "-" stores in m the sign's left edge plus 5,
                        ' since i has already stepped past it.
                        If j = 6 Then   '14/6/30追加
                            If kigouh.Substring(a1, 1) = "+" Or kigouh.Substring(a1, 1) = "-" Then
                                m = i + 5 - 14
                            End If
                        End If
                    Next
                    ' In this branch the numerator's root overline is drawn whenever the numerator
                    ' holds a √.
                    If kigouh.IndexOf("√") >= 0 Then
                        g.DrawLine(pen1b, x2 + h, yy - 11, x2 + h + 15 * f - 7, yy - 11)
                    End If
                    ' Denominator characters sit 23 pixels below the numerator at a fixed 15-pixel
                    ' pitch from xx + a + 5. The "ß" and "á" markers draw a "√" 4 pixels lower
                    ' with a 10- or 25-pixel overline and set flg, so every later plain character
                    ' in this call is drawn 4 pixels lower as well.
                    For a2 As Integer = 0 To kigour.Length - 1
                        If kigour.Substring(a2, 1) >= "a" And kigour.Substring(a2, 1) <= "z" Then
                            g.DrawString(kigour.Substring(a2, 1), fonttype3, Brushes.Black, xx + a + 5 + 15 * a2, 23 + yy - 12 - 5 + 2)   '14/12/23追加
                        ElseIf kigour.Substring(a2, 1) = "^" Then    '2014/1/15
                            g.DrawString("2", fonttype2, Brushes.Black, xx + a + 5 + 5 + 15 * a2, 23 + yy - 12 + 2) '14/12/23追加
                        ElseIf kigour.Substring(a2, 1) = "~" Then    '2014/6/5
                            g.DrawString("3", fonttype2, Brushes.Black, xx + a + 5 + 5 + 15 * a2, 23 + yy - 12 + 2) '14/12/23追加
                        ElseIf kigour.Substring(a2, 1) = "ß" Then   '14/12/23　少しあげてみる。
                            g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + 15 * a2, 23 + yy - 8) '14/12/23追加
                            flg = True
                            g.DrawLine(pen1b, xx + a + 15 + 15 * (a2 + 1), 25 + yy - 9, xx + a + 15 + 15 * (a2 + 1) + 10, 25 + yy - 9)    '14/12/23追加
                        ElseIf kigour.Substring(a2, 1) = "á" Then   '2015/2/12　追加
                            g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + 15 * a2, 23 + yy - 8)    '14/12/23追加
                            flg = True
                            g.DrawLine(pen1b, xx + a + 15 + 15 * (a2 + 1), 25 + yy - 9, xx + a + 15 + 15 * (a2 + 1) + 15 + 10, 25 + yy - 9)    '14/12/23追加
                            '2015/7/24 追加 
                        ElseIf flg = False Then
                            ' flg is shared by the whole call and is not cleared between
                            ' fractions, so a root in one denominator, or the toggle marker
                            ' earlier in st, also lowers the plain characters of later
                            ' denominators.
                            g.DrawString(kigour.Substring(a2, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * a2, 23 + yy - 12) '14/12/23追加
                        Else
                            g.DrawString(kigour.Substring(a2, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * a2, 23 + yy - 8) '14/12/23追加
                        End If
                    Next

                    ' The bar spans 13 pixels per denominator character plus 18, lying 2 pixels
                    ' under the denominator top. For "#1/12#": x1 = 31, the bar runs from xx + a +
                    ' 5 to xx + a + 44, and a then grows by 43 and b by 3.
                    x1 = kigour.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + x1 + 13, 25 + yy - 12)    '14/12/23追加
                    a = a + x1 + 7 + 5
                    b = b + kigour.ToString.Length + 1
                Else
                    ' Example "#12/3#": h = 7, the numerator starts at xx + a + 5 and the "3"
                    ' below at xx + a + 12.
                    h = (kigouh.ToString.Length - kigour.ToString.Length) * 7
                    i = xx + a + 5
                    j = 0
                    k = 0
                    l = 0
                    n = 0
                    m = 0
                    ' Same per-character drawing as the other branch but without the h shift. A
                    ' "√" sets k to where its overline starts, j to 6 and n to 2.
                    For a1 As Integer = 0 To kigouh.Length - 1
                        If kigouh.Substring(a1, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, i, yy - 12)    '14/12/23追加
                            k = i + 15 + 5
                            i = i + 15 + 2
                            j = 6
                            n = 2
                        ElseIf kigouh.Substring(a1, 1) = "Æ" Then   '2014/6/2
                            g.DrawString("+", fonttype1, Brushes.Black, i, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, i, yy - 4)
                            i = i + 14
                        ElseIf kigouh.Substring(a1, 1) = "^" Then    '2014/1/15
                            g.DrawString("2", fonttype2, Brushes.Black, i + 4, yy - 12) '非表示 2020/5/7
                            i = i + 10
                        ElseIf kigouh.Substring(a1, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, i + 4, yy - 12) '14/9/1追加
                            i = i + 10
                        ElseIf kigouh.Substring(a1, 1) >= "a" And kigouh.Substring(a1, 1) <= "z" Then
                            g.DrawString(kigouh.Substring(a1, 1), fonttype3, Brushes.Black, i, yy - 12 - 5) '14/12/23追加
                            i = i + 14
                        Else
                            g.DrawString(kigouh.Substring(a1, 1), fonttype1, Brushes.Black, i, yy - 12) '14/12/23追加
                            i = i + 14
                        End If
                        If j = 6 Then   '14/6/30追加
                            If kigouh.Substring(a1, 1) = "+" Or kigouh.Substring(a1, 1) = "-" Then
                                m = i + 5 - 14
                            End If
                        End If
                    Next
                    ' The overline runs from k to l, 5 pixels past the last character, unless a
                    ' "+" or "-" followed the root, which cuts it at m. Example numerator "√3+1"
                    ' with i0 = xx + a + 5: k = i0 + 20, the sign gives m = i0 + 36 and l = i0 +
                    ' 64, so the line covers only the "3".
                    If j = 6 Then
                        l = i + 5
                        If l > m And m > 0 Then '24/2/22 変更
                            g.DrawLine(pen1b, k, yy - 11, m, yy - 11)    '14/12/23追加
                        Else
                            g.DrawLine(pen1b, k, yy - 11, l, yy - 11)    '14/12/23追加
                        End If

                    End If

                    ' Denominator characters are offset by h + n from xx + a + 5 and otherwise
                    ' follow the same rules and flg handling as in the other branch.
                    For a2 As Integer = 0 To kigour.Length - 1
                        If kigour.Substring(a2, 1) >= "a" And kigour.Substring(a2, 1) <= "z" Then
                            g.DrawString(kigour.Substring(a2, 1), fonttype3, Brushes.Black, xx + a + 5 + h + n + 15 * a2, 23 + yy - 12 - 5 + 2)   '14/12/23追加
                        ElseIf kigour.Substring(a2, 1) = "^" Then    '2014/1/15
                            g.DrawString("2", fonttype2, Brushes.Black, xx + a + 5 + h + n + 15 * a2, 23 + yy - 12 + 2) '14/12/23追加
                        ElseIf kigour.Substring(a2, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + a + 5 + h + n + 15 * a2, 23 + yy - 12 + 2) '14/12/23追加
                        ElseIf kigour.Substring(a2, 1) = "ß" Then   '14/12/23　少しあげてみる。
                            g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + h + n + 15 * a2, 23 + yy - 8) '14/12/23追加
                            flg = True
                            g.DrawLine(pen1b, xx + a + 15 + h + n + 15 * (a2 + 1), 25 + yy - 9, xx + a + 15 + h + n + 15 * (a2 + 1) + 10, 25 + yy - 9)    '14/12/23追加

                        ElseIf kigour.Substring(a2, 1) = "á" Then   '2015/2/12　追加
                            g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + h + n + 15 * a2, 23 + yy - 8)
                            flg = True
                            g.DrawLine(pen1b, xx + a + 15 + h + n + 15 * (a2 + 1), 25 + yy - 9, xx + a + 15 + h + n + 15 * (a2 + 1) + 15 + 10, 25 + yy - 9)    '14/12/23追加
                        ElseIf flg = False Then
                            g.DrawString(kigour.Substring(a2, 1), fonttype1, Brushes.Black, xx + a + 5 + h + n + 15 * a2, 23 + yy - 12) '14/12/23追加
                        Else
                            g.DrawString(kigour.Substring(a2, 1), fonttype1, Brushes.Black, xx + a + 5 + h + n + 15 * a2, 23 + yy - 8) '14/12/23追加
                        End If
                    Next

                    ' The bar spans 14 pixels per numerator character plus 12, and 6 more after a
                    ' root. For "#12/3#": x1 = 33, the bar runs from xx + a + 5 to xx + a + 40,
                    ' and a grows by 40 and b by 3.
                    x1 = kigouh.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + x1 + 7 + j, 25 + yy - 12)   '14/12/23追加
                    a = a + x1 + 7 + 5 + j - 5
                    b = b + kigouh.ToString.Length + 1
                End If
            Else
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + a, yy)  '14/12/23追加
                ' A 1-byte character advances 14 pixels and counts 1 unit; "°", which the byte
                ' test does not count as 1 byte, advances 12 and counts 2; any other full-width
                ' character advances 28 and counts 2.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    a = a + 14
                    b = b + 1
                ElseIf Strings.Left(st, 1) = "°" Then
                    a = a + 12
                    b = b + 2
                Else
                    a = a + 28
                    b = b + 2
                End If
            End If
            'ここまで
            If b >= su * 2 Or a > 27 * su Then  '2015/11/21　変更
                ' The current character is still first in st, so Mid(st, 2, 1) is the next one. If
                ' it is one of these punctuation marks, it is drawn at the end of the full line
                ' and removed, with a space appended to keep the length, so a line never starts
                ' with it.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + a, yy)  '14/12/23追加　
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                d = a
                b = 0
                yy = yy + c
                a = 0
            End If
            ' Drops the character just handled. Token branches have already cut their contents and
            ' left the closing marker first, so this removes that marker.
            st = st.Remove(0, 1) '14/5/30追加
        Next
        g13.Dispose()
        img13.Dispose()
    End Sub
    ''' <summary>
    ''' Same marker scheme as gyou2, but it draws through g3 onto img3, and the line-wrap rule is
    ''' also the same. It has no flg toggle markers, and its fraction denominators do not treat the
    ''' root markers specially, drawing them as plain characters at a fixed height.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer) '2023/10/07　追加 大門用

        Dim kigoum, kigouh, kigour, stmin As String
        Dim x1, x2, a, b, c, d, e, f, h, i, j, k, l, m, n As Integer
        Dim img13 As New Bitmap(50, 100)
        Dim g13 As Graphics = Graphics.FromImage(img13)
        c = 40
        yy = 12 + yy
        a = 0
        b = 0
        For f1 As Integer = 1 To st.Length
            ' The lowercase test comes first here and uses the closed range "a" to "z", so a
            ' letter never reaches the marker checks below.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then   'aからzのアルファベットであれば
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    a = a + 22
                Else
                    a = a + 15
                End If
                b = b + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                e = st.IndexOf("$")
                kigouh = Strings.Left(st, e)
                stmin = ""
                For hh As Integer = 1 To kigouh.Length + 2
                    stmin += " "
                Next
                st = st.Remove(0, e) & stmin
                g3.DrawString(kigouh, fnti, Brushes.Black, xx + a + 3, yy)
                a = a + kigouh.Length * 32
                b = b + kigouh.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Í" Then '’(’カッコ
                g13.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g13.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img13, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then '’)'カッコ
                g13.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g13.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img13, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then '’{’ 2020/2/3 追加
                g13.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g13.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img13, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then '’}’
                g13.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g13.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img13, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                e = st.IndexOf("&")
                kigouh = Strings.Left(st, e)
                stmin = ""
                For hh As Integer = 1 To kigouh.Length + 2
                    stmin += " "
                Next
                st = st.Remove(0, e) & stmin
                g3.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy) '2014/8/11　追加

                a = a + 19
                b = b + 1
                '2023/10/7 追加
                kigoum = kigouh
                For hh As Integer = 1 To kigouh.Length
                    ' Inside a root run, letters use fntcc and digits and other characters use
                    ' fnt, so this part keeps its face regardless of the bold setting Load chose.
                    If Strings.Left(kigoum, 1) >= "a" And Strings.Left(kigoum, f1) < "{" Then
                        g3.DrawString(Strings.Left(kigoum, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 3)
                        If Strings.Left(kigoum, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            a = a + 18
                        Else
                            a = a + 18
                        End If
                        b = b + 1
                    ElseIf Strings.Left(kigoum, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + a, yy) '14/12/23追加
                        a = a + 10
                        b = b + 1
                    ElseIf Strings.Left(kigoum, 1) >= "'" And Strings.Left(kigoum, 1) < ":" Then  '23/10/7追加
                        g3.DrawString(Strings.Left(kigoum, 1), fnt, Brushes.Black, xx + a, yy - 6 + 7)    '14/12/23追加
                        a = a + 15
                        b = b + 1
                    Else
                        g3.DrawString(Strings.Left(kigoum, 1), fnt, Brushes.Black, xx + a, yy - 6 + 7)    '14/12/23追加
                        a = a + 23
                        b = b + 1
                    End If
                    kigoum = kigoum.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + a - kigouh.Length * 16 + 10, yy + 1, xx + a + 5, yy + 1)    '2倍角　2014/1/27
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                e = st.IndexOf("@")
                kigouh = Strings.Left(st, e)
                stmin = ""
                For hh As Integer = 1 To kigouh.Length + 2
                    stmin += " "
                Next
                st = st.Remove(0, e) & stmin
                g3.DrawString(kigouh, fonttype1, Brushes.Black, xx + a + 3, yy) '14/12/23追加
                a = a + kigouh.Length * 16 '2倍角　2014/1/21
                b = b + kigouh.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                e = st.IndexOf("¢")
                kigouh = Strings.Left(st, e)
                stmin = ""
                For hh As Integer = 1 To kigouh.Length + 2
                    stmin += " "
                Next
                st = st.Remove(0, e) & stmin
                g3.DrawString(kigouh, fonttype1, Brushes.Black, xx + a + 3, yy) '14/12/23追加　2倍角
                If kigouh.Length = 2 Then
                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170) '14/12/23追加
                Else
                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170) '14/12/23追加
                End If
                a = a + kigouh.Length * 16 '2倍角　2014/1/21
                b = b + kigouh.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + a + 3, yy - 2) '2倍角　14/7/7　追加
                g3.DrawString("-", fonttype1, Brushes.Black, xx + a + 3, yy + 8) '2倍角　14/7/7　追加
                a = a + 17
                b = b + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy) '14/12/23追加
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12) '14/12/23追加
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12) '14/12/23追加
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "    '2014/1/27追加
                e = st.IndexOf("/")
                kigouh = Strings.Left(st, e)
                st = st.Remove(0, e + 1) & "                   　  "    '2014/3/20 変更
                e = st.IndexOf("#")
                kigour = Strings.Left(st, e)
                st = st.Remove(0, e) & "                    　 "
                a = a + 2
                If kigouh = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + a, yy) '14/12/23追加
                    a = a + 15
                    b = b + 1
                ElseIf kigour = "1" Then
                    g3.DrawString(kigouh, fonttype1, Brushes.Black, xx + a, yy) '14/12/23追加
                    a = a + kigouh.Length * 15
                    b = b + kigouh.ToString.Length
                ElseIf kigouh.ToString.Length < kigour.ToString.Length Then      '根号な分母が短い時

                    h = (kigour.ToString.Length - kigouh.ToString.Length) * 7
                    i = xx + a + 5
                    j = 0
                    k = 0
                    l = 0
                    n = 0
                    m = 0
                    For a1 As Integer = 0 To kigouh.Length - 1
                        If kigouh.Substring(a1, 1) = "√" Then '2014/6/30
                            g3.DrawString("√", fonttype1, Brushes.Black, i + h, yy - 12) '14/12/23追加
                            k = i + 15 + 5
                            i = i + 15 + 2
                            j = 6
                            n = 2
                            x2 = i
                            f = kigouh.Length - kigouh.IndexOf("√")
                        ElseIf kigouh.Substring(a1, 1) = "Æ" Then   '2014/6/2
                            g3.DrawString("+", fonttype1, Brushes.Black, i + h, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, i + h, yy - 4)
                            i = i + 14
                        ElseIf kigouh.Substring(a1, 1) = "^" Then    '2014/1/15
                            g3.DrawString("2", fonttype2, Brushes.Black, i + h + 4, yy - 12) '14/12/23追加
                            i = i + 10
                        ElseIf kigouh.Substring(a1, 1) >= "a" And kigouh.Substring(a1, 1) <= "z" Then
                            g3.DrawString(kigouh.Substring(a1, 1), fonttype3, Brushes.Black, i + h, yy - 12 - 5 + 2) '14/12/23追加
                            i = i + 14
                        Else
                            g3.DrawString(kigouh.Substring(a1, 1), fonttype1, Brushes.Black, i + h, yy - 12) '14/12/23追加
                            i = i + 14
                        End If
                        If j = 6 Then   '14/6/30追加
                            If kigouh.Substring(a1, 1) = "+" Or kigouh.Substring(a1, 1) = "-" Then
                                m = i + 5 - 14
                            End If
                        End If
                    Next
                    If kigouh.IndexOf("√") >= 0 Then
                        g3.DrawLine(pen1b, x2 + h, yy - 11, x2 + h + 15 * f - 7, yy - 11)
                    End If
                    ' Denominator characters here are either letters in fonttype3, raised 3
                    ' pixels, or anything else in fonttype1 at the plain denominator height.
                    For a2 As Integer = 0 To kigour.Length - 1
                        If kigour.Substring(a2, 1) >= "a" And kigour.Substring(a2, 1) <= "z" Then
                            g3.DrawString(kigour.Substring(a2, 1), fonttype3, Brushes.Black, xx + a + 5 + 15 * a2, 23 + yy - 12 - 5 + 2)   '14/12/23追加
                        Else
                            g3.DrawString(kigour.Substring(a2, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * a2, 23 + yy - 12) '14/12/23追加
                        End If
                    Next

                    x1 = kigour.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + x1 + 13, 25 + yy - 12)    '14/12/23追加
                    a = a + x1 + 7 + 5
                    b = b + kigour.ToString.Length + 1
                Else
                    h = (kigouh.ToString.Length - kigour.ToString.Length) * 7
                    i = xx + a + 5
                    j = 0
                    k = 0
                    l = 0
                    n = 0
                    m = 0
                    For a1 As Integer = 0 To kigouh.Length - 1
                        If kigouh.Substring(a1, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, i, yy - 12)    '14/12/23追加
                            k = i + 15 + 5
                            i = i + 15 + 2
                            j = 6
                            n = 2
                        ElseIf kigouh.Substring(a1, 1) = "Æ" Then   '2014/6/2
                            g3.DrawString("+", fonttype1, Brushes.Black, i, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, i, yy - 4)
                            i = i + 14
                        ElseIf kigouh.Substring(a1, 1) = "^" Then    '2014/1/15
                            g3.DrawString("2", fonttype2, Brushes.Black, i + 4, yy - 12) '非表示 2020/5/7
                            i = i + 10
                        ElseIf kigouh.Substring(a1, 1) >= "a" And kigouh.Substring(a1, 1) <= "z" Then
                            g3.DrawString(kigouh.Substring(a1, 1), fonttype3, Brushes.Black, i, yy - 12 - 5 + 2) '14/12/23追加
                            i = i + 14
                        Else
                            g3.DrawString(kigouh.Substring(a1, 1), fonttype1, Brushes.Black, i, yy - 12) '14/12/23追加
                            i = i + 14
                        End If
                        If j = 6 Then   '14/6/30追加
                            If kigouh.Substring(a1, 1) = "+" Or kigouh.Substring(a1, 1) = "-" Then
                                m = i + 5 - 14
                            End If
                        End If
                    Next
                    If j = 6 Then
                        l = i + 5
                        If l > m And m > 0 Then '24/2/22 変更
                            g3.DrawLine(pen1b, k, yy - 11, m, yy - 11)    '14/12/23追加
                        Else
                            g3.DrawLine(pen1b, k, yy - 11, l, yy - 11)    '14/12/23追加
                        End If

                    End If

                    For a2 As Integer = 0 To kigour.Length - 1
                        If kigour.Substring(a2, 1) >= "a" And kigour.Substring(a2, 1) <= "z" Then
                            g3.DrawString(kigour.Substring(a2, 1), fonttype3, Brushes.Black, xx + a + 5 + h + n + 15 * a2, 23 + yy - 12 - 5 + 2)   '14/12/23追加
                        Else
                            g3.DrawString(kigour.Substring(a2, 1), fonttype1, Brushes.Black, xx + a + 5 + h + n + 15 * a2, 23 + yy - 12) '14/12/23追加
                        End If
                    Next

                    x1 = kigouh.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + x1 + 7 + j, 25 + yy - 12)   '14/12/23追加
                    a = a + x1 + 7 + 5 + j - 5
                    b = b + kigouh.ToString.Length + 1
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + a, yy)  '14/12/23追加
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    a = a + 14
                    b = b + 1
                ElseIf Strings.Left(st, 1) = "°" Then
                    a = a + 12
                    b = b + 2
                Else
                    a = a + 28
                    b = b + 2
                End If
            End If
            'ここまで
            If b >= su * 2 Or a > 27 * su Then  '2015/11/21　変更
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + a, yy)  '14/12/23追加　
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                x2 = a
                b = 0
                yy = yy + c
                a = 0
            End If
            st = st.Remove(0, 1) '14/5/30追加
        Next
        g13.Dispose()
        img13.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the whole page once when the form opens. It picks fonts, copies item data and four
    ''' item numbers from Form61, paints a white page, titles and optional name boxes, then lays out
    ''' the four items on the question half and, 1040 pixels lower, on the answer half with their
    ''' answers, and finally shows the bitmap.
    ''' </summary>
    Private Sub Form67_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim q23(4) As Integer
        ' RadioButton1 on Form61 selects the bold set for body text, small digits, letters and
        ' titles; otherwise the regular set is used. This runs before any gyou2 call, which
        ' depends on these fields.
        If Form61.RadioButton1.Checked = True Then '（タイトルが太字かのチェック）
            fonttype1 = fntb
            fonttype2 = fnttb
            fonttype3 = fntccb
            fonttype4 = fntTaitol2
        Else                                      '（タイトルが太字かのチェック）
            fonttype1 = fnt
            fonttype2 = fntt
            fonttype3 = fntcc
            fonttype4 = fntTaitol1
        End If
        Dim kigouh, stmin, kigoum, st As String
        Dim ix As Integer
        ' Copies indices 0 to 100 of all four arrays, so Form61's arrays must hold at least 101
        ' elements.
        For xn As Integer = 0 To 100
            mondai(xn) = Form61.mondai(xn)
            moniti(xn) = Form61.moniti(xn)
            monstkota(xn) = Form61.monstkota(xn)
            monkotas(xn) = Form61.monkotas(xn)
        Next
        ' Text converts to Integer implicitly, so text that is not a number throws
        ' InvalidCastException. In mode 1 the value is also used with +10 and +20 on monstkota, so
        ' a number above 80 runs past its last index.
        q23(1) = Form61.TextBox3.Text
        q23(2) = Form61.TextBox4.Text
        q23(3) = Form61.TextBox5.Text
        q23(4) = Form61.TextBox6.Text
        ' Layout codes 2 and 22 are drawn exactly like 1.
        If moniti(1) = 2 Or moniti(1) = 22 Then    '追加 2018/11/23
            moniti(1) = 1
        End If

        ' Clears the page to white so the printed sheet and the copied image have no transparent
        ' areas.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' RadioButton40 chooses a fixed title prefix followed by TextBox1, drawn at x 190;
        ' otherwise the free text of TextBox2 is used, starting further left at x 100.
        If Form61.RadioButton40.Checked = True Then '（実際の数字を入れるならば）
            g.DrawString("小テスト" & Form61.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else                                     '（実際の数字potomになったなら）
            g.DrawString(Form61.TextBox2.Text, fonttype4, Brushes.Black, 100, 10) '2021/8/9 変更
        End If
        ' The name line and its 550 by 60 box sit at the top right of the sheet.
        If Form61.RadioButton3.Checked = True Then '（名前欄ありならば）
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 600 + 200, 50)
            g.DrawRectangle(pen1b, 600 + 140, 30, 550, 60)
        End If
        ' aa is the vertical offset of the answer half; bb indents the answer lines under each
        ' item.
        Dim aa As Integer = 1040 '施すテストはここまで移動　2018/11/23
        Dim bb As Integer = 70
        If Form61.RadioButton40.Checked = True Then '（実際の数字を入れるならば）
            g.DrawString("小テスト" & Form61.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + aa)
        Else                                    '（実際の数字potomになったなら）
            g.DrawString(Form61.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + aa) '2021/8/9 変更
        End If
        If Form61.RadioButton3.Checked = True Then   '（名前欄ありならば）
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 600 + 200, 50 + aa)
            g.DrawRectangle(pen1b, 600 + 140, 30 + aa, 550, 60)
        End If

        ' Items go into a two-by-two grid. Odd items sit at x 0, even ones at x 650, and y = 190n
        ' - 200 for even n or 190n - 10 for odd n, so items 1 and 2 share y 180 and items 3 and 4
        ' share y 560.
        If moniti(1) = 1 Then      '英単語（単語帳に利用するならば）
            gyou2(0, 90, mondai(0), 20)
            For n As Integer = 1 To 4
                If n Mod 2 = 0 Then
                    gyou2(600 + 50, 190 * n - 200, "(" & StrConv(n.ToString, VbStrConv.Wide, 0) & ")  " & mondai(q23(n)), 30)
                Else
                    gyou2(0, 190 * n + 190 - 200, "(" & StrConv(n.ToString, VbStrConv.Wide, 0) & ")  " & mondai(q23(n)), 30)
                End If
            Next
        End If


        ' The answer half repeats the heading and items 1040 pixels lower with a wider wrap limit
        ' of 35, then adds the answer lines.
        If moniti(1) = 1 Then      '英単語（単語帳に利用するならば）
            gyou2(0, 90 + aa, mondai(0), 20)
            For n As Integer = 1 To 4
                If n Mod 2 = 0 Then
                    gyou2(600 + 50, 190 * n + aa - 200, "(" & StrConv(n.ToString, VbStrConv.Wide, 0) & ")  " & mondai(q23(n)), 35)
                    ' Up to three answer lines are read from monstkota at the item number, +10 and
                    ' +20, each prefixed with "=" and placed 50, 100 and 150 pixels below the
                    ' item, indented by bb (70).
                    If monstkota(q23(n)) <> "" Then
                        gyou2(bb + 600 + 50, 190 * n + aa - 200 + 50, "=" & monstkota(q23(n)), 35)
                    End If
                    If monstkota(q23(n) + 10) <> "" Then
                        gyou2(bb + 600 + 50, 190 * n + aa + 50 - 200 + 50, "=" & monstkota(q23(n) + 10), 35)
                    End If
                    If monstkota(q23(n) + 20) <> "" Then
                        gyou2(bb + 600 + 50, 190 * n + aa + 100 - 200 + 50, "=" & monstkota(q23(n) + 20), 35)
                    End If
                Else
                    gyou2(0, 190 * n + 190 + aa - 200, "(" & StrConv(n.ToString, VbStrConv.Wide, 0) & ")  " & mondai(q23(n)), 35)
                    If monstkota(q23(n)) <> "" Then
                        gyou2(bb, 190 * n + 190 + aa - 200 + 50, "=" & monstkota(q23(n)), 35)
                    End If
                    If monstkota(q23(n) + 10) <> "" Then
                        gyou2(bb, 190 * n + 190 + aa + 50 - 200 + 50, "=" & monstkota(q23(n) + 10), 35)
                    End If
                    If monstkota(q23(n) + 20) <> "" Then
                        gyou2(bb, 190 * n + 190 + aa + 100 - 200 + 50, "=" & monstkota(q23(n) + 20), 35)
                    End If
                End If
            Next
        End If
        ' Mode 4 below uses no indent and starts on the question half again.
        aa = 0
        bb = 0

        Dim lll As Integer
        ' lll lengthens the answer rule in mode 4 from 180 to 210 pixels.
        If moniti(10) = 3 Then
            lll = 30
        Else
            lll = 0
        End If
        ' Each mode-4 item is split on two backslashes: "x\y\z" gives kigouh "x", kigoum "y" and
        ' stmin "z". An entry with fewer than two backslashes makes IndexOf return -1 and
        ' Substring throw.
        If moniti(1) = 4 Then      '英単語（単語帳に利用するならば）
            gyou2(0, 90, mondai(0), 20)
            For n As Integer = 1 To 4
                kigouh = ""
                kigoum = ""
                stmin = ""
                st = mondai(q23(n))
                ix = st.IndexOf("\")
                kigouh = st.Substring(0, ix)
                st = st.Substring(ix + 1)
                ix = st.IndexOf("\")
                kigoum = st.Substring(0, ix)
                stmin = st.Substring(ix + 1)
                ' Within an item's block, the number sits at the left, kigoum at +100 and 30
                ' pixels down, kigouh at +140 on the top row, stmin at +140 on the second row, and
                ' a rule 72 pixels down from +100. Item 1 thus has its rule at y 252 from x 100 to
                ' 280.
                If n Mod 2 = 0 Then
                    gyou2(650 + bb, 190 * n + aa - 200, "(" & StrConv(n.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(650 + bb + 100, 190 * n + aa - 200 + 30, kigoum, 15)
                    gyou2(650 + bb + 100 + 40, 190 * n + aa - 200, kigouh, 15)
                    gyou2(650 + bb + 100 + 40, 190 * n + aa - 200 + 30, stmin, 15)
                    g.DrawLine(pen1b, 650 + bb + 100, 190 * n + aa - 200 + 72, 650 + bb + 100 + 180 + lll, 190 * n + aa - 200 + 72)
                Else
                    gyou2(0 + bb, 190 * n + 190 + aa - 200, "(" & StrConv(n.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100 + bb, 190 * n + 190 - 200 + aa + 30, kigoum, 15)
                    gyou2(100 + bb + 40, 190 * n + 190 - 200 + aa, kigouh, 15)
                    gyou2(100 + bb + 40, 190 * n + 190 - 200 + aa + 30, stmin, 15)
                    g.DrawLine(pen1b, 100 + bb, 190 * n + aa + 190 - 200 + 72, 100 + bb + 180 + lll, 190 * n + aa + 190 - 200 + 72)
                End If
            Next
        End If
        ' The answer half repeats the mode-4 layout at the 1040 offset and adds the answer text.
        aa = 1040 '2022/4/22 変更
        bb = 0
        If moniti(1) = 4 Then      '英単語（単語帳に利用するならば）
            gyou2(0, 90 + aa, mondai(0), 20)
            For n As Integer = 1 To 4
                kigouh = ""
                kigoum = ""
                stmin = ""
                st = mondai(q23(n))
                ix = st.IndexOf("\")
                kigouh = st.Substring(0, ix)
                st = st.Substring(ix + 1)
                ix = st.IndexOf("\")
                kigoum = st.Substring(0, ix)
                stmin = st.Substring(ix + 1)
                If n Mod 2 = 0 Then
                    gyou2(650 + bb, 190 * n + aa - 200, "(" & StrConv(n.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(650 + bb + 100, 190 * n + aa - 200 + 30, kigoum, 15)
                    gyou2(650 + bb + 100 + 40, 190 * n + aa - 200, kigouh, 15)
                    gyou2(650 + bb + 100 + 40, 190 * n + aa - 200 + 30, stmin, 15)
                    g.DrawLine(pen1b, 650 + bb + 100, 190 * n + aa - 200 + 72, 650 + bb + 100 + 180 + lll, 190 * n + aa - 200 + 72)
                    ' The answer from monkotas goes 60 pixels below the item top, just above the
                    ' rule drawn 72 pixels down.
                    gyou2(650 + bb + 100 + 40, 190 * n + aa - 200 + 60, monkotas(q23(n)), 15)
                Else
                    gyou2(0 + bb, 190 * n + 190 + aa - 200, "(" & StrConv(n.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100 + bb, 190 * n + 190 - 200 + aa + 30, kigoum, 15)
                    gyou2(100 + bb + 40, 190 * n + 190 - 200 + aa, kigouh, 15)
                    gyou2(100 + bb + 40, 190 * n + 190 - 200 + aa + 30, stmin, 15)
                    g.DrawLine(pen1b, 100 + bb, 190 * n + aa + 190 - 200 + 72, 100 + bb + 180 + lll, 190 * n + aa + 190 - 200 + 72)
                    gyou2(100 + bb + 40, 190 * n + aa + 190 - 200 + 60, monkotas(q23(n)), 15)
                End If
            Next
        End If
        ' The picture box shows the page bitmap itself, and printing and copying both read it
        ' through PictureBox1.Image.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks before copying; answering No leaves the clipboard untouched.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim shutdown As DialogResult

        shutdown = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If shutdown = DialogResult.Yes Then
            ' クリップボードにコピー
            With PictureBox1
                If Not .[Image] Is Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
