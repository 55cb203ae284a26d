''' <summary>
''' Builds a printable exercise sheet as a 1300×1940 bitmap and shows it in PictureBox1. Load picks
''' a font set from Form121's radio button and copies problem and choice strings from Form121's
''' arrays. gyou2 and gkakko then draw numbered problems into img through g, in three upper columns
''' and a lower two-column block. gyou2, gyou23 and GyouItiEnd share one character-by-character
''' markup walk, where marker characters produce exponents, tall brackets, roots, arcs, ± and
''' stacked fractions. gyou2 draws to g, gyou23 draws to g3, and GyouItiEnd only measures. Button1
''' prints the sheet scaled to the page, and clicking the picture copies it to the clipboard.
''' </summary>
Public Class Form123
    Dim memoryImage As Bitmap
    ''' <summary>
    ''' Public bitmap and Graphics pair. Inside gyou2, gyou23 and GyouItiEnd the name gc means a
    ''' local 50×100 scratch Graphics, which hides this field within those methods.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The problem sheet. Load clears it to white, gyou2 and gkakko draw into it through g, and it
    ''' is then assigned as PictureBox1.Image, which printing and the clipboard copy both read. g
    ''' stays open for the life of the form, so any later gyou2 call still draws onto this same
    ''' bitmap.
    ''' </summary>
    Dim img As New Bitmap(1300, 1940)
    Dim g As Graphics = Graphics.FromImage(img)                       '問題画像
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)                       '解答画像
    ''' <summary>
    ''' Second answer image, 300×600. In this class only gyou23 and kakko draw into it, through g3.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)                       '解答画像2
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)


    Dim fntcm As Font = New Font("Times New Roman", 23)
    Dim fnts As Font = New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' fnt and fntb are the 20-point regular and bold body faces. Load copies one of them into
    ''' fonttype1, which sizes ordinary characters, brackets and fraction digits. gyou2 and gyou23
    ''' also use fnt directly for the radical sign drawn by the root marker.
    ''' </summary>
    Dim fnt As Font = New Font("ＭＳ 明朝", 20)                      '20
    Dim fntb As Font = New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As Font = New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As Font = New Font("ＭＳ 明朝", 40, FontStyle.Bold)

    Dim fntn As Font = New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As Font = New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fntc is the 26-point face for the single brace glyph that kakko and gkakko render into a
    ''' small bitmap and then stretch to the requested height.
    ''' </summary>
    Dim fntc As Font = New Font("Times New Roman", 26)
    ''' <summary>
    ''' fntcc and fntccb are the italic letter faces, and Load puts one of them into fonttype3 for
    ''' lowercase variables. gyou23 also uses fntcc directly for letters inside a root, whatever the
    ''' radio-button choice.
    ''' </summary>
    Dim fntcc As Font = New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As Font = New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    '小さい数式のスタイル
    Dim fntg As Font = New Font("ＭＳ 明朝", 16)
    Dim fntgi As Font = New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As Font = New Font("Times New Roman", 16, FontStyle.Italic)

    Dim fnt1 As Font = New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' fntt and fnttb are 12-point faces. Load picks one as fonttype2 for raised exponent digits,
    ''' and gyou2 and gyou23 use fntt directly for a squared mark inside a root.
    ''' </summary>
    Dim fntt As Font = New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As Font = New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As Font = New Font("Times New Roman", 32, FontStyle.Italic)

    'ペンの作成
    Dim pen1b As New Pen(Color.Black, 1)
    ''' <summary>
    ''' pen1b draws every fraction bar, root overline and arc in the renderers below.
    ''' </summary>
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)

    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)

    Dim rnd As New Random()
    ''' <summary>
    ''' These arrays have 121 slots, indices 0 to 120. Load fills indices 0 to 28 from the Form121
    ''' arrays of the same names. The layout then reads mondai and monkotas at indices 1 to 19 and
    ''' 21 to 28.
    ''' </summary>
    Public moniti(120) As Integer                                       '問題難易度
    Public monkotas(120) As String                                      '問題のタイプ
    Public mondai(120) As String
    Public monstkota0(120) As String                                    '問題の種類
    Public monstkota1(120) As String                                    '問題のタイプ
    Public monstkota2(120) As String                                    '問題を示すキー(2次元)
    ''' <summary>
    ''' Font roles chosen in Load: fonttype1 for body text, fonttype2 for exponents, fonttype3 for
    ''' italic letters and fonttype4 for the 40-point size. They are Nothing until Load assigns
    ''' them, and DrawString throws on a Nothing font. So gyou2, gyou23 and GyouItiEnd can only run
    ''' after that assignment.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Counts Shift_JIS bytes. The renderers call it on one character and compare with its Length:
    ''' 1 byte means a half-width glyph, 2 bytes a full-width one. A character that Shift_JIS cannot
    ''' encode is replaced by a single "?" under the default fallback, so it counts as half-width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Takes the last iLength characters, for example sRight("abcde", 2) gives "de". A length
    ''' longer than the string returns the whole string unchanged. A negative length makes Substring
    ''' throw, and a Nothing string fails at .Length.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Takes the first iLength characters, for example sLeft("abcde", 3) gives "abc". A length at
    ''' or beyond the string's length returns it whole. A negative length makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Printing goes through two dialogs in a row, the printer choice and then page setup, both
    ''' bound to the same PrintDocument. So the margins and printer chosen there are the ones
    ''' pd_PrintPage sees in MarginBounds.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '印刷の設定
        Dim pd As New System.Drawing.Printing.PrintDocument

        '印刷の印刷ページを開始するときに発生するイベント
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        '印刷ダイアログの作成
        Dim dlg As PrintDialog = New PrintDialog()
        dlg.Document = pd

        'ページ設定ダイアログの作成
        Dim dlg2 As PageSetupDialog = New PageSetupDialog()
        dlg2.Document = pd

        '余白設定
        dlg2.PageSettings.Margins.Top = 150
        dlg2.PageSettings.Margins.Bottom = 150
        dlg2.PageSettings.Margins.Right = 150
        dlg2.PageSettings.Margins.Left = 150

        'ダイアログを表示する
        If dlg.ShowDialog() = DialogResult.OK Then

            'OKボタンをクリックしたときの処理
            If dlg2.ShowDialog() = DialogResult.OK Then
                '印刷する
                pd.Print()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The whole sheet is scaled to fit MarginBounds, keeping the 1300×1940 image's aspect ratio.
    ''' HasMorePages is False, so the sheet always prints as a single page.
    ''' PictureBox1.Image must not be Nothing here, and Load always sets it.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)

        '余白設定で設定した幅をもつ印刷領域を示す四角形(MarginRectangleやMarginBoundsを利用することは、PageSettingsプロパティも必要になります。)
        Dim r As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' Picks the smaller of the width and height ratios so the whole image fits. For a 600×800
        ' margin box: 600/1300 ≈ 0.46 and 800/1940 ≈ 0.41. The scale is 0.41, which gives a drawn
        ' size of about 536×800.
        Dim scale As Double = Math.Min(r.Width / pimg.Width, r.Height / pimg.Height)
        ' The rectangle keeps the margin box's top-left corner. Any space left over after the
        ' aspect-preserving scale ends up at the right or bottom rather than being centred.
        r = New Rectangle(r.X, r.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        '印刷領域に合わせて一杯に印刷
        '   (MarginsプロパティでY座標-YまでX座標-Xまでを印刷する書式 )
        e.Graphics.DrawImage(PictureBox1.Image, r)

        '印刷するデータがこれ以上ないことを通知(必須)
        e.HasMorePages = False

    End Sub
    ''' <summary>
    ''' Renders one "{" on a white 30×60 bitmap and stretches it into g3 at 30 wide by bai tall. For
    ''' example, bai = 150 is a 2.5× vertical stretch. The white background is opaque, so it covers
    ''' anything already drawn in that 30×bai area of g3.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The -10 and -13 offsets move the glyph's inked part up and left onto the given point,
        ' since DrawString leaves padding around the brace inside the small bitmap.
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Same stretched-brace drawing as kakko, but into the problem sheet through g. Load passes bai
    ''' = 150 so one brace spans a problem's two text lines and its choice line, which sit 55 and
    ''' 120 px below the block's top.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim imgk As New Bitmap(30, 60)
        Dim gk As Graphics = Graphics.FromImage(imgk)
        gk.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gk.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(imgk, xx - 10, yy - 13, 30, bai)
        gk.Dispose()
        imgk.Dispose()


    End Sub

    ''' <summary>
    ''' Draws a string with inline markup at (xx, yy) on the problem sheet. su is the line width in
    ''' full-width character units: a half-width glyph counts 1 and a full-width glyph counts 2. mjl
    ''' holds the pixel offset from xx. Each pass reads the first character of st, draws it or the
    ''' group it opens, then drops that character at the bottom. Marker groups such as $…$,
    ''' &amp;…&amp;, @…@, ¢…¢ and #…/…# are consumed whole within one pass.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        '文字、数式を含む文字列を表示する
        Dim imgc As New Bitmap(50, 100)
        Dim gc As Graphics = Graphics.FromImage(imgc)
        ' Set by the "Þ" marker and cleared by "Ý". In this method its only effect on output is in
        ' fraction denominators, where a set flag draws ordinary denominator characters 4 px
        ' lower. The "ß" and "á" denominator marks also set it.
        Dim san As Boolean = False
        Dim space1, space2, space3, space4, space5 As Integer
        Dim space6, space7 As Integer
        Dim space8, space9, space10 As Integer
        Dim i, j, mojiline, mjl As Integer
        Dim ista1, ista2, ista3 As Integer
        Dim stt, stw, stm, stt2, stw2, stm2, stz, stz2 As String
        Dim ot As String
        ' space1 is the line pitch, 40 px per wrapped line. The 12 px added to yy moves the first
        ' baseline down so that raised exponents and numerators, drawn 12 px above yy, stay inside
        ' the caller's box.
        space1 = 40
        yy = 12 + yy
        mjl = 0
        mojiline = 0
        ' The loop count is fixed from st's starting length. The group branches append spaces to
        ' st so that one character can still be removed each pass after a group has swallowed
        ' several. Any padding left over is drawn as blank half-width cells at the end.
        For i = 1 To st.Length
            ' Marker characters that toggle san. They draw nothing, add no width and count no
            ' units.
            If Strings.Left(st, 1) = "Þ" Then                                                                           '文字色が赤色
                san = True
            ElseIf Strings.Left(st, 1) = "Ý" Then                                                                       '文字色が赤色 終わり
                san = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then                                                '数式文字列
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + mjl, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    mjl = mjl + 22
                Else
                    mjl = mjl + 15
                End If
                mojiline = mojiline + 1
            Else
                ' Worked trace with st = "$ab$xy": after the leading "$" is dropped and 3 spaces
                ' appended, the next "$" is at index 2, so stt = "ab". Then st becomes "$xy" plus
                ' 7 spaces, "ab" is drawn in fnti, mjl grows by 64 and mojiline by 2. The bottom
                ' of the loop removes the closing "$". An unpaired "$" gives IndexOf = -1, and
                ' Strings.Left throws on the negative length.
                If Strings.Left(st, 1) = "$" Then                                                                        '数式2段表示 "$a+b$/1+2"・・a+b/1+2と表示
                    st = st.Remove(0, 1) + "   "
                    ista1 = st.IndexOf("$")
                    stt = Strings.Left(st, ista1)
                    ot = ""
                    For j = 1 To stt.Length + 2
                        ot = ot + " "
                    Next
                    st = st.Remove(0, ista1) + ot
                    g.DrawString(stt, fnti, Brushes.Black, xx + mjl + 3, yy)
                    ' Each character of a $ group is given 32 px, more than twice a plain
                    ' half-width cell.
                    mjl = mjl + stt.Length * 32
                    mojiline = mojiline + stt.Length
                ElseIf Strings.Left(st, 1) = "Ò" Then                                                                         '２乗式
                    g.DrawString("2", fonttype2, Brushes.Black, xx + mjl + 3, yy - 12)
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then                                                                         '3乗式
                    g.DrawString("3", fonttype2, Brushes.Black, xx + mjl + 3, yy - 12)
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "~" Then                                                                         '3乗式
                    g.DrawString("3", fonttype2, Brushes.Black, xx + mjl + 3, yy)
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "¡" Then                                                                         '4乗式
                    g.DrawString("4", fonttype2, Brushes.Black, xx + mjl + 3, yy)
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Í" Then                                                                         '(
                    gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    gc.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                    g.DrawImage(imgc, xx + mjl + 5, yy - 12, 50, 200)
                    mjl = mjl + 11
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Ì" Then                                                                         ')
                    gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    gc.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                    g.DrawImage(imgc, xx + mjl + 3, yy - 12, 50, 200)
                    ' A closing bracket advances 12 px, one more than an opening one, because its
                    ' glyph is drawn 3 px further left of the slot's start than the opening
                    ' bracket is.
                    mjl = mjl + 14 - 5 + 3
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Ú" Then                                                                         '{
                    gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    gc.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                    g.DrawImage(imgc, xx + mjl + 5, yy - 12, 50, 200)
                    mjl = mjl + 11
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Ù" Then                                                                         '}
                    gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    gc.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                    g.DrawImage(imgc, xx + mjl + 3, yy - 12, 50, 200)
                    mjl = mjl + 14 - 5 + 3
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "&" Then                                                                        'ルート
                    st = st.Remove(0, 1) + "   "
                    ista1 = st.IndexOf("&")
                    stt = Strings.Left(st, ista1)
                    ot = ""
                    For j = 1 To stt.Length + 2
                        ot = ot + " "
                    Next
                    st = st.Remove(0, ista1) + ot
                    g.DrawString("√", fnt, Brushes.Black, xx + mjl + 3, yy)
                    mjl = mjl + 19
                    mojiline = mojiline + 1
                    stt2 = stt
                    ' Walks a copy of the root content one character at a time, dropping its first
                    ' character each step, so Strings.Left(stt2, 1) is always the current
                    ' character.
                    For j = 1 To stt.Length                                                                             'ルート内の文字
                        If Strings.Left(stt2, 1) >= "a" And Strings.Left(stt2, i) < "{" Then                                                '数式文字列
                            g.DrawString(Strings.Left(stt2, 1), fonttype3, Brushes.Black, xx + mjl, yy - 6 + 3)
                            If Strings.Left(stt2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                mjl = mjl + 18
                            Else
                                mjl = mjl + 18
                            End If
                            mojiline = mojiline + 1
                        ElseIf Strings.Left(stt2, 1) = "^" Then                                                                                '2乗式
                            g.DrawString("2", fntt, Brushes.Black, xx + mjl, yy)
                            mjl = mjl + 10
                            mojiline = mojiline + 1
                        ElseIf Strings.Left(stt2, 1) >= "'" And Strings.Left(stt2, 1) < ":" Then                                 '「：」記号の開始
                            g.DrawString(Strings.Left(stt2, 1), fonttype1, Brushes.Black, xx + mjl, yy - 6 + 7)
                            mjl = mjl + 15
                            mojiline = mojiline + 1
                        Else
                            g.DrawString(Strings.Left(stt2, 1), fonttype1, Brushes.Black, xx + mjl, yy - 6 + 7)
                            mjl = mjl + 23
                            mojiline = mojiline + 1
                        End If
                        stt2 = stt2.Remove(0, 1)
                    Next
                    ' The overline's start is estimated at 16 px per content character back from
                    ' the current offset, and it runs to 5 px past the end. For "&2&" starting at
                    ' mjl = 0: √ gives 19, "2" gives 34, so the line runs from xx+28 to xx+39 at
                    ' yy+1.
                    g.DrawLine(pen1b, xx + mjl - stt.Length * 16 + 10, yy + 1, xx + mjl + 5, yy + 1)
                ElseIf Strings.Left(st, 1) = "@" Then                                                                        'カタカナ文字
                    st = st.Remove(0, 1) + "   "
                    ista1 = st.IndexOf("@")
                    stt = Strings.Left(st, ista1)
                    ot = ""
                    For j = 1 To stt.Length + 2
                        ot = ot + " "
                    Next
                    st = st.Remove(0, ista1) + ot
                    g.DrawString(stt, fonttype1, Brushes.Black, xx + mjl + 3, yy)
                    mjl = mjl + stt.Length * 16
                    mojiline = mojiline + stt.Length
                ElseIf Strings.Left(st, 1) = "¢" Then                                                                        '弧
                    st = st.Remove(0, 1) + "   "
                    ista1 = st.IndexOf("¢")
                    stt = Strings.Left(st, ista1)
                    ot = ""
                    For j = 1 To stt.Length + 2
                        ot = ot + " "
                    Next
                    st = st.Remove(0, ista1) + ot
                    g.DrawString(stt, fonttype1, Brushes.Black, xx + mjl + 3, yy)
                    If stt.Length = 2 Then
                        g.DrawArc(pen1b, xx + mjl + 8, yy - 2, 24, 10, 185, 170)
                    Else
                        g.DrawArc(pen1b, xx + mjl + 8, yy - 2, 36, 10, 185, 170)
                    End If
                    mjl = mjl + stt.Length * 16
                    mojiline = mojiline + stt.Length
                ElseIf Strings.Left(st, 1) = "Æ" Then                                                                        '＋−
                    g.DrawString("+", fonttype1, Brushes.Black, xx + mjl + 3, yy - 2)
                    g.DrawString("-", fonttype1, Brushes.Black, xx + mjl + 3, yy + 8)
                    mjl = mjl + 17
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "^" Then                                                                         '2乗式
                    g.DrawString("2", fonttype2, Brushes.Black, xx + mjl + 3, yy)
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Ò" Then                                                                         '2乗式
                    g.DrawString("2", fonttype2, Brushes.Black, xx + mjl + 3, yy - 12)
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then                                                                         '3乗式
                    g.DrawString("3", fonttype2, Brushes.Black, xx + mjl + 3, yy - 12)
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "#" Then                                                                       'a/b　または （c\d)/(e\f)
                    '分数処理
                    st = st.Remove(0, 1) + "  "
                    ista1 = st.IndexOf("/")
                    stt = Strings.Left(st, ista1)
                    st = st.Remove(0, ista1 + 1) + "                   　  "
                    ista1 = st.IndexOf("#")
                    stw = Strings.Left(st, ista1)
                    st = st.Remove(0, ista1) + "                    　 "
                    mjl = mjl + 2
                    ' Degenerate fractions are drawn inline. A numerator of "0" draws just 0. A
                    ' denominator of "1" draws the numerator as a plain number, 15 px per
                    ' character, with no bar.
                    If stt = "0" Then
                        g.DrawString("0", fonttype1, Brushes.Black, xx + mjl, yy)
                        mjl = mjl + 15
                        mojiline = mojiline + 1
                    ElseIf stw = "1" Then
                        g.DrawString(stt, fonttype1, Brushes.Black, xx + mjl, yy)
                        mjl = mjl + stt.Length * 15
                        mojiline = mojiline + stt.ToString.Length
                    Else
                        ' Shorter numerator: space10 shifts it right by 7 px for each character
                        ' the denominator has beyond it. For "12" over "345", that is (3 - 2) × 7
                        ' = 7 px, which roughly centres it over the wider denominator.
                        If stt.ToString.Length < stw.ToString.Length Then                                               '「/」の上下幅を設定
                            space10 = (stw.ToString.Length - stt.ToString.Length) * 7
                            space2 = xx + mjl + 5
                            space7 = 0
                            space8 = 0
                            space4 = 0
                            space6 = 0
                            space5 = 0
                            For j = 0 To stt.Length - 1
                                ' A radical in the numerator takes 17 px. space7 = 6 flags that a
                                ' root is present and widens the bar later, and space6 = 2 nudges
                                ' the denominator. ista3 keeps the x where the radicand starts.
                                ' ista2 counts the characters from the √ to the end of the
                                ' numerator, for the fallback overline length.
                                If stt.Substring(j, 1) = "√" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, space2 + space10, yy - 12)
                                    space8 = space2 + 15 + 5
                                    space2 = space2 + 15 + 2
                                    space7 = 6
                                    space6 = 2
                                    ista3 = space2
                                    ista2 = stt.Length - stt.IndexOf("√")
                                ElseIf stt.Substring(j, 1) = "Æ" Then
                                    g.DrawString("+", fonttype1, Brushes.Black, space2 + space10, yy - 14)
                                    g.DrawString("-", fonttype1, Brushes.Black, space2 + space10, yy - 4)
                                    space2 = space2 + 14
                                ElseIf stt.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, space2 + space10 + 4, yy - 12)
                                    space2 = space2 + 10
                                ElseIf stt.Substring(j, 1) >= "a" And stt.Substring(j, 1) <= "z" Then
                                    g.DrawString(stt.Substring(j, 1), fonttype3, Brushes.Black, space2 + space10, yy - 12 - 5 + 2)
                                    space2 = space2 + 14
                                Else
                                    g.DrawString(stt.Substring(j, 1), fonttype1, Brushes.Black, space2 + space10, yy - 12)
                                    space2 = space2 + 14
                                End If
                                ' After a √, each "+" or "-" resets space5 to 5 px right of where
                                ' that sign was drawn. So the overline stops at the last such sign
                                ' and does not run across the rest of the numerator.
                                If space7 = 6 Then
                                    If stt.Substring(j, 1) = "+" Or stt.Substring(j, 1) = "-" Then
                                        space5 = space2 + 5 - 14
                                    End If
                                End If
                            Next
                            If stt.IndexOf("√") >= 0 Then
                                ' Overline for the shorter-numerator case, 11 px above the
                                ' baseline and shifted by space10 like the glyphs. Without a +/-
                                ' it runs 15 px per radicand character less 7. For "√3" with ista3
                                ' = X, ista2 = 2, it spans X+space10 to X+space10+23.
                                g.DrawLine(pen1b, ista3 + space10, yy - 11, If(space5 > 0, space5 + space10, ista3 + space10 + 15 * ista2 - 7), yy - 11)
                            End If
                            ' Denominator characters sit 15 px apart, starting at xx+mjl+5, and 11
                            ' px below the baseline. "ß" and "á" draw a √ with a short overline,
                            ' 10 px or 25 px long. They also set san, which lowers the ordinary
                            ' characters that follow by 4 px.
                            For j = 0 To stw.Length - 1
                                If stw.Substring(j, 1) >= "a" And stw.Substring(j, 1) <= "z" Then
                                    g.DrawString(stw.Substring(j, 1), fonttype3, Brushes.Black, xx + mjl + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                                ElseIf stw.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + mjl + 5 + 15 * j, 23 + yy - 12 + 2)
                                ElseIf stw.Substring(j, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + mjl + 5 + 15 * j, 23 + yy - 8)
                                    san = True
                                    g.DrawLine(pen1b, xx + mjl + 15 + 15 * (j + 1), 25 + yy - 9, xx + mjl + 15 + 15 * (j + 1) + 10, 25 + yy - 9)
                                ElseIf stw.Substring(j, 1) = "á" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + mjl + 5 + 15 * j, 23 + yy - 8)
                                    san = True
                                    g.DrawLine(pen1b, xx + mjl + 15 + 15 * (j + 1), 25 + yy - 9, xx + mjl + 15 + 15 * (j + 1) + 25, 25 + yy - 9)
                                Else
                                    If san = False Then
                                        g.DrawString(stw.Substring(j, 1), fonttype1, Brushes.Black, xx + mjl + 5 + 15 * j, 23 + yy - 12)
                                    Else
                                        g.DrawString(stw.Substring(j, 1), fonttype1, Brushes.Black, xx + mjl + 5 + 15 * j, 23 + yy - 8)
                                    End If
                                End If
                            Next
                            ' Bar and advance for "12" over "345": space9 = 3 × 13 + 5 = 44. The
                            ' bar runs 13 px below the baseline from xx+mjl+5 to xx+mjl+57, and
                            ' mjl then grows by 56. mojiline grows by the denominator's length
                            ' plus 1.
                            space9 = stw.ToString.Length * 13 + 5
                            g.DrawLine(pen1b, xx + mjl + 5, 25 + yy - 12, xx + mjl + space9 + 13, 25 + yy - 12)
                            mjl = mjl + space9 + 7 + 5
                            mojiline = mojiline + stw.ToString.Length + 1
                        Else
                            ' Numerator at least as long as the denominator: here the numerator
                            ' starts at xx+mjl+5 without shift, and the denominator is moved right
                            ' by space10 = 7 px per character of difference. A √ in the numerator
                            ' adds space6 = 2 px more to the denominator.
                            space10 = (stt.ToString.Length - stw.ToString.Length) * 7
                            space2 = xx + mjl + 5
                            space7 = 0
                            space8 = 0
                            space4 = 0
                            space6 = 0
                            space5 = 0
                            For j = 0 To stt.Length - 1
                                If stt.Substring(j, 1) = "√" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, space2, yy - 12)
                                    space8 = space2 + 15 + 5
                                    space2 = space2 + 15 + 2
                                    space7 = 6
                                    space6 = 2
                                ElseIf stt.Substring(j, 1) = "Æ" Then
                                    g.DrawString("+", fonttype1, Brushes.Black, space2, yy - 14)
                                    g.DrawString("-", fonttype1, Brushes.Black, space2, yy - 4)
                                    space2 = space2 + 14
                                ElseIf stt.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, space2 + 4, yy - 12)
                                    space2 = space2 + 10
                                ElseIf stt.Substring(j, 1) >= "a" And stt.Substring(j, 1) <= "z" Then
                                    g.DrawString(stt.Substring(j, 1), fonttype3, Brushes.Black, space2, yy - 12 - 5)
                                    space2 = space2 + 14
                                Else
                                    g.DrawString(stt.Substring(j, 1), fonttype1, Brushes.Black, space2, yy - 12)
                                    space2 = space2 + 14
                                End If
                                If space7 = 6 Then
                                    If stt.Substring(j, 1) = "+" Or stt.Substring(j, 1) = "-" Then
                                        space5 = space2 + 5 - 14
                                    End If
                                End If
                            Next
                            ' With a root present, the overline runs from 5 px past the radical
                            ' sign to either the last +/- mark, when one was seen, or 5 px past
                            ' the numerator's end.
                            If space7 = 6 Then   '√がある場合
                                space4 = space2 + 5
                                If space4 > space5 And space5 > 0 Then
                                    g.DrawLine(pen1b, space8, yy - 11, space5, yy - 11)
                                Else
                                    g.DrawLine(pen1b, space8, yy - 11, space4, yy - 11)
                                End If
                            End If
                            ' Same per-character rules as the other denominator loop, but every x
                            ' includes space10 + space6, so the shorter denominator is centred
                            ' under the numerator.
                            For j = 0 To stw.Length - 1
                                If stw.Substring(j, 1) >= "a" And stw.Substring(j, 1) <= "z" Then
                                    g.DrawString(stw.Substring(j, 1), fonttype3, Brushes.Black, xx + mjl + 5 + space10 + space6 + 15 * j, 23 + yy - 12 - 5 + 2)
                                ElseIf stw.Substring(j, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + mjl + 5 + space10 + space6 + 15 * j, 23 + yy - 12 + 2)
                                ElseIf stw.Substring(j, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + mjl + 5 + space10 + space6 + 15 * j, 23 + yy - 8)
                                    san = True
                                    g.DrawLine(pen1b, xx + mjl + 15 + space10 + space6 + 15 * (j + 1), 25 + yy - 9, xx + mjl + 15 + space10 + space6 + 15 * (j + 1) + 10, 25 + yy - 9)
                                ElseIf stw.Substring(j, 1) = "á" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + mjl + 5 + space10 + space6 + 15 * j, 23 + yy - 8)
                                    san = True
                                    g.DrawLine(pen1b, xx + mjl + 15 + space10 + space6 + 15 * (j + 1), 25 + yy - 9, xx + mjl + 15 + space10 + space6 + 15 * (j + 1) + 25, 25 + yy - 9)
                                Else
                                    If san = False Then
                                        g.DrawString(stw.Substring(j, 1), fonttype1, Brushes.Black, xx + mjl + 5 + space10 + space6 + 15 * j, 23 + yy - 12)
                                    Else
                                        g.DrawString(stw.Substring(j, 1), fonttype1, Brushes.Black, xx + mjl + 5 + space10 + space6 + 15 * j, 23 + yy - 8)
                                    End If
                                End If
                            Next
                            ' The bar is sized from the numerator, 14 px per character plus 5, and
                            ' 6 px longer when a root is present. For "123" over "4" with no root,
                            ' space9 = 47, the bar spans xx+mjl+5 to xx+mjl+54, and mjl grows by
                            ' 54.
                            space9 = stt.ToString.Length * 14 + 5
                            g.DrawLine(pen1b, xx + mjl + 5, 25 + yy - 12, xx + mjl + space9 + 7 + space7, 25 + yy - 12)
                            mjl = mjl + space9 + 7 + 5 + space7 - 5
                            mojiline = mojiline + stt.ToString.Length + 1
                        End If
                    End If
                Else
                    ' Any other character is drawn in fonttype1 on the baseline. A half-width
                    ' character takes 14 px and 1 unit. A full-width character takes 28 px and 2
                    ' units, except "°", which takes only 12 px while still counting 2 units.
                    g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + mjl, yy)
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        mjl = mjl + 14
                        mojiline = mojiline + 1
                    Else
                        If Strings.Left(st, 1) = "°" Then
                            mjl = mjl + 12
                        Else
                            mjl = mjl + 28
                        End If
                        mojiline = mojiline + 2
                    End If
                End If
            End If
            ' Wrap test. With su = 20, a line breaks after 40 units or once mjl passes 540 px.
            ' Twenty full-width characters give 560 px and 40 units, so both limits trip at the
            ' same character. On a wrap yy moves down 40 px and the offsets reset to 0.
            If mojiline >= su * 2 Or mjl > 27 * su Then                              '改行
                ' Mid(st, 2, 1) is the character after the current one. If it is a period or
                ' comma, it is drawn at the end of the current line instead of starting the next
                ' one. It is then taken out: one removal here and one at the loop bottom, with a
                ' space appended to keep the loop count covered.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + mjl, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                '以下右端に順次一文字ずつ追加表示する場合
                space3 = mjl
                mojiline = 0
                yy = yy + space1
                mjl = 0
            End If
            ' Drops the character or closing marker handled in this pass. The next pass then reads
            ' the following character as Strings.Left(st, 1).
            st = st.Remove(0, 1)
        Next
        ' Only the per-call scratch bitmap is released. g and img belong to the form and stay open
        ' for later calls and for display.
        gc.Dispose()
        imgc.Dispose()
    End Sub

    ''' <summary>
    ''' Draws into g3 with the same markup walk, widths and wrap rule as gyou2. It has no "Þ"/"Ý"
    ''' toggle and no san flag, and its letter test is a plain "a" to "z" range.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        '文字、数式を含む文字列を表示する
        Dim imgc As New Bitmap(50, 100)
        Dim gc As Graphics = Graphics.FromImage(imgc)
        Dim space1, space2, space3, space4, space5 As Integer
        Dim space6, space7 As Integer
        Dim space8, space9, space10 As Integer
        Dim i, j, mojiline, mjl As Integer
        Dim ista1, ista2 As Integer
        Dim stt, stw, stm, stt2, stw2, stm2, stz, stz2 As String
        Dim ot As String
        space1 = 40
        yy = 12 + yy
        mjl = 0
        mojiline = 0
        For i = 1 To st.Length
            ' Only characters from "a" to "z" are taken as italic variables. Any other character
            ' falls through to the marker checks or the plain-text branch.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then                                                '数式文字列
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + mjl, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    mjl = mjl + 22
                Else
                    mjl = mjl + 15
                End If
                mojiline = mojiline + 1
            Else
                If Strings.Left(st, 1) = "$" Then                                                                        '数式2段表示 "$a+b$/1+2"・・a+b/1+2と表示
                    st = st.Remove(0, 1) + "   "
                    ista1 = st.IndexOf("$")
                    stt = Strings.Left(st, ista1)
                    ot = ""
                    For j = 1 To stt.Length + 2
                        ot = ot + " "
                    Next
                    st = st.Remove(0, ista1) + ot
                    g3.DrawString(stt, fnti, Brushes.Black, xx + mjl + 3, yy)
                    mjl = mjl + stt.Length * 32
                    mojiline = mojiline + stt.Length
                ElseIf Strings.Left(st, 1) = "Ò" Then                                                                   '２乗式
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + mjl + 3, yy - 12)
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then                                                                   '3乗式
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + mjl + 3, yy - 12)
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "~" Then                                                                   '3乗式
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + mjl + 3, yy)
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "¡" Then                                                                   '4乗式
                    g3.DrawString("4", fonttype2, Brushes.Black, xx + mjl + 3, yy)
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Í" Then                                                                   '(
                    gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    gc.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                    g3.DrawImage(imgc, xx + mjl + 5, yy - 12, 50, 200)
                    mjl = mjl + 11
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Ì" Then                                                                   ')
                    gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    gc.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                    g3.DrawImage(imgc, xx + mjl + 3, yy - 12, 50, 200)
                    mjl = mjl + 14 - 5 + 3
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Ú" Then                                                                   '{
                    gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    gc.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                    g3.DrawImage(imgc, xx + mjl + 5, yy - 12, 50, 200)
                    mjl = mjl + 11
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Ù" Then                                                                   '}
                    gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    gc.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                    g3.DrawImage(imgc, xx + mjl + 3, yy - 12, 50, 200)
                    mjl = mjl + 14 - 5 + 3
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "&" Then                                                                  'ルート
                    st = st.Remove(0, 1) + "   "
                    ista1 = st.IndexOf("&")
                    stt = Strings.Left(st, ista1)
                    ot = ""
                    For j = 1 To stt.Length + 2
                        ot = ot + " "
                    Next
                    st = st.Remove(0, ista1) + ot
                    g3.DrawString("√", fnt, Brushes.Black, xx + mjl + 3, yy)
                    mjl = mjl + 19
                    mojiline = mojiline + 1
                    stt2 = stt
                    For j = 1 To stt.Length                                                                                         'ルート内の文字
                        ' Inside a root, letters here use fntcc and other characters use fnt
                        ' directly, rather than the Load-selected fonttype3 and fonttype1. So root
                        ' contents in g3 keep the regular weight even when the bold set is chosen.
                        If Strings.Left(stt2, 1) >= "a" And Strings.Left(stt2, i) < "{" Then                                                '数式文字列
                            g3.DrawString(Strings.Left(stt2, 1), fntcc, Brushes.Black, xx + mjl, yy - 6 + 3)
                            If Strings.Left(stt2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                mjl = mjl + 18
                            Else
                                mjl = mjl + 18
                            End If
                            mojiline = mojiline + 1
                        ElseIf Strings.Left(stt2, 1) = "^" Then                                                                                '2乗式
                            g3.DrawString("2", fntt, Brushes.Black, xx + mjl, yy)
                            mjl = mjl + 10
                            mojiline = mojiline + 1
                        ElseIf Strings.Left(stt2, 1) >= "'" And Strings.Left(stt2, 1) < ":" Then                                 '「：」記号の開始
                            g3.DrawString(Strings.Left(stt2, 1), fnt, Brushes.Black, xx + mjl, yy - 6 + 7)
                            mjl = mjl + 15
                            mojiline = mojiline + 1
                        Else
                            g3.DrawString(Strings.Left(stt2, 1), fnt, Brushes.Black, xx + mjl, yy - 6 + 7)
                            mjl = mjl + 23
                            mojiline = mojiline + 1
                        End If
                        stt2 = stt2.Remove(0, 1)
                    Next
                    g3.DrawLine(pen1b, xx + mjl - stt.Length * 16 + 10, yy + 1, xx + mjl + 5, yy + 1)
                ElseIf Strings.Left(st, 1) = "@" Then                                                                                   'カタカナ文字
                    st = st.Remove(0, 1) + "   "
                    ista1 = st.IndexOf("@")
                    stt = Strings.Left(st, ista1)
                    ot = ""
                    For j = 1 To stt.Length + 2
                        ot = ot + " "
                    Next
                    st = st.Remove(0, ista1) + ot
                    g3.DrawString(stt, fonttype1, Brushes.Black, xx + mjl + 3, yy)
                    mjl = mjl + stt.Length * 16
                    mojiline = mojiline + stt.Length
                ElseIf Strings.Left(st, 1) = "¢" Then                                                                        '弧
                    st = st.Remove(0, 1) + "   "
                    ista1 = st.IndexOf("¢")
                    stt = Strings.Left(st, ista1)
                    ot = ""
                    For j = 1 To stt.Length + 2
                        ot = ot + " "
                    Next
                    st = st.Remove(0, ista1) + ot
                    g3.DrawString(stt, fonttype1, Brushes.Black, xx + mjl + 3, yy)
                    If stt.Length = 2 Then
                        g3.DrawArc(pen1b, xx + mjl + 8, yy - 2, 24, 10, 185, 170)
                    Else
                        g3.DrawArc(pen1b, xx + mjl + 8, yy - 2, 36, 10, 185, 170)
                    End If
                    mjl = mjl + stt.Length * 16
                    mojiline = mojiline + stt.Length
                ElseIf Strings.Left(st, 1) = "Æ" Then                                                                        '＋−
                    g3.DrawString("+", fonttype1, Brushes.Black, xx + mjl + 3, yy - 2)
                    g3.DrawString("-", fonttype1, Brushes.Black, xx + mjl + 3, yy + 8)
                    mjl = mjl + 17
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "^" Then                                                                         '2乗式
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + mjl + 3, yy)
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Ò" Then                                                                         '2乗式
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + mjl + 3, yy - 12)
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then                                                                         '3乗式
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + mjl + 3, yy - 12)
                    mjl = mjl + 12
                    mojiline = mojiline + 1

                ElseIf Strings.Left(st, 1) = "#" Then                                                                       'a/b　または （c\d)/(e\f)
                    '分数処理
                    st = st.Remove(0, 1) + "  "
                    ista1 = st.IndexOf("/")
                    stt = Strings.Left(st, ista1)
                    st = st.Remove(0, ista1 + 1) + "                   　  "
                    ista1 = st.IndexOf("#")
                    stw = Strings.Left(st, ista1)
                    st = st.Remove(0, ista1) + "                    　 "
                    mjl = mjl + 2
                    If stt = "0" Then
                        g3.DrawString("0", fonttype1, Brushes.Black, xx + mjl, yy)
                        mjl = mjl + 15
                        mojiline = mojiline + 1
                    ElseIf stw = "1" Then
                        g3.DrawString(stt, fonttype1, Brushes.Black, xx + mjl, yy)
                        mjl = mjl + stt.Length * 15
                        mojiline = mojiline + stt.ToString.Length
                    Else
                        If stt.ToString.Length < stw.ToString.Length Then                                               '「/」の上下幅を設定
                            space10 = (stw.ToString.Length - stt.ToString.Length) * 7
                            space2 = xx + mjl + 5
                            space7 = 0
                            space8 = 0
                            space4 = 0
                            space6 = 0
                            space5 = 0
                            For j = 0 To stt.Length - 1
                                If stt.Substring(j, 1) = "√" Then
                                    g3.DrawString("√", fonttype1, Brushes.Black, space2 + space10, yy - 12)
                                    space8 = space2 + 15 + 5
                                    space2 = space2 + 15 + 2
                                    space7 = 6
                                    space6 = 2
                                ElseIf stt.Substring(j, 1) = "Æ" Then
                                    g3.DrawString("+", fonttype1, Brushes.Black, space2 + space10, yy - 14)
                                    g3.DrawString("-", fonttype1, Brushes.Black, space2 + space10, yy - 4)
                                    space2 = space2 + 14
                                ElseIf stt.Substring(j, 1) = "^" Then
                                    g3.DrawString("2", fonttype2, Brushes.Black, space2 + space10 + 4, yy - 12)
                                    space2 = space2 + 10
                                ElseIf stt.Substring(j, 1) >= "a" And stt.Substring(j, 1) <= "z" Then
                                    g3.DrawString(stt.Substring(j, 1), fonttype3, Brushes.Black, space2 + space10, yy - 12 - 5 + 2)
                                    space2 = space2 + 14
                                Else
                                    g3.DrawString(stt.Substring(j, 1), fonttype1, Brushes.Black, space2 + space10, yy - 12)
                                    space2 = space2 + 14
                                End If
                                If space7 = 6 Then
                                    If stt.Substring(j, 1) = "+" Or stt.Substring(j, 1) = "-" Then
                                        space5 = space2 + 5 - 14
                                    End If
                                End If
                            Next
                            ' The overline is drawn only when the numerator holds a √. It is
                            ' shifted by space10 like the numerator glyphs and ends at the last
                            ' +/- mark if there was one, or else 5 px past the numerator.
                            If space7 = 6 Then g3.DrawLine(pen1b, space8 + space10, yy - 11, If(space5 > 0, space5, space2 + 5) + space10, yy - 11)
                            ' Denominators here recognise only lowercase letters, in the italic
                            ' face. Every other character, including "^", "ß" and "á", is drawn
                            ' literally in fonttype1 at 15 px spacing.
                            For j = 0 To stw.Length - 1
                                If stw.Substring(j, 1) >= "a" And stw.Substring(j, 1) <= "z" Then
                                    g3.DrawString(stw.Substring(j, 1), fonttype3, Brushes.Black, xx + mjl + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(stw.Substring(j, 1), fonttype1, Brushes.Black, xx + mjl + 5 + 15 * j, 23 + yy - 12)
                                End If
                            Next
                            space9 = stw.ToString.Length * 13 + 5
                            g3.DrawLine(pen1b, xx + mjl + 5, 25 + yy - 12, xx + mjl + space9 + 13, 25 + yy - 12)
                            mjl = mjl + space9 + 7 + 5
                            mojiline = mojiline + stw.ToString.Length + 1
                        Else
                            space10 = (stt.ToString.Length - stw.ToString.Length) * 7
                            space2 = xx + mjl + 5
                            space7 = 0
                            space8 = 0
                            space4 = 0
                            space6 = 0
                            space5 = 0
                            For j = 0 To stt.Length - 1
                                If stt.Substring(j, 1) = "√" Then
                                    g3.DrawString("√", fonttype1, Brushes.Black, space2, yy - 12)
                                    space8 = space2 + 15 + 5
                                    space2 = space2 + 15 + 2
                                    space7 = 6
                                    space6 = 2
                                ElseIf stt.Substring(j, 1) = "Æ" Then
                                    g3.DrawString("+", fonttype1, Brushes.Black, space2, yy - 14)
                                    g3.DrawString("-", fonttype1, Brushes.Black, space2, yy - 4)
                                    space2 = space2 + 14
                                ElseIf stt.Substring(j, 1) = "^" Then
                                    g3.DrawString("2", fonttype2, Brushes.Black, space2 + 4, yy - 12)
                                    space2 = space2 + 10
                                ElseIf stt.Substring(j, 1) >= "a" And stt.Substring(j, 1) <= "z" Then
                                    g3.DrawString(stt.Substring(j, 1), fonttype3, Brushes.Black, space2, yy - 12 - 5 + 2)
                                    space2 = space2 + 14
                                Else
                                    g3.DrawString(stt.Substring(j, 1), fonttype1, Brushes.Black, space2, yy - 12)
                                    space2 = space2 + 14
                                End If
                                If space7 = 6 Then
                                    If stt.Substring(j, 1) = "+" Or stt.Substring(j, 1) = "-" Then
                                        space5 = space2 + 5 - 14
                                    End If
                                End If
                            Next
                            If space7 = 6 Then   '√がある場合
                                space4 = space2 + 5
                                If space4 > space5 And space5 > 0 Then
                                    g3.DrawLine(pen1b, space8, yy - 11, space5, yy - 11)
                                Else
                                    g3.DrawLine(pen1b, space8, yy - 11, space4, yy - 11)
                                End If
                            End If
                            For j = 0 To stw.Length - 1
                                If stw.Substring(j, 1) >= "a" And stw.Substring(j, 1) <= "z" Then
                                    g3.DrawString(stw.Substring(j, 1), fonttype3, Brushes.Black, xx + mjl + 5 + space10 + space6 + 15 * j, 23 + yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(stw.Substring(j, 1), fonttype1, Brushes.Black, xx + mjl + 5 + space10 + space6 + 15 * j, 23 + yy - 12)
                                End If
                            Next
                            space9 = stt.ToString.Length * 14 + 5
                            g3.DrawLine(pen1b, xx + mjl + 5, 25 + yy - 12, xx + mjl + space9 + 7 + space7, 25 + yy - 12)
                            mjl = mjl + space9 + 7 + 5 + space7 - 5
                            mojiline = mojiline + stt.ToString.Length + 1
                        End If
                    End If
                Else
                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + mjl, yy)
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        mjl = mjl + 14
                        mojiline = mojiline + 1
                    Else
                        If Strings.Left(st, 1) = "°" Then
                            mjl = mjl + 12
                        Else
                            mjl = mjl + 28
                        End If
                        mojiline = mojiline + 2
                    End If
                End If
            End If
            ' Same wrap rule as gyou2: 2 × su units or 27 × su pixels. A trailing period or comma
            ' after the break point is hung on the current line of g3.
            If mojiline >= su * 2 Or mjl > 27 * su Then                              '改行
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + mjl, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                '以下右端に順次一文字ずつ追加表示する場合
                space3 = mjl
                mojiline = 0
                yy = yy + space1
                mjl = 0
            End If
            st = st.Remove(0, 1)
        Next
        gc.Dispose()
        imgc.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the width and wrap arithmetic of gyou2 without drawing on the sheet and returns mspace.
    ''' That is the mjl offset at the last "," handled as a character, measured from the start of
    ''' its own wrapped line and not including xx. If no comma is handled, it returns 0, the Integer
    ''' default.
    ''' </summary>
    Function GyouItiEnd(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) As Integer
        '指定行末のカンマの位置をmspaceに返す
        Dim imgc As New Bitmap(50, 100)
        Dim gc As Graphics = Graphics.FromImage(imgc)
        Dim san As Boolean = False
        Dim space1, space2, space3, space4, space5 As Integer
        Dim space6, space7 As Integer
        Dim space8, space9, space10 As Integer
        Dim i, j, mojiline, mjl, mspace As Integer
        Dim ista1, ista2 As Integer
        Dim stt, stw, stm, stt2, stw2, stm2, stz, stz2 As String
        Dim ot As String
        space1 = 40
        yy = 12 + yy
        mjl = 0
        mojiline = 0
        For i = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then                                                                           '文字色が赤色
                san = True
            ElseIf Strings.Left(st, 1) = "Ý" Then                                                                       '文字色が赤色 終わり
                san = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then                                                '数式文字列
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    mjl = mjl + 22
                Else
                    mjl = mjl + 15
                End If
                mojiline = mojiline + 1
            Else
                ' A comma records the current offset, then adds 14 px and one unit as in gyou2.
                If Strings.Left(st, 1) = "," Then
                    mspace = mjl
                    mjl = mjl + 14
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "$" Then                                                                        '数式2段表示 "$a+b$/1+2"・・a+b/1+2と表示
                    st = st.Remove(0, 1) + "   "
                    ista1 = st.IndexOf("$")
                    stt = Strings.Left(st, ista1)
                    ot = ""
                    For j = 1 To stt.Length + 2
                        ot = ot + " "
                    Next
                    st = st.Remove(0, ista1) + ot
                    mjl = mjl + stt.Length * 32
                    mojiline = mojiline + stt.Length
                ElseIf Strings.Left(st, 1) = "Ò" Then                                                                         '２乗式
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then                                                                         '3乗式
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "~" Then                                                                         '3乗式
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "¡" Then                                                                         '4乗式
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Í" Then                                                                         '(
                    ' The bracket glyphs are still drawn into the local scratch bitmap, but it is
                    ' never copied anywhere and is disposed at the end. Only the width changes
                    ' affect the result.
                    gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    gc.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                    mjl = mjl + 11
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Ì" Then                                                                         ')
                    gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    gc.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                    mjl = mjl + 14 - 5 + 3
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Ú" Then                                                                         '{
                    gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    gc.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                    mjl = mjl + 11
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Ù" Then                                                                         '}
                    gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    gc.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                    mjl = mjl + 14 - 5 + 3
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "&" Then                                                                        'ルート
                    st = st.Remove(0, 1) + "   "
                    ista1 = st.IndexOf("&")
                    stt = Strings.Left(st, ista1)
                    ot = ""
                    For j = 1 To stt.Length + 2
                        ot = ot + " "
                    Next
                    st = st.Remove(0, ista1) + ot
                    mjl = mjl + 19
                    mojiline = mojiline + 1
                    stt2 = stt
                    For j = 1 To stt.Length                                                                             'ルート内の文字
                        If Strings.Left(stt2, 1) >= "a" And Strings.Left(stt2, i) < "{" Then                                                '数式文字列
                            If Strings.Left(stt2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                mjl = mjl + 18
                            Else
                                mjl = mjl + 18
                            End If
                            mojiline = mojiline + 1
                        ElseIf Strings.Left(stt2, 1) = "^" Then                                                                                '2乗式
                            mjl = mjl + 10
                            mojiline = mojiline + 1
                        ElseIf Strings.Left(stt2, 1) >= "'" And Strings.Left(stt2, 1) < ":" Then                                 '「：」記号の開始
                            mjl = mjl + 15
                            mojiline = mojiline + 1
                        Else
                            mjl = mjl + 23
                            mojiline = mojiline + 1
                        End If
                        stt2 = stt2.Remove(0, 1)
                    Next
                ElseIf Strings.Left(st, 1) = "@" Then                                                                        'カタカナ文字
                    st = st.Remove(0, 1) + "   "
                    ista1 = st.IndexOf("@")
                    stt = Strings.Left(st, ista1)
                    ot = ""
                    For j = 1 To stt.Length + 2
                        ot = ot + " "
                    Next
                    st = st.Remove(0, ista1) + ot
                    mjl = mjl + stt.Length * 16
                    mojiline = mojiline + stt.Length
                ElseIf Strings.Left(st, 1) = "¢" Then                                                                        '弧
                    st = st.Remove(0, 1) + "   "
                    ista1 = st.IndexOf("¢")
                    stt = Strings.Left(st, ista1)
                    ot = ""
                    For j = 1 To stt.Length + 2
                        ot = ot + " "
                    Next
                    st = st.Remove(0, ista1) + ot
                    If stt.Length = 2 Then
                    Else
                    End If
                    mjl = mjl + stt.Length * 16
                    mojiline = mojiline + stt.Length
                ElseIf Strings.Left(st, 1) = "Æ" Then                                                                        '＋−
                    mjl = mjl + 17
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "^" Then                                                                         '2乗式
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Ò" Then                                                                         '2乗式
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then                                                                         '3乗式
                    mjl = mjl + 12
                    mojiline = mojiline + 1
                ElseIf Strings.Left(st, 1) = "#" Then                                                                       'a/b　または （c\d)/(e\f)
                    '分数処理
                    st = st.Remove(0, 1) + "  "
                    ista1 = st.IndexOf("/")
                    stt = Strings.Left(st, ista1)
                    st = st.Remove(0, ista1 + 1) + "                   　  "
                    ista1 = st.IndexOf("#")
                    stw = Strings.Left(st, ista1)
                    st = st.Remove(0, ista1) + "                    　 "
                    mjl = mjl + 2
                    If stt = "0" Then
                        mjl = mjl + 15
                        mojiline = mojiline + 1
                    ElseIf stw = "1" Then
                        mjl = mjl + stt.Length * 15
                        mojiline = mojiline + stt.ToString.Length
                    Else
                        If stt.ToString.Length < stw.ToString.Length Then                                               '「/」の上下幅を設定
                            space10 = (stw.ToString.Length - stt.ToString.Length) * 7
                            space2 = xx + mjl + 5
                            space7 = 0
                            space8 = 0
                            space4 = 0
                            space6 = 0
                            space5 = 0
                            For j = 0 To stt.Length - 1
                                If stt.Substring(j, 1) = "√" Then
                                    space8 = space2 + 15 + 5
                                    space2 = space2 + 15 + 2
                                    space7 = 6
                                    space6 = 2
                                    ista1 = space2
                                    ista2 = stt.Length - stt.IndexOf("√")
                                ElseIf stt.Substring(j, 1) = "Æ" Then
                                    space2 = space2 + 14
                                ElseIf stt.Substring(j, 1) = "^" Then
                                    space2 = space2 + 10
                                ElseIf stt.Substring(j, 1) >= "a" And stt.Substring(j, 1) <= "z" Then
                                    space2 = space2 + 14
                                Else
                                    space2 = space2 + 14
                                End If
                                If space7 = 6 Then
                                    If stt.Substring(j, 1) = "+" Or stt.Substring(j, 1) = "-" Then
                                        space5 = space2 + 5 - 14
                                    End If
                                End If
                            Next
                            If stt.IndexOf("√") > 0 Then
                            End If
                            For j = 0 To stw.Length - 1
                                If stw.Substring(j, 1) >= "a" And stw.Substring(j, 1) <= "z" Then
                                ElseIf stw.Substring(j, 1) = "^" Then
                                ElseIf stw.Substring(j, 1) = "ß" Then
                                    san = True

                                ElseIf stw.Substring(j, 1) = "á" Then
                                    san = True
                                Else
                                    If san = False Then
                                    Else
                                    End If
                                End If
                            Next
                            space9 = stw.ToString.Length * 13 + 5
                            mjl = mjl + space9 + 7 + 5
                            mojiline = mojiline + stw.ToString.Length + 1
                        Else
                            space10 = (stt.ToString.Length - stw.ToString.Length) * 7
                            space2 = xx + mjl + 5
                            space7 = 0
                            space8 = 0
                            space4 = 0
                            space6 = 0
                            space5 = 0
                            For j = 0 To stt.Length - 1
                                If stt.Substring(j, 1) = "√" Then
                                    space8 = space2 + 15 + 5
                                    space2 = space2 + 15 + 2
                                    space7 = 6
                                    space6 = 2
                                ElseIf stt.Substring(j, 1) = "Æ" Then
                                    space2 = space2 + 14
                                ElseIf stt.Substring(j, 1) = "^" Then
                                    space2 = space2 + 10
                                ElseIf stt.Substring(j, 1) >= "a" And stt.Substring(j, 1) <= "z" Then
                                    space2 = space2 + 14
                                Else
                                    space2 = space2 + 14
                                End If
                                If space7 = 6 Then
                                    If stt.Substring(j, 1) = "+" Or stt.Substring(j, 1) = "-" Then
                                        space5 = space2 + 5 - 14
                                    End If
                                End If
                            Next
                            If space7 = 6 Then   '√がある場合
                                space4 = space2 + 5
                                If space4 > space5 And space5 > 0 Then
                                Else
                                End If
                            End If
                            For j = 0 To stw.Length - 1
                                If stw.Substring(j, 1) >= "a" And stw.Substring(j, 1) <= "z" Then
                                ElseIf stw.Substring(j, 1) = "^" Then
                                ElseIf stw.Substring(j, 1) = "ß" Then
                                    san = True
                                ElseIf stw.Substring(j, 1) = "á" Then
                                    san = True
                                Else
                                    If san = False Then
                                    Else
                                    End If
                                End If
                            Next
                            space9 = stt.ToString.Length * 14 + 5
                            mjl = mjl + space9 + 7 + 5 + space7 - 5
                            mojiline = mojiline + stt.ToString.Length + 1
                        End If
                    End If
                Else
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        mjl = mjl + 14
                        mojiline = mojiline + 1
                    Else
                        If Strings.Left(st, 1) = "°" Then
                            mjl = mjl + 12
                        Else
                            mjl = mjl + 28
                        End If
                        mojiline = mojiline + 2
                    End If
                End If
            End If
            ' mjl resets to 0 on every wrap. So a comma recorded on an earlier line keeps its
            ' offset from that line's start until a later comma replaces it.
            If mojiline >= su * 2 Or mjl > 27 * su Then                              '改行
                ' A comma that directly follows the wrap point is hung on the line and removed
                ' here and at the loop bottom. It never reaches the comma branch, so mspace does
                ' not record it.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                '以下右端に順次一文字ずつ追加表示する場合
                space3 = mjl
                mojiline = 0
                yy = yy + space1
                mjl = 0
            End If
            st = st.Remove(0, 1)
        Next
        gc.Dispose()
        imgc.Dispose()
        ' Return value: 14 px before the point where text following the last recorded comma begins
        ' on that line, since each comma adds 14 after being recorded.
        Return mspace
    End Function
    ''' <summary>
    ''' Lays out the whole sheet once when the form loads. It picks fonts, copies problem data,
    ''' clears img, draws 19 bracketed problems and 8 short items through gyou2, then hands img to
    ''' PictureBox1. Every gyou2 call depends on fonttype1–3 being set at the top of this handler.
    ''' </summary>
    Private Sub Form123_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim i, j As Integer
        Dim i2, i1, i3, i4 As Integer
        Dim i5, i6 As Integer                                                                        '前問題の行数をとる変数i6
        Dim st2, st1, st3, st4, st5 As String
        Dim mojiline As Integer                                                                     '文字幅
        Dim mjl As Integer                                                                          '実質文字幅
        Dim ans(8) As Integer                                                                       '解答文
        Dim kotas As String
        Dim san As Boolean = False

        '------------------- 「7」の書体を決める ----------------
        If Form121.RadioButton1.Checked = True Then
            fonttype1 = fntb                                            '問題文の書体を決める
            fonttype2 = fnttb
            fonttype3 = fntccb
            fonttype4 = fntTaitol2
        Else
            fonttype1 = fnt
            fonttype2 = fntt
            fonttype3 = fntcc
            fonttype4 = fntTaitol1
        End If

        '問題とパラメータの読み込み
        For j = 0 To 28
            mondai(j) = Form121.mondai(j)                                      '問題文
            moniti(j) = Form121.moniti(j)                                      '問題難易度
            monstkota0(j) = Form121.monstkota0(j)                              '問題の種類
            monstkota1(j) = Form121.monstkota1(j)                              '問題のタイプ
            monstkota2(j) = Form121.monstkota2(j)                              'キー
            monkotas(j) = Form121.monkotas(j)
        Next

        '以下は解答を問題の下に並べる場合
        g.FillRectangle(Brushes.White, 0, 0, 1310, 1940)
        j = 0
        i1 = 0
        ' Column one, problems 1 to 7, each in a 200 px block at x = 0. Problem 3 starts at y =
        ' 400: its label and first text line are at 400, its second line at 455, and its choices
        ' at 520, each plus gyou2's own 12 px baseline shift.
        For i = 1 To 7
            Dim str As String = mondai(i)                   ' 変数を用意してや換える
            ' Each mondai entry here must contain a backslash separating its two text lines.
            ' IndexOf returns -1 without one, and Substring(0, -1) throws
            ' ArgumentOutOfRangeException.
            Dim i10 As Integer = str.IndexOf("\")           ' 「\」が何番目にあるか調べる
            Dim st01 As String = str.Substring(0, i10)      ' 左側を取り出す
            Dim st02 As String = str.Substring(i10 + 1)      ' 「\」の右側を取り出す
            ' Problem numbers are offset by 300, so item 1 is labelled "301. ". The label uses su
            ' = 30, while the text lines use su = 20 and wrap at 40 units or 540 px.
            gyou2(0, 200 * (i - 1) + j, (i + 300).ToString + ". ", 30)
            ' The brace is drawn before the text lines that follow. Its white background stays
            ' behind text drawn to its right afterwards, and only the 30 px strip at x = 60 + i1
            ' is covered.
            gkakko(70 + i1, 200 * (i - 1) + j + 10, 150)
            gyou2(86 + i1, 200 * (i - 1) + j, st01, 20)
            gyou2(86 + i1, 200 * (i - 1) + j + 55, st02, 20)
            ' Choice strings store their items separated by backslashes, which are turned into
            ' commas for display. They are indented 30 px more than the problem text.
            gyou2(86 + i1 + 30, 200 * (i - 1) + j + 120, monkotas(i).Replace("\", ","), 20)
        Next
        ' j = -1400 cancels 200 × 7, so problem 8 starts again at y = 0. The column moves 430 px
        ' right, giving problems 8 to 14 the same rows as 1 to 7.
        j = -1400
        i1 = 430
        For i = 8 To 14
            Dim str As String = mondai(i)                   ' 変数を用意してや換える
            Dim i10 As Integer = str.IndexOf("\")           ' 「\」が何番目にあるか調べる
            Dim st01 As String = str.Substring(0, i10)      ' 左側を取り出す
            Dim st02 As String = str.Substring(i10 + 1)      ' 「\」の右側を取り出す
            gyou2(0 + i1, 200 * (i - 1) + j, (i + 300).ToString + ". ", 30)
            gkakko(70 + i1, 200 * (i - 1) + j + 10, 150)
            gyou2(86 + i1, 200 * (i - 1) + j, st01, 20)
            gyou2(86 + i1, 200 * (i - 1) + j + 55, st02, 20)
            gyou2(86 + i1 + 30, 200 * (i - 1) + j + 120, monkotas(i).Replace("\", ","), 20)
        Next
        ' j = -2800 cancels 200 × 14, so problems 15 to 19 fill rows 0 to 800 of a third column
        ' 860 px from the left.
        j = -2800
        i1 = 860
        For i = 15 To 19
            Dim str As String = mondai(i)                   ' 変数を用意してや換える
            Dim i10 As Integer = str.IndexOf("\")           ' 「\」が何番目にあるか調べる
            Dim st01 As String = str.Substring(0, i10)      ' 左側を取り出す
            Dim st02 As String = str.Substring(i10 + 1)      ' 「\」の右側を取り出す
            gyou2(0 + i1, 200 * (i - 1) + j, (i + 300).ToString + ". ", 30)
            gkakko(70 + i1, 200 * (i - 1) + j + 10, 150)
            gyou2(86 + i1, 200 * (i - 1) + j, st01, 20)
            gyou2(86 + i1, 200 * (i - 1) + j + 55, st02, 20)
            gyou2(86 + i1 + 30, 200 * (i - 1) + j + 120, monkotas(i).Replace("\", ","), 20)
        Next

        ' Lower block, left half: items 21 to 24 at 50 px row spacing from y = 1500 to 1650,
        ' labelled 201 to 204. The text is at x = 0 and the matching monkotas string at x = 400.
        j = 1500
        For i = 1 To 4
            If i.ToString.Length = 1 Then
                gyou2(0, 50 * (i - 1) + j, " " + (i + 200).ToString + ". " + mondai(i + 20), 30)
                gyou2(400, 50 * (i - 1) + j, monkotas(i + 20), 30)
            Else
                gyou2(0, 50 * (i - 1) + j, (i + 200).ToString + ". " + mondai(i + 20), 30)
                gyou2(400, 50 * (i - 1) + j, monkotas(i + 20), 30)
            End If
        Next

        ' j = 1300 with i from 5 to 8 gives the same rows 1500 to 1650 as the left half. Items 25
        ' to 28 therefore sit beside items 21 to 24, with text at x = 650 and the second string at
        ' x = 1050.
        j = 1300
        For i = 5 To 8
            If i.ToString.Length = 1 Then
                gyou2(650, 50 * (i - 1) + j, " " + (i + 200).ToString + ". " + mondai(i + 20), 30)
                gyou2(1050, 50 * (i - 1) + j, monkotas(i + 20), 30)
            Else
                gyou2(650, 50 * (i - 1) + j, (i + 200).ToString + ". " + mondai(i + 20), 30)
                gyou2(1050, 50 * (i - 1) + j, monkotas(i + 20), 30)
            End If
        Next
        ' The picture box shows the same Bitmap object that g draws on. pd_PrintPage and the
        ' clipboard copy both read it through PictureBox1.Image.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks before copying. Answering No leaves the clipboard untouched.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult =
            MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            '画像をクリップボードに格納
            With PictureBox1
                If Not (.Image Is Nothing) Then
                    ' Passing True to SetDataObject keeps the image on the clipboard after the
                    ' application exits. The copy is skipped when PictureBox1 has no image.
                    Clipboard.SetDataObject(.Image, True) '画像をコピー
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")

        End If


    End Sub


End Class
