' Builds a two-part worksheet image and lets the user print it or copy it to the clipboard.
' Form73_Load copies the question arrays and option choices from Form71 and picks a bold or
' regular font set. It then draws everything onto the 1310x1940 bitmap img through g: the question
' half from y 0 and the answer half 1040 px lower. Each text item goes through gyou2, which reads
' an inline markup string one character at a time and advances its own x cursor. GyouIti repeats
' that measurement without drawing, so answer lines can be aligned on their equals signs.
Imports System.Drawing.Printing
Public Class Form73
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas) '描画先とするImageオブジェクトを作成する
    ''' <summary>
    ''' Sheet bitmap that Load draws on through g, both directly and through gyou2, and then shows
    ''' in PictureBox1. Its 1940 px height holds the question half near the top and the answer half
    ''' shifted down by 1040 px.
    ''' </summary>
    Private img As New Bitmap(1310, 1940)
    Private g As Graphics = Graphics.FromImage(img)
    Private img2 As New Bitmap(600, 600)
    Private g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Separate 300x600 target: gyou23 and kakko draw here through g3, not on img.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fixed font pool. Load copies four of these into fonttype1 to fonttype4. The markup routines
    ''' also use some directly: fnt for the radical sign, fnti for $ segments, fntt for the small 2
    ''' inside a radical, and fntc for the brace in kakko and gkakko.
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
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic) 'English Display
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Italic Or FontStyle.Bold) 'English Display Bold
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic) 'English Display
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)  '英文font
    ''' <summary>
    ''' pen1b draws every fraction bar, radical overline and arc in the markup routines, and the
    ''' underlines in layout 4.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1.0F)
    Dim pen2b As New Pen(Color.Black, 2.0F)
    Dim pen3b As New Pen(Color.Black, 3.0F)
    Dim pen4b As New Pen(Color.Black, 4.0F)
    Dim hpen As New Pen(Color.Black, 1.0F)
    Dim npen As New Pen(Color.Black, 1.0F)
    Dim pen1r As New Pen(Color.Red, 1.0F)
    Dim rnd As New Random
    ''' <summary>
    ''' Per-sheet data copied from Form71 in Load, indices 0 to 100. moniti(1) selects the layout:
    ''' 1, 3 or 4, with 2 and 22 folded into 1. moniti(2) moves the answer column in layout 3, and
    ''' moniti(10) lengthens the layout 4 underline. mondai(0) is the heading line and mondai(1) to
    ''' mondai(6) the six items. monstkota(n), monstkota(n + 10) and monstkota(n + 20) hold up to
    ''' three answer lines for item n, and monkotas(n) is an extra answer line in layout 4.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Font roles chosen in Load from the bold or regular set. fonttype1 is for ordinary characters
    ''' and brackets, fonttype2 for small digits used as exponents, fonttype3 for Latin letters and
    ''' fonttype4 for titles. They are Nothing until Load sets them, and every markup routine reads
    ''' them.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Counts the bytes the text takes in Shift_JIS. The markup routines pass a single character. A
    ''' result of 1 means a half-width character such as a digit or ASCII letter; 2 means a
    ''' full-width one such as kana or kanji. That is how they choose a 14 px or 28 px advance.
    ''' </summary>
    Public Shared Function LenB(stTarget As String) As Integer
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").
            GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length.
    ''' For example, sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab". A negative
    ''' iLength passes the test and Substring then throws, so iLength must be zero or more.
    ''' </summary>
    Public Shared Function sRight(stTarget As String, iLength As Integer) As String
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength exceeds its length.
    ''' For example, sLeft("abcde", 2) gives "ab". As with sRight, iLength must not be negative or
    ''' Substring throws.
    ''' </summary>
    Public Shared Function sLeft(stTarget As String, iLength As Integer) As String
        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If
    End Function
    ''' <summary>
    ''' The printer dialog comes first, then page setup. pd.Print runs only if both return OK, so
    ''' cancelling either prints nothing. Each click builds a new PrintDocument with pd_PrintPage
    ''' attached.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument()
        '印刷処理を行うメソッドの追加
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        'PrintDialogクラスの作成
        Dim dlg As New PrintDialog()
        'PrintDocumentの指定
        dlg.Document = pd
        'ダイアログを表示する
        Dim ps As New PageSetupDialog()
        '印刷するドキュメントを指定する
        ps.Document = pd
        '余白値に適当なマージンを設定する
        ps.PageSettings.Margins.Top = 150
        ' Margins are in hundredths of an inch, so 150 means 1.5 inches on every side. Set before
        ' the page setup dialog opens, they are its starting values and shape the e.MarginBounds
        ' that pd_PrintPage fits the sheet into.
        ps.PageSettings.Margins.Bottom = 150
        ps.PageSettings.Margins.Right = 150
        ps.PageSettings.Margins.Left = 150
        If dlg.ShowDialog() = DialogResult.OK Then
            'ページ設定ダイアログを表示する
            If ps.ShowDialog() = DialogResult.OK Then
                '印刷する
                pd.Print()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Prints the whole sheet, question and answer halves together, on one page, scaled to fit the
    ''' margin bounds with its 1310x1940 proportions kept. PictureBox1.Image must have been set by
    ''' Load.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As PrintPageEventArgs)
        '余白を調べて出力する範囲を決定する
        Dim rect As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' The smaller of the two ratios is used so the whole sheet fits without distortion. On a
        ' letter page of 850x1100 with 150 margins, the bounds are 550x800. 550/1310 is about
        ' 0.420 and 800/1940 about 0.412, so 0.412 wins and the sheet is drawn 540x800, filling
        ' the height and leaving space on the right.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        e.Graphics.DrawImage(PictureBox1.Image, rect)
        '継続するか調べる
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a brace stretched to bai pixels tall on img3. "{" is rendered in fntc on a white 30x60
    ''' tile, then the tile is scaled to 30 wide by bai tall at (xx - 10, yy - 13). The tile's white
    ''' background is copied too, so it blanks whatever lay in that rectangle. The tile is created
    ''' and disposed on every call.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Same brace drawing as kakko, but onto the sheet img through g.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Draws markup string st on img starting at (xx, yy + 12), wrapping lines su units wide. zenix
    ''' is the x offset from xx of the next glyph, and gbix the line's width in half-width units,
    ''' where a full-width character counts 2. Each pass handles the first character of st and
    ''' removes it at the end. Markers that swallow several characters pad st with spaces so the
    ''' fixed number of passes never runs out; those extra passes draw blanks.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim zenix, gix, gbix, nix, nex, piy As Integer
        Dim ix, iy, iz, k21, sqbix, sqeny, sqtaig, sxxsq As Integer
        Dim sq31bix, sq313bix, sen1x As Integer
        Dim qt3, qt4, qt6 As String
        ' Scratch tile for the tall brackets, reused for every bracket in this call and disposed
        ' at the end.
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        ' When set, tuichk draws plain denominator characters of a fraction 4 px lower. The Þ
        ' marker sets it, and so do ß and á inside a denominator. Only Ý clears it, so it carries
        ' over to later fractions in the same call.
        Dim tuichk As Boolean = False
        ' Line pitch: each wrap moves yy down 40 px.
        piy = 40
        ' Ordinary characters sit 12 px below the requested y. Raised exponents and numerators
        ' drawn at yy - 12 therefore land back on the requested y.
        yy = 12 + yy
        zenix = 0
        gbix = 0
        ' The pass count is fixed from the unpadded length; later padding of st does not change
        ' it.
        iz = st.Length
        For iy = 1 To iz
            ' Þ and Ý are switches only: they draw nothing and leave zenix and gbix unchanged.
            If Strings.Left(st, 1) = "Þ" Then
                tuichk = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                tuichk = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, iy) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + zenix, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    zenix = zenix + 22
                Else
                    zenix = zenix + 15
                End If
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                nix = st.IndexOf("$")
                qt3 = Strings.Left(st, nix)
                qt4 = ""
                ' qt4 here is just qt3.Length + 2 spaces of padding, not a denominator.
                For ix = 1 To qt3.Length + 2
                    qt4 = qt4 & " "
                Next
                st = st.Remove(0, nix) & qt4
                g.DrawString(qt3, fnti, Brushes.Black, xx + zenix + 3, yy)
                zenix = zenix + qt3.Length * 32
                gbix = gbix + qt3.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + zenix + 3, yy - 12)
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + zenix + 3, yy - 12)
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + zenix + 3, yy)
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + zenix + 3, yy)
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Dim img4Font As Font
                img4Font = fonttype1
                g4.DrawString("(", img4Font, System.Drawing.Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + zenix + 5, yy - 12, 50, 200)
                zenix = zenix + 11
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Dim img4Font As Font
                img4Font = fonttype1
                g4.DrawString(")", img4Font, System.Drawing.Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + zenix + 3, yy - 12, 50, 200)
                zenix = zenix + 14 - 5 + 3
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Dim img4Font As Font
                img4Font = fonttype1
                g4.DrawString("{", img4Font, System.Drawing.Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + zenix + 5, yy - 12, 50, 200)
                zenix = zenix + 11
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Dim img4Font As Font
                img4Font = fonttype1
                g4.DrawString("}", img4Font, System.Drawing.Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + zenix + 3, yy - 12, 50, 200)
                zenix = zenix + 14 - 5 + 3
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                nix = st.IndexOf("&")
                qt3 = Strings.Left(st, nix)
                qt4 = ""
                For ix = 1 To qt3.Length + 2
                    qt4 = qt4 & " "
                Next
                st = st.Remove(0, nix) & qt4
                g.DrawString("√", fnt, Brushes.Black, xx + zenix + 3, yy)
                zenix = zenix + 19
                gbix = gbix + 1
                qt6 = qt3
                For k21 = 1 To qt3.Length
                    If Strings.Left(qt6, 1) >= "a" And Strings.Left(qt6, iy) < "{" Then
                        g.DrawString(Strings.Left(qt6, 1), fonttype3, Brushes.Black, xx + zenix, yy - 6 + 3)
                        If Strings.Left(qt6, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            zenix = zenix + 18
                        Else
                            zenix = zenix + 18
                        End If
                        gbix = gbix + 1 '初めの１文字目のFont幅=15
                    ElseIf Strings.Left(qt6, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + zenix, yy)
                        zenix = zenix + 10
                        gbix = gbix + 1  '1文字目のFont幅分を加算
                    ElseIf Strings.Left(qt6, 1) >= "'" And Strings.Left(qt6, 1) < ":" Then
                        g.DrawString(Strings.Left(qt6, 1), fonttype1, Brushes.Black, xx + zenix, yy - 6 + 7)  '23(font大きさ)-23=0,7
                        zenix = zenix + 15
                        gbix = gbix + 1
                    Else '∂∞≡
                        g.DrawString(Strings.Left(qt6, 1), fonttype1, Brushes.Black, xx + zenix, yy - 6 + 7) '23-23,7
                        zenix = zenix + 23
                        gbix = gbix + 1 '√の幅=23
                    End If
                    qt6 = qt6.Remove(0, 1)
                Next
                ' The overline start is estimated at 16 px per body character back from the
                ' cursor, not from the real advances. For body "12" the cursor moves 19 + 15 + 15
                ' = 49 from its start. The line therefore runs from start + 49 - 32 + 10 = start +
                ' 27 to start + 54.
                g.DrawLine(pen1b, xx + zenix - qt3.Length * 16 + 10, yy + 1, xx + zenix + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                nix = st.IndexOf("@")
                qt3 = Strings.Left(st, nix)
                qt4 = ""
                For ix = 1 To qt3.Length + 2
                    qt4 = qt4 & " "
                Next
                st = st.Remove(0, nix) & qt4
                g.DrawString(qt3, fonttype1, Brushes.Black, xx + zenix + 3, yy)
                zenix = zenix + qt3.Length * 16
                gbix = gbix + qt3.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                nix = st.IndexOf("¢")
                qt3 = Strings.Left(st, nix)
                qt4 = ""
                For ix = 1 To qt3.Length + 2
                    qt4 = qt4 & " "
                Next
                st = st.Remove(0, nix) & qt4
                g.DrawString(qt3, fonttype1, Brushes.Black, xx + zenix + 3, yy)
                If qt3.Length = 2 Then
                    g.DrawArc(pen1b, xx + zenix + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + zenix + 8, yy - 2, 36, 10, 185, 170)
                End If
                zenix = zenix + qt3.Length * 16
                gbix = gbix + qt3.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then '+
                g.DrawString("+", fonttype1, Brushes.Black, xx + zenix + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + zenix + 3, yy + 8)
                zenix = zenix + 17
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "^" Then '^2
                g.DrawString("2", fonttype2, Brushes.Black, xx + zenix + 3, yy)
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then '^２一行目
                g.DrawString("2", fonttype2, Brushes.Black, xx + zenix + 3, yy - 12)
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '^３一行目
                g.DrawString("3", fonttype2, Brushes.Black, xx + zenix + 3, yy - 12)
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "
                nix = st.IndexOf("/")
                qt3 = Strings.Left(st, nix)
                st = st.Remove(0, nix + 1) & "                   　  "
                nix = st.IndexOf("#")
                qt4 = Strings.Left(st, nix)
                st = st.Remove(0, nix) & "                    　 "
                ' A 2 px gap comes before any fraction form.
                zenix = zenix + 2
                If qt3 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + zenix, yy)
                    zenix = zenix + 15
                    gbix = gbix + 1
                ElseIf qt4 = "1" Then
                    g.DrawString(qt3, fonttype1, Brushes.Black, xx + zenix, yy)
                    zenix = zenix + qt3.Length * 15
                    gbix = gbix + qt3.ToString.Length
                Else
                    ' Denominator longer: the numerator shifts right by sen1x, 7 px (half a 14 px
                    ' cell) per extra denominator character, to sit centred. The numerator is
                    ' drawn at yy - 12, the denominator at yy + 11 and the bar at yy + 13. Example
                    ' #1/12#: sen1x = 7, nix = 2 × 13 + 5 = 31, the bar runs from zenix + 5 to
                    ' zenix + 44, and zenix grows by 43.
                    If qt3.ToString.Length < qt4.ToString.Length Then

                        sen1x = (qt4.ToString.Length - qt3.ToString.Length) * 7

                        ' sqbix is the absolute x of the next numerator character, starting 5 px
                        ' into the fraction. √ takes 17 px, ^ and ~ take 10, and everything else
                        ' 14.
                        sqbix = xx + zenix + 5
                        sqeny = 0
                        sqtaig = 0
                        sq313bix = 0
                        sxxsq = 0
                        sq31bix = 0
                        For ix = 0 To qt3.Length - 1
                            If qt3.Substring(ix, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, sqbix + sen1x, yy - 12)
                                sqtaig = (sqbix + 15 + 5)
                                sqbix = (sqbix + 15 + 2)
                                sqeny = 6
                                sxxsq = 2
                                gix = sqbix
                                ' nex counts the characters from the first √ to the end of the
                                ' numerator, the √ included. The overline after this loop spans 15
                                ' px per such character less 7, starting just after the sign; for
                                ' "√2" that is 23 px.
                                nex = qt3.Length - qt3.IndexOf("√")
                            ElseIf qt3.Substring(ix, 1) = "Æ" Then '+
                                g.DrawString("+", fonttype1, Brushes.Black, sqbix + sen1x, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, sqbix + sen1x, yy - 4)
                                sqbix = (sqbix + 14)
                            ElseIf qt3.Substring(ix, 1) = "^" Then '^2
                                g.DrawString("2", fonttype2, Brushes.Black, sqbix + sen1x + 4, yy - 12)
                                sqbix = (sqbix + 10)
                            ElseIf qt3.Substring(ix, 1) = "~" Then '^3
                                g.DrawString("3", fonttype2, Brushes.Black, sqbix + sen1x + 4, yy - 12)
                                sqbix = (sqbix + 10)
                            ElseIf qt3.Substring(ix, 1) >= "a" And qt3.Substring(ix, 1) <= "z" Then
                                g.DrawString(qt3.Substring(ix, 1), fonttype3, Brushes.Black, sqbix + sen1x, yy - 12 - 5 + 2)
                                sqbix = (sqbix + 14)
                            Else
                                g.DrawString(qt3.Substring(ix, 1), fonttype1, Brushes.Black, sqbix + sen1x, yy - 12)
                                sqbix = (sqbix + 14)
                            End If
                            If sqeny = 6 Then
                                If qt3.Substring(ix, 1) = "+" Or qt3.Substring(ix, 1) = "-" Then
                                    sq31bix = sqbix + 5 - 14
                                End If
                            End If
                        Next
                        If qt3.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, gix + sen1x, yy - 11, gix + sen1x + 15 * nex - 7, yy - 11)
                        End If
                        ' Denominator characters sit on a fixed 15 px grid from zenix + 5,
                        ' whatever their width. ß and á draw √ with a 10 or 25 px overline
                        ' starting one cell later, and switch tuichk on for the rest of the call.
                        For ix = 0 To qt4.Length - 1
                            If qt4.Substring(ix, 1) >= "a" And qt4.Substring(ix, 1) <= "z" Then
                                g.DrawString(qt4.Substring(ix, 1), fonttype3, Brushes.Black, xx + zenix + 5 + 15 * ix, 23 + yy - 12 - 5 + 2)
                            ElseIf qt4.Substring(ix, 1) = "^" Then '^2
                                g.DrawString("2", fonttype2, Brushes.Black, xx + zenix + 5 + 5 + 15 * ix, 23 + yy - 12 + 2)
                            ElseIf qt4.Substring(ix, 1) = "~" Then '^3
                                g.DrawString("3", fonttype2, Brushes.Black, xx + zenix + 5 + 5 + 15 * ix, 23 + yy - 12 + 2)
                            ElseIf qt4.Substring(ix, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + zenix + 5 + 15 * ix, 23 + yy - 8)
                                tuichk = True
                                g.DrawLine(pen1b, xx + zenix + 15 + 15 * (ix + 1), 25 + yy - 9, xx + zenix + 15 + 15 * (ix + 1) + 10, 25 + yy - 9)
                            ElseIf qt4.Substring(ix, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + zenix + 5 + 15 * ix, 23 + yy - 8)
                                tuichk = True
                                g.DrawLine(pen1b, xx + zenix + 15 + 15 * (ix + 1), 25 + yy - 9, xx + zenix + 15 + 15 * (ix + 1) + 25, 25 + yy - 9)
                            Else
                                If tuichk = False Then
                                    g.DrawString(qt4.Substring(ix, 1), fonttype1, Brushes.Black, xx + zenix + 5 + 15 * ix, 23 + yy - 12)
                                Else
                                    g.DrawString(qt4.Substring(ix, 1), fonttype1, Brushes.Black, xx + zenix + 5 + 15 * ix, 23 + yy - 8)
                                End If
                            End If
                        Next
                        nix = qt4.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + zenix + 5, 25 + yy - 12, xx + zenix + nix + 13, 25 + yy - 12)
                        zenix = zenix + nix + 7 + 5
                        gbix = gbix + qt4.ToString.Length + 1
                    Else
                        sen1x = (qt3.ToString.Length - qt4.ToString.Length) * 7
                        sqbix = xx + zenix + 5
                        sqeny = 0
                        sqtaig = 0
                        sq313bix = 0
                        sxxsq = 0
                        sq31bix = 0
                        For ix = 0 To qt3.Length - 1
                            If qt3.Substring(ix, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, sqbix, yy - 12)
                                sqtaig = (sqbix + 15 + 5)
                                sqbix = (sqbix + 15 + 2)
                                sqeny = 6
                                sxxsq = 2
                            ElseIf qt3.Substring(ix, 1) = "Æ" Then '+
                                g.DrawString("+", fonttype1, Brushes.Black, sqbix, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, sqbix, yy - 4)
                                sqbix = (sqbix + 14)
                            ElseIf qt3.Substring(ix, 1) = "^" Then '^2
                                g.DrawString("2", fonttype2, Brushes.Black, sqbix + 4, yy - 12)
                                sqbix = (sqbix + 10)
                            ElseIf qt3.Substring(ix, 1) = "~" Then '^3
                                g.DrawString("3", fonttype2, Brushes.Black, sqbix + 4, yy - 12)
                                sqbix = (sqbix + 10)
                            ElseIf qt3.Substring(ix, 1) >= "a" And qt3.Substring(ix, 1) <= "z" Then
                                g.DrawString(qt3.Substring(ix, 1), fonttype3, Brushes.Black, sqbix, yy - 12 - 5)
                                sqbix = (sqbix + 14)
                            Else
                                g.DrawString(qt3.Substring(ix, 1), fonttype1, Brushes.Black, sqbix, yy - 12)
                                sqbix = (sqbix + 14)
                            End If
                            ' Each + or - after a √ sets sq31bix to 5 px past that sign's left
                            ' edge, so the last such sign decides where the overline ends.
                            If sqeny = 6 Then
                                If qt3.Substring(ix, 1) = "+" Or qt3.Substring(ix, 1) = "-" Then
                                    sq31bix = sqbix + 5 - 14
                                End If
                            End If
                        Next
                        ' The radical overline runs from 3 px past the √'s slot (sqtaig) to the
                        ' last + or - after it, or to the end of the numerator if none follows.
                        ' Example numerator √3+1 starting at S: sqtaig = S + 20, 3 occupies S + 17
                        ' to S + 31, + sets sq31bix = S + 36, and the end is S + 64. The line
                        ' therefore covers only 3.
                        If sqeny = 6 Then
                            sq313bix = sqbix + 5
                            If sq313bix > sq31bix And sq31bix > 0 Then
                                g.DrawLine(pen1b, sqtaig, yy - 11, sq31bix, yy - 11)
                            Else
                                g.DrawLine(pen1b, sqtaig, yy - 11, sq313bix, yy - 11)
                            End If
                        End If
                        For ix = 0 To qt4.Length - 1
                            If qt4.Substring(ix, 1) >= "a" And qt4.Substring(ix, 1) <= "z" Then
                                g.DrawString(qt4.Substring(ix, 1), fonttype3, Brushes.Black, xx + zenix + 5 + sen1x + sxxsq + 15 * ix, 23 + yy - 12 - 5 + 2)
                            ElseIf qt4.Substring(ix, 1) = "^" Then '^2
                                g.DrawString("2", fonttype2, Brushes.Black, xx + zenix + 5 + 5 + sen1x + sxxsq + 15 * ix, 23 + yy - 12 + 2)
                            ElseIf qt4.Substring(ix, 1) = "~" Then '^3
                                g.DrawString("3", fonttype2, Brushes.Black, xx + zenix + 5 + 5 + sen1x + sxxsq + 15 * ix, 23 + yy - 12 + 2)
                            ElseIf qt4.Substring(ix, 1) = "ß" Then

                                g.DrawString("√", fonttype1, Brushes.Black, xx + zenix + 5 + sen1x + sxxsq + 15 * ix, 23 + yy - 8)
                                tuichk = True
                                g.DrawLine(pen1b, xx + zenix + 15 + sen1x + sxxsq + 15 * (ix + 1), 25 + yy - 9, xx + zenix + 15 + sen1x + sxxsq + 15 * (ix + 1) + 10, 25 + yy - 9)
                            ElseIf qt4.Substring(ix, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + zenix + 5 + sen1x + sxxsq + 15 * ix, 23 + yy - 8)
                                tuichk = True
                                g.DrawLine(pen1b, xx + zenix + 15 + sen1x + sxxsq + 15 * (ix + 1), 25 + yy - 9, xx + zenix + 15 + sen1x + sxxsq + 15 * (ix + 1) + 25, 25 + yy - 9)
                            Else
                                If tuichk = False Then
                                    g.DrawString(qt4.Substring(ix, 1), fonttype1, Brushes.Black, xx + zenix + 5 + sen1x + sxxsq + 15 * ix, 23 + yy - 12)
                                Else
                                    g.DrawString(qt4.Substring(ix, 1), fonttype1, Brushes.Black, xx + zenix + 5 + sen1x + sxxsq + 15 * ix, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' Example #x+1/2# with no √: nix = 3 × 14 + 5 = 47 and the bar runs from
                        ' zenix + 5 to zenix + 54. zenix grows by 47 + 7 + 5 - 5 = 54. The
                        ' denominator shifts (3 - 1) × 7 = 14 px to sit centred.
                        nix = qt3.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + zenix + 5, 25 + yy - 12, xx + zenix + nix + 7 + sqeny, 25 + yy - 12)
                        zenix = zenix + nix + 7 + 5 + sqeny - 5
                        gbix = gbix + qt3.ToString.Length + 1
                    End If
                End If
            Else
                ' Any other character, including digits, capitals, operators and full-width text,
                ' is drawn in fonttype1. LenB tells the widths apart: a one-byte character takes
                ' 14 px and 1 unit, and a two-byte one takes 28 px and 2 units. The exception is
                ' °, which reaches the two-byte branch but is given only 12 px.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + zenix, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    zenix = zenix + 14
                    gbix = gbix + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        zenix = zenix + 12
                    Else
                        zenix = zenix + 28
                    End If
                    gbix = gbix + 2
                End If
            End If
            ' Wrap when the line holds su × 2 units or zenix passes 27 px per unit of su,
            ' whichever comes first. With su = 35 that is 70 half-width units or 945 px. The next
            ' line starts back at xx, 40 px lower.
            If gbix >= su * 2 Or zenix > 27 * su Then
                ' A full stop or comma that would open the next line is drawn at the end of this
                ' one instead. Appending a space and removing the first character makes that
                ' punctuation the head of st. The Remove at the end of the pass then drops it, so
                ' it is not drawn twice, and st keeps its length.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + zenix, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                ix = zenix
                gbix = 0
                yy = yy + piy
                zenix = 0
            End If
            ' Drops the character handled in this pass, or the closing marker of a segment.
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Same markup walk, metrics and wrap rule as gyou2, drawn onto img3 through g3. It has no Þ/Ý
    ''' switch and no tuichk, and top-level letters are tested one character at a time. Inside
    ''' fractions, ~ in a numerator and ^, ~, ß and á in a denominator have no special case. They
    ''' are drawn as ordinary text in a 14 or 15 px cell.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim gix As Integer
        Dim nex As Integer
        Dim zenix, gbix, nix, piy As Integer
        Dim ix, iy, iz, k21, sqbix, sqeny, sqtaig, sxxsq As Integer
        Dim sq31bix, sq313bix, sen1x As Integer
        Dim qt3, qt4, qt6 As String
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)

        piy = 40
        yy = 12 + yy
        zenix = 0
        gbix = 0
        iz = st.Length
        For iy = 1 To iz
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + zenix, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    zenix = zenix + 22
                Else
                    zenix = zenix + 15
                End If
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                nix = st.IndexOf("$")
                qt3 = Strings.Left(st, nix)
                qt4 = ""
                For ix = 1 To qt3.Length + 2
                    qt4 = qt4 & " "
                Next
                st = st.Remove(0, nix) & qt4
                g3.DrawString(qt3, fnti, Brushes.Black, xx + zenix + 3, yy)
                zenix = zenix + qt3.Length * 32
                gbix = gbix + qt3.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + zenix + 3, yy - 12)
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + zenix + 3, yy - 12)
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + zenix + 3, yy)
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + zenix + 3, yy)
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Dim img4Font As Font
                img4Font = fonttype1
                g4.DrawString("(", img4Font, System.Drawing.Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + zenix + 5, yy - 12, 50, 200)
                zenix = zenix + 11
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Dim img4Font As Font
                img4Font = fonttype1
                g4.DrawString(")", img4Font, System.Drawing.Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + zenix + 3, yy - 12, 50, 200)
                zenix = zenix + 14 - 5 + 3
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Dim img4Font As Font
                img4Font = fonttype1
                g4.DrawString("{", img4Font, System.Drawing.Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + zenix + 5, yy - 12, 50, 200)
                zenix = zenix + 11
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Dim img4Font As Font
                img4Font = fonttype1
                g4.DrawString("}", img4Font, System.Drawing.Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + zenix + 3, yy - 12, 50, 200)
                zenix = zenix + 14 - 5 + 3
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                nix = st.IndexOf("&")
                qt3 = Strings.Left(st, nix)
                qt4 = ""
                For ix = 1 To qt3.Length + 2
                    qt4 = qt4 & " "
                Next
                st = st.Remove(0, nix) & qt4
                ' The radical sign and its body use fnt and fntcc directly, so they do not follow
                ' the bold setting chosen in Load.
                g3.DrawString("√", fnt, Brushes.Black, xx + zenix + 3, yy)
                zenix = zenix + 19
                gbix = gbix + 1
                qt6 = qt3
                For k21 = 1 To qt3.Length
                    If Strings.Left(qt6, 1) >= "a" And Strings.Left(qt6, iy) < "{" Then
                        g3.DrawString(Strings.Left(qt6, 1), fntcc, Brushes.Black, xx + zenix, yy - 6 + 3)
                        If Strings.Left(qt6, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            zenix = zenix + 18
                        Else
                            zenix = zenix + 18
                        End If
                        gbix = gbix + 1 '初めの１文字目のFont幅=15
                    ElseIf Strings.Left(qt6, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + zenix, yy)
                        zenix = zenix + 10
                        gbix = gbix + 1  '1文字目のFont幅分を加算
                    ElseIf Strings.Left(qt6, 1) >= "'" And Strings.Left(qt6, 1) < ":" Then
                        g3.DrawString(Strings.Left(qt6, 1), fnt, Brushes.Black, xx + zenix, yy - 6 + 7)  '23(font大きさ)-23=0,7
                        zenix = zenix + 15
                        gbix = gbix + 1
                    Else '∂∞≡
                        g3.DrawString(Strings.Left(qt6, 1), fnt, Brushes.Black, xx + zenix, yy - 6 + 7) '23-23,7
                        zenix = zenix + 23
                        gbix = gbix + 1 '√の幅=23
                    End If
                    qt6 = qt6.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + zenix - qt3.Length * 16 + 10, yy + 1, xx + zenix + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                nix = st.IndexOf("@")
                qt3 = Strings.Left(st, nix)
                qt4 = ""
                For ix = 1 To qt3.Length + 2
                    qt4 = qt4 & " "
                Next
                st = st.Remove(0, nix) & qt4
                g3.DrawString(qt3, fonttype1, Brushes.Black, xx + zenix + 3, yy)
                zenix = zenix + qt3.Length * 16
                gbix = gbix + qt3.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                nix = st.IndexOf("¢")
                qt3 = Strings.Left(st, nix)
                qt4 = ""
                For ix = 1 To qt3.Length + 2
                    qt4 = qt4 & " "
                Next
                st = st.Remove(0, nix) & qt4
                g3.DrawString(qt3, fonttype1, Brushes.Black, xx + zenix + 3, yy)
                If qt3.Length = 2 Then
                    g3.DrawArc(pen1b, xx + zenix + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + zenix + 8, yy - 2, 36, 10, 185, 170)
                End If
                zenix = zenix + qt3.Length * 16
                gbix = gbix + qt3.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then '+
                g3.DrawString("+", fonttype1, Brushes.Black, xx + zenix + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + zenix + 3, yy + 8)
                zenix = zenix + 17
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "^" Then '^2
                g3.DrawString("2", fonttype2, Brushes.Black, xx + zenix + 3, yy)
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then '^２一行目
                g3.DrawString("2", fonttype2, Brushes.Black, xx + zenix + 3, yy - 12)
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '^３一行目
                g3.DrawString("3", fonttype2, Brushes.Black, xx + zenix + 3, yy - 12)
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "
                nix = st.IndexOf("/")
                qt3 = Strings.Left(st, nix)
                st = st.Remove(0, nix + 1) & "                   　  "
                nix = st.IndexOf("#")
                qt4 = Strings.Left(st, nix)
                st = st.Remove(0, nix) & "                    　 "
                zenix = zenix + 2
                If qt3 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + zenix, yy)
                    zenix = zenix + 15
                    gbix = gbix + 1
                ElseIf qt4 = "1" Then
                    g3.DrawString(qt3, fonttype1, Brushes.Black, xx + zenix, yy)
                    zenix = zenix + qt3.Length * 15
                    gbix = gbix + qt3.ToString.Length
                Else
                    If qt3.ToString.Length < qt4.ToString.Length Then

                        sen1x = (qt4.ToString.Length - qt3.ToString.Length) * 7
                        sqbix = xx + zenix + 5
                        sqeny = 0
                        sqtaig = 0
                        sq313bix = 0
                        sxxsq = 0
                        sq31bix = 0
                        ' This numerator loop has no ~ case, so ~ falls to the last branch and is
                        ' drawn as itself in a 14 px cell.
                        For ix = 0 To qt3.Length - 1
                            If qt3.Substring(ix, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, sqbix + sen1x, yy - 12)
                                sqtaig = (sqbix + 15 + 5)
                                sqbix = (sqbix + 15 + 2)
                                sqeny = 6
                                sxxsq = 2
                                gix = sqbix
                                nex = qt3.Length - qt3.IndexOf("√")
                            ElseIf qt3.Substring(ix, 1) = "Æ" Then '+
                                g3.DrawString("+", fonttype1, Brushes.Black, sqbix + sen1x, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, sqbix + sen1x, yy - 4)
                                sqbix = (sqbix + 14)
                            ElseIf qt3.Substring(ix, 1) = "^" Then '^2
                                g3.DrawString("2", fonttype2, Brushes.Black, sqbix + sen1x + 4, yy - 12)
                                sqbix = (sqbix + 10)
                            ElseIf qt3.Substring(ix, 1) >= "a" And qt3.Substring(ix, 1) <= "z" Then
                                g3.DrawString(qt3.Substring(ix, 1), fonttype3, Brushes.Black, sqbix + sen1x, yy - 12 - 5 + 2)
                                sqbix = (sqbix + 14)
                            Else
                                g3.DrawString(qt3.Substring(ix, 1), fonttype1, Brushes.Black, sqbix + sen1x, yy - 12)
                                sqbix = (sqbix + 14)
                            End If
                            If sqeny = 6 Then
                                If qt3.Substring(ix, 1) = "+" Or qt3.Substring(ix, 1) = "-" Then
                                    sq31bix = sqbix + 5 - 14
                                End If
                            End If
                        Next
                        If qt3.IndexOf("√") >= 0 Then
                            g3.DrawLine(pen1b, gix + sen1x, yy - 11, gix + sen1x + 15 * nex - 7, yy - 11)
                        End If

                        ' Denominator: letters in fonttype3 and everything else in fonttype1 on
                        ' the 15 px grid, with no exponent or radical cases.
                        For ix = 0 To qt4.Length - 1
                            If qt4.Substring(ix, 1) >= "a" And qt4.Substring(ix, 1) <= "z" Then
                                g3.DrawString(qt4.Substring(ix, 1), fonttype3, Brushes.Black, xx + zenix + 5 + 15 * ix, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(qt4.Substring(ix, 1), fonttype1, Brushes.Black, xx + zenix + 5 + 15 * ix, 23 + yy - 12)
                            End If
                        Next
                        nix = qt4.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + zenix + 5, 25 + yy - 12, xx + zenix + nix + 13, 25 + yy - 12)
                        zenix = zenix + nix + 7 + 5
                        gbix = gbix + qt4.ToString.Length + 1
                    Else
                        sen1x = (qt3.ToString.Length - qt4.ToString.Length) * 7
                        sqbix = xx + zenix + 5
                        sqeny = 0
                        sqtaig = 0
                        sq313bix = 0
                        sxxsq = 0
                        sq31bix = 0
                        For ix = 0 To qt3.Length - 1
                            If qt3.Substring(ix, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, sqbix, yy - 12)
                                sqtaig = (sqbix + 15 + 5)
                                sqbix = (sqbix + 15 + 2)
                                sqeny = 6
                                sxxsq = 2
                            ElseIf qt3.Substring(ix, 1) = "Æ" Then '+
                                g3.DrawString("+", fonttype1, Brushes.Black, sqbix, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, sqbix, yy - 4)
                                sqbix = (sqbix + 14)
                            ElseIf qt3.Substring(ix, 1) = "^" Then '^2
                                g3.DrawString("2", fonttype2, Brushes.Black, sqbix + 4, yy - 12)
                                sqbix = (sqbix + 10)
                            ElseIf qt3.Substring(ix, 1) >= "a" And qt3.Substring(ix, 1) <= "z" Then
                                g3.DrawString(qt3.Substring(ix, 1), fonttype3, Brushes.Black, sqbix, yy - 12 - 5 + 2)
                                sqbix = (sqbix + 14)
                            Else
                                g3.DrawString(qt3.Substring(ix, 1), fonttype1, Brushes.Black, sqbix, yy - 12)
                                sqbix = (sqbix + 14)
                            End If
                            If sqeny = 6 Then
                                If qt3.Substring(ix, 1) = "+" Or qt3.Substring(ix, 1) = "-" Then
                                    sq31bix = sqbix + 5 - 14
                                End If
                            End If
                        Next
                        If sqeny = 6 Then
                            sq313bix = sqbix + 5
                            If sq313bix > sq31bix And sq31bix > 0 Then
                                g3.DrawLine(pen1b, sqtaig, yy - 11, sq31bix, yy - 11)
                            Else
                                g3.DrawLine(pen1b, sqtaig, yy - 11, sq313bix, yy - 11)
                            End If
                        End If
                        For ix = 0 To qt4.Length - 1
                            If qt4.Substring(ix, 1) >= "a" And qt4.Substring(ix, 1) <= "z" Then
                                g3.DrawString(qt4.Substring(ix, 1), fonttype3, Brushes.Black, xx + zenix + 5 + sen1x + sxxsq + 15 * ix, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(qt4.Substring(ix, 1), fonttype1, Brushes.Black, xx + zenix + 5 + sen1x + sxxsq + 15 * ix, 23 + yy - 12)
                            End If
                        Next
                        nix = qt3.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + zenix + 5, 25 + yy - 12, xx + zenix + nix + 7 + sqeny, 25 + yy - 12)
                        zenix = zenix + nix + 7 + 5 + sqeny - 5
                        gbix = gbix + qt3.ToString.Length + 1
                    End If
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + zenix, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    zenix = zenix + 14
                    gbix = gbix + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        zenix = zenix + 12
                    Else
                        zenix = zenix + 28
                    End If
                    gbix = gbix + 2
                End If
            End If
            If gbix >= su * 2 Or zenix > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + zenix, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                ix = zenix
                gbix = 0
                yy = yy + piy
                zenix = 0
            End If
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Measuring twin of gyou2: it walks st with the same advances and wrap rule but draws nothing
    ''' on img. It returns the x offset from xx of the last = it meets, on whatever line that falls.
    ''' If st has no =, the function value is never assigned and it returns 0. Load uses it to line
    ''' answer lines up on their = signs.
    ''' </summary>
    Public Function GyouIti(xx As Integer, yy As Integer, st As String, su As Integer) As Integer
        Dim zenix, gix, gbix, nix, nex, piy As Integer
        Dim ix, iy, iz, k21, sqbix, sqeny, sqtaig, sxxsq As Integer
        Dim sq31bix, sq313bix, sen1x As Integer
        Dim qt3, qt4, qt6 As String
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        Dim tuichk As Boolean = False
        piy = 40
        yy = 12 + yy
        zenix = 0
        gbix = 0
        iz = st.Length
        For iy = 1 To iz
            If Strings.Left(st, 1) = "Þ" Then
                tuichk = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                tuichk = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, iy) < "{" Then
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    zenix = zenix + 22
                Else
                    zenix = zenix + 15
                End If
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "=" Then
                GyouIti = zenix
                zenix = zenix + 14
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                nix = st.IndexOf("$")
                qt3 = Strings.Left(st, nix)
                qt4 = ""
                For ix = 1 To qt3.Length + 2
                    qt4 = qt4 & " "
                Next
                st = st.Remove(0, nix) & qt4
                zenix = zenix + qt3.Length * 32
                gbix = gbix + qt3.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Dim img4Font As Font
                img4Font = fonttype1
                g4.DrawString("(", img4Font, System.Drawing.Brushes.Black, -7, 0)
                zenix = zenix + 11
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Dim img4Font As Font
                img4Font = fonttype1
                g4.DrawString(")", img4Font, System.Drawing.Brushes.Black, -4, 0)
                zenix = zenix + 14 - 5 + 3
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Dim img4Font As Font
                img4Font = fonttype1
                g4.DrawString("{", img4Font, System.Drawing.Brushes.Black, -7, 0)
                zenix = zenix + 11
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Dim img4Font As Font
                img4Font = fonttype1
                g4.DrawString("}", img4Font, System.Drawing.Brushes.Black, -4, 0)
                zenix = zenix + 14 - 5 + 3
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                nix = st.IndexOf("&")
                qt3 = Strings.Left(st, nix)
                qt4 = ""
                For ix = 1 To qt3.Length + 2
                    qt4 = qt4 & " "
                Next
                st = st.Remove(0, nix) & qt4
                zenix = zenix + 19
                gbix = gbix + 1
                qt6 = qt3

                ' Radical body advances repeat gyou2's (18, 10, 15 or 23 px per character), so the
                ' cursor after the segment agrees.
                For k21 = 1 To qt3.Length
                    If Strings.Left(qt6, 1) >= "a" And Strings.Left(qt6, iy) < "{" Then
                        If Strings.Left(qt6, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            zenix = zenix + 18
                        Else
                            zenix = zenix + 18
                        End If
                        gbix = gbix + 1 '初めの１文字目のFont幅=15
                    ElseIf Strings.Left(qt6, 1) = "^" Then
                        zenix = zenix + 10
                        gbix = gbix + 1  '1文字目のFont幅分を加算
                    ElseIf Strings.Left(qt6, 1) >= "'" And Strings.Left(qt6, 1) < ":" Then
                        zenix = zenix + 15
                        gbix = gbix + 1
                    Else '∂∞≡
                        zenix = zenix + 23
                        gbix = gbix + 1 '√の幅=23
                    End If
                    qt6 = qt6.Remove(0, 1)
                Next
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                nix = st.IndexOf("@")
                qt3 = Strings.Left(st, nix)
                qt4 = ""
                For ix = 1 To qt3.Length + 2
                    qt4 = qt4 & " "
                Next
                st = st.Remove(0, nix) & qt4
                zenix = zenix + qt3.Length * 16
                gbix = gbix + qt3.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                nix = st.IndexOf("¢")
                qt3 = Strings.Left(st, nix)
                qt4 = ""
                For ix = 1 To qt3.Length + 2
                    qt4 = qt4 & " "
                Next
                st = st.Remove(0, nix) & qt4
                zenix = zenix + qt3.Length * 16
                gbix = gbix + qt3.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then '+
                zenix = zenix + 17
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "^" Then '^2
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then '^２一行目
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '^３一行目
                zenix = zenix + 12
                gbix = gbix + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "
                nix = st.IndexOf("/")
                qt3 = Strings.Left(st, nix)
                st = st.Remove(0, nix + 1) & "                   　  "
                nix = st.IndexOf("#")
                qt4 = Strings.Left(st, nix)
                st = st.Remove(0, nix) & "                    　 "
                ' For fractions only nix and sqeny feed zenix, so sqbix and sq31bix here do not
                ' affect the result. The zenix growth matches gyou2: denominator length × 13 + 17
                ' when the denominator is longer. Otherwise it is numerator length × 14 + 12, plus
                ' 6 with a √.
                zenix = zenix + 2
                If qt3 = "0" Then
                    zenix = zenix + 15
                    gbix = gbix + 1
                ElseIf qt4 = "1" Then
                    zenix = zenix + qt3.Length * 15
                    gbix = gbix + qt3.ToString.Length
                Else
                    If qt3.ToString.Length < qt4.ToString.Length Then

                        sen1x = (qt4.ToString.Length - qt3.ToString.Length) * 7

                        sqbix = xx + zenix + 5
                        sqeny = 0
                        sqtaig = 0
                        sq313bix = 0
                        sxxsq = 0
                        sq31bix = 0
                        For ix = 0 To qt3.Length - 1
                            If qt3.Substring(ix, 1) = "√" Then
                                sqtaig = (sqbix + 15 + 5)
                                sqbix = (sqbix + 15 + 2)
                                sqeny = 6
                                sxxsq = 2
                                gix = sqbix
                                nex = qt3.Length - qt3.IndexOf("√")
                            ElseIf qt3.Substring(ix, 1) = "Æ" Then '+
                                sqbix = (sqbix + 14)
                            ElseIf qt3.Substring(ix, 1) = "^" Then '^2
                                sqbix = (sqbix + 10)
                            Else
                                sqbix = (sqbix + 14)
                            End If
                            If sqeny = 6 Then
                                If qt3.Substring(ix, 1) = "+" Or qt3.Substring(ix, 1) = "-" Then
                                    sq31bix = sqbix + 5 - 14
                                End If
                            End If
                        Next
                        For ix = 0 To qt4.Length - 1
                            If qt4.Substring(ix, 1) >= "a" And qt4.Substring(ix, 1) <= "z" Then
                            ElseIf qt4.Substring(ix, 1) = "^" Then '^2
                            ElseIf qt4.Substring(ix, 1) = "ß" Then
                                tuichk = True
                            ElseIf qt4.Substring(ix, 1) = "á" Then
                                tuichk = True
                            End If
                        Next
                        nix = qt4.ToString.Length * 13 + 5
                        zenix = zenix + nix + 7 + 5
                        gbix = gbix + qt4.ToString.Length + 1
                    Else
                        sen1x = (qt3.ToString.Length - qt4.ToString.Length) * 7
                        sqbix = xx + zenix + 5
                        sqeny = 0
                        sqtaig = 0
                        sq313bix = 0
                        sxxsq = 0
                        sq31bix = 0
                        For ix = 0 To qt3.Length - 1
                            If qt3.Substring(ix, 1) = "√" Then
                                sqtaig = (sqbix + 15 + 5)
                                sqbix = (sqbix + 15 + 2)
                                sqeny = 6
                                sxxsq = 2
                            ElseIf qt3.Substring(ix, 1) = "Æ" Then '+
                                sqbix = (sqbix + 14)
                            ElseIf qt3.Substring(ix, 1) = "^" Then '^2
                                sqbix = (sqbix + 10)
                            Else
                                sqbix = (sqbix + 14)
                            End If
                            If sqeny = 6 Then
                                If qt3.Substring(ix, 1) = "+" Or qt3.Substring(ix, 1) = "-" Then
                                    sq31bix = sqbix + 5 - 14
                                End If
                            End If
                        Next
                        If sqeny = 6 Then
                            sq313bix = sqbix + 5
                        End If
                        For ix = 0 To qt4.Length - 1
                            If qt4.Substring(ix, 1) >= "a" And qt4.Substring(ix, 1) <= "z" Then
                            ElseIf qt4.Substring(ix, 1) = "^" Then '^2
                            ElseIf qt4.Substring(ix, 1) = "ß" Then
                                tuichk = True
                            ElseIf qt4.Substring(ix, 1) = "á" Then
                                tuichk = True
                            End If
                        Next
                        nix = qt3.ToString.Length * 14 + 5
                        zenix = zenix + nix + 7 + 5 + sqeny - 5
                        gbix = gbix + qt3.ToString.Length + 1
                    End If
                End If
            Else
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    zenix = zenix + 14
                    gbix = gbix + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        zenix = zenix + 12
                    Else
                        zenix = zenix + 28
                    End If
                    gbix = gbix + 2
                End If
            End If
            ' Same wrap rule as gyou2, so an = pushed onto a later line is measured from that
            ' line's start at 0.
            If gbix >= su * 2 Or zenix > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                ix = zenix
                gbix = 0
                yy = yy + piy
                zenix = 0
            End If
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()
    End Function


    ''' <summary>
    ''' Builds the whole sheet in one pass. The order matters: fonts first, since every drawing call
    ''' reads fonttype1 to fonttype4, then the data copy, a white fill, the titles and the layout
    ''' blocks. Each layout comes as a pair: questions with the vertical offset sxtai = 0, and
    ''' answers with 1040.
    ''' </summary>
    Private Sub Form73_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Form71.RadioButton1 selects the bold font set; otherwise the regular one is used.
        If Form71.RadioButton1.Checked = True Then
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

        Dim iy, ia As Integer
        Dim sxtai, sytai As Integer '1226
        Dim tfstko1, tfstko2, tfstko3, tfstko4 As String
        Dim stkoix, stkoiy As Integer '1227
        Dim kk As Integer

        For ia = 0 To 100
            mondai(ia) = Form71.mondai(ia)
            moniti(ia) = Form71.moniti(ia)
            monstkota(ia) = Form71.monstkota(ia)
            monkotas(ia) = Form71.monkotas(ia)
        Next
        ' Layouts 2 and 22 are drawn exactly as layout 1.
        If moniti(1) = 2 Or moniti(1) = 22 Then
            moniti(1) = 1
        End If

        ' A new Bitmap starts fully transparent. This white fill gives an opaque page for the
        ' picture box, the printer and the clipboard.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' Form71.RadioButton40 chooses a fixed prefix plus TextBox1 at x 190; otherwise TextBox2
        ' is drawn at x 100. RadioButton3 adds fixed header text inside a 550x60 box at x 740.
        If Form71.RadioButton40.Checked Then
            g.DrawString("小テスト" & Form71.TextBox1.Text, fonttype4, Brushes.Black, 190, 10) '1201
        Else
            g.DrawString(Form71.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        If Form71.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' sxtai is the vertical shift of the answer half (1040 px); sytai is the answer-line
        ' indent in layout 1 (70 px).
        sxtai = 1040
        sytai = 70

        ' The answer half repeats the title with a suffix, 1040 px lower.
        If Form71.RadioButton40.Checked Then
            g.DrawString("小テスト" & Form71.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + sxtai) '1201
        Else
            g.DrawString(Form71.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + sxtai)
        End If
        If Form71.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + sxtai)
            g.DrawRectangle(pen1b, 740, 30 + sxtai, 550, 60)
        End If
        ' Layout 1 questions: the heading mondai(0) wraps at 20 units, then come six numbered
        ' items, odd ones at x 0 and even ones at x 650. Odd item n sits at y 125n + 25 and even
        ' item n at 125n - 100. Items 1 and 2 thus share y 150, 3 and 4 share 400, and 5 and 6
        ' share 650, before gyou2's own 12 px.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)  '小問の種類
            For iy = 1 To 6
                If iy Mod 2 = 0 Then
                    ' StrConv with vbWide turns the item number into a full-width digit for the
                    ' label.
                    gyou2(650, 125 * iy - 100, "(" & StrConv(iy.ToString, vbWide, 0) & ")  " & mondai(iy), 30) '1220
                Else
                    gyou2(0, 125 * iy + 125 - 100, "(" & StrConv(iy.ToString, vbWide, 0) & ")  " & mondai(iy), 30) '1220
                End If
            Next
        End If
        ' Layout 1 answers: the same items, 1040 px lower, each followed by up to three answer
        ' lines prefixed with =. The answer lines are indented 70 px and placed 50, 100 and 150 px
        ' below the item. An empty slot is skipped, but the later slots keep their fixed
        ' positions.
        If moniti(1) = 1 Then
            gyou2(0, 90 + sxtai, mondai(0), 20)  '小問の種類
            ' The items are drawn again with a wrap of 35 instead of 30, so their lines can break
            ' differently from the question half.
            For iy = 1 To 6
                If iy Mod 2 = 0 Then
                    gyou2(650, 125 * iy + sxtai - 100, "(" & StrConv(iy.ToString, vbWide, 0) & ")  " & mondai(iy), 35)
                    If monstkota(iy) <> "" Then
                        gyou2(sytai + 650, 125 * iy + sxtai - 100 + 50, "=" & monstkota(iy), 35) '1115
                    End If
                    If monstkota(iy + 10) <> "" Then
                        gyou2(sytai + 650, 125 * iy + sxtai + 50 - 100 + 50, "=" & monstkota(iy + 10), 35)
                    End If
                    If monstkota(iy + 20) <> "" Then
                        gyou2(sytai + 650, 125 * iy + sxtai + 100 - 100 + 50, "=" & monstkota(iy + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * iy + 125 + sxtai - 100, "(" & StrConv(iy.ToString, vbWide, 0) & ")  " & mondai(iy), 35)
                    If monstkota(iy) <> "" Then
                        gyou2(sytai, 125 * iy + 125 + sxtai - 100 + 50, "=" & monstkota(iy), 35)
                    End If
                    If monstkota(iy + 10) <> "" Then
                        gyou2(sytai, 125 * iy + 125 + sxtai + 50 - 100 + 50, "=" & monstkota(iy + 10), 35)
                    End If
                    If monstkota(iy + 20) <> "" Then
                        gyou2(sytai, 125 * iy + 125 + sxtai + 100 - 100 + 50, "=" & monstkota(iy + 20), 35)
                    End If
                End If
            Next
        End If

        ' Back to the question half for layout 4. kk lengthens the underlines by 30 px when
        ' moniti(10) is 3.
        sxtai = 0
        If moniti(10) = 3 Then
            kk = 30
        Else
            kk = 0
        End If
        ' Layout 4: each item string holds three parts separated by backslashes, so for "a\b\c"
        ' tfstko1 is a, tfstko2 is b and tfstko3 is c. tfstko2 sits on the lower row at the left,
        ' 30 px below the item's top. tfstko1 (on the item's row) and tfstko3 (on the lower row)
        ' sit 40 px further right. A 180 px line, plus kk, runs 72 px below the item's top. With
        ' fewer than two backslashes, IndexOf returns -1 and Substring throws.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)  '小問の種類
            For iy = 1 To 6
                tfstko1 = ""
                tfstko2 = ""
                tfstko3 = ""
                tfstko4 = mondai(iy)
                stkoix = tfstko4.IndexOf("\")
                tfstko1 = tfstko4.Substring(0, stkoix)
                tfstko4 = tfstko4.Substring(stkoix + 1)
                stkoix = tfstko4.IndexOf("\")
                tfstko2 = tfstko4.Substring(0, stkoix)
                tfstko3 = tfstko4.Substring(stkoix + 1)
                If iy Mod 2 = 0 Then
                    gyou2(650, 125 * iy + sxtai - 100, "(" & StrConv(iy.ToString, vbWide, 0) & ")", 35) '1115
                    gyou2(750, 125 * iy + sxtai - 100 + 30, tfstko2, 15)
                    gyou2(750 + 40, 125 * iy + sxtai - 100, tfstko1, 15)
                    gyou2(750 + 40, 125 * iy + sxtai - 100 + 30, tfstko3, 15)
                    g.DrawLine(pen1b, 750, 125 * iy + sxtai - 100 + 30 + 42, 930 + kk, 125 * iy + sxtai - 100 + 30 + 42)
                Else
                    gyou2(0, 125 * iy + 125 + sxtai - 100, "(" & StrConv(iy.ToString, vbWide, 0) & ")", 35) '1115
                    gyou2(100, 125 * iy + 125 - 100 + sxtai + 30, tfstko2, 15)
                    gyou2(100 + 40, 125 * iy + 125 - 100 + sxtai, tfstko1, 15)
                    gyou2(100 + 40, 125 * iy + 125 - 100 + sxtai + 30, tfstko3, 15)
                    g.DrawLine(pen1b, 100, 125 * iy + 125 - 100 + 30 + 42, 280 + kk, 125 * iy + 125 - 100 + 30 + 42)
                End If
            Next iy
        End If

        ' Layout 4 answers: the same placement 1040 px lower; sytai is 0, so the x values equal
        ' the question half. monkotas(n) is added 60 px below the item's top, 40 px in from the
        ' line's start.
        sytai = 0
        sxtai = 1040
        If moniti(1) = 4 Then
            gyou2(0, 90 + sxtai, mondai(0), 20)  '小問の種類
            For iy = 1 To 6
                tfstko1 = ""
                tfstko2 = ""
                tfstko3 = ""
                tfstko4 = mondai(iy)
                stkoix = tfstko4.IndexOf("\")
                tfstko1 = tfstko4.Substring(0, stkoix)
                tfstko4 = tfstko4.Substring(stkoix + 1)
                stkoix = tfstko4.IndexOf("\")
                tfstko2 = tfstko4.Substring(0, stkoix)
                tfstko3 = tfstko4.Substring(stkoix + 1)
                If iy Mod 2 = 0 Then
                    gyou2(650 + sytai, 125 * iy + sxtai - 100, "(" & StrConv(iy.ToString, vbWide, 0) & ")", 35) '1115
                    gyou2(650 + sytai + 100, 125 * iy + sxtai - 100 + 30, tfstko2, 15)
                    gyou2(650 + sytai + 100 + 40, 125 * iy + sxtai - 100, tfstko1, 15)
                    gyou2(650 + sytai + 100 + 40, 125 * iy + sxtai - 100 + 30, tfstko3, 15)
                    g.DrawLine(pen1b, 650 + sytai + 100, 125 * iy + sxtai - 100 + 30 + 42, 650 + sytai + 100 + 180 + kk, 125 * iy + sxtai - 100 + 30 + 42)
                    gyou2(650 + sytai + 100 + 40, 125 * iy + sxtai - 100 + 60, monkotas(iy), 15)
                Else
                    gyou2(0 + sytai, 125 * iy + 125 + sxtai - 100, "(" & StrConv(iy.ToString, vbWide, 0) & ")", 35) '1115
                    gyou2(100 + sytai, 125 * iy + 125 - 100 + sxtai + 30, tfstko2, 15)
                    gyou2(100 + sytai + 40, 125 * iy + 125 - 100 + sxtai, tfstko1, 15)
                    gyou2(100 + sytai + 40, 125 * iy + 125 - 100 + sxtai + 30, tfstko3, 15)
                    g.DrawLine(pen1b, 100 + sytai, 125 * iy + sxtai + 125 - 100 + 30 + 42, 100 + sytai + 180 + kk, 125 * iy + sxtai + 125 - 100 + 30 + 42)
                    gyou2(100 + sytai + 40, 125 * iy + sxtai + 125 - 100 + 60, monkotas(iy), 15)
                End If
            Next iy
        End If

        ' stkoix holds the = offset of the current item's first answer line. It carries into later
        ' items when their first line is empty. stkoiy is recomputed for each following line.
        stkoix = 0
        stkoiy = 20
        sxtai = 0
        ' Layout 3 questions are drawn as in layout 1.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)  '小問の種類
            For iy = 1 To 6
                If iy Mod 2 = 0 Then
                    gyou2(650, 125 * iy + sxtai - 100, "(" & StrConv(iy.ToString, vbWide, 0) & ")  " & mondai(iy), 30) '1220
                Else
                    gyou2(0, 125 * iy + 125 + sxtai - 100, "(" & StrConv(iy.ToString, vbWide, 0) & ")  " & mondai(iy), 30) '1220
                End If
            Next
        End If

        ' The answer column starts at 300 px for layout 3 and moves to 350 or 420 when moniti(2)
        ' is 2 or 3. The moniti(2) tests run last, so they win.
        sxtai = 1040
        If moniti(1) = 3 Then
            sytai = 300
        End If
        If moniti(2) = 2 Then
            sytai = 350
        End If
        If moniti(2) = 3 Then
            sytai = 420
        End If

        ' Layout 3 answers: the first line sits on the item's own row at x sytai, or 650 + sytai
        ' for even items. The second and third lines go 50 and 100 px lower, shifted by stkoix -
        ' stkoiy so their = lines up with the first line's. Example: first line "y=2x" gives
        ' stkoix 15 and a next line "=2" gives stkoiy 0, so it is drawn 15 px right. These strings
        ' get no added =.
        If moniti(1) = 3 Then
            gyou2(0, 90 + sxtai, mondai(0), 20)  '小問の種類
            For iy = 1 To 6
                If iy Mod 2 = 0 Then
                    gyou2(650, 125 * iy + sxtai - 100, "(" & StrConv(iy.ToString, vbWide, 0) & ")  " & mondai(iy), 35)
                    If monstkota(iy) <> "" Then
                        gyou2(sytai + 650, 125 * iy + sxtai - 100, monstkota(iy), 35)
                        stkoix = GyouIti(sytai + 650, 125 * iy + sxtai - 100, monstkota(iy), 35)
                    End If
                    If monstkota(iy + 10) <> "" Then
                        stkoiy = GyouIti(sytai + 650, 125 * iy + sxtai - 100, monstkota(iy + 10), 35)
                        gyou2(sytai + 650 + stkoix - stkoiy, 125 * iy + sxtai - 100 + 50, monstkota(iy + 10).ToString, 35) '1110
                    End If
                    If monstkota(iy + 20) <> "" Then
                        stkoiy = GyouIti(sytai + 650, 125 * iy + sxtai - 100, monstkota(iy + 20), 35)
                        gyou2(sytai + 650 + stkoix - stkoiy, 125 * iy + sxtai - 100 + 100, monstkota(iy + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * iy + 125 + sxtai - 100, "(" & StrConv(iy.ToString, vbWide, 0) & ")  " & mondai(iy), 35)
                    If monstkota(iy) <> "" Then
                        gyou2(sytai, 125 * iy + 125 + sxtai - 100, monstkota(iy), 35)
                        stkoix = GyouIti(sytai, 125 * iy + 125 + sxtai - 100, monstkota(iy), 35)
                    End If
                    If monstkota(iy + 10) <> "" Then
                        stkoiy = GyouIti(sytai, 125 * iy + 125 + sxtai - 100, monstkota(iy + 10), 35) '1110
                        gyou2(sytai + stkoix - stkoiy, 125 * iy + 125 + sxtai - 100 + 50, monstkota(iy + 10), 35)
                    End If
                    If monstkota(iy + 20) <> "" Then
                        stkoiy = GyouIti(sytai, 125 * iy + 125 + sxtai - 100, monstkota(iy + 20), 35) '1110
                        gyou2(sytai + stkoix - stkoiy, 125 * iy + 125 + sxtai - 100 + 100, monstkota(iy + 20), 35)
                    End If
                End If
            Next
        End If

        ' PictureBox1_Click copies the image set here, and pd_PrintPage prints it.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks before copying. SetDataObject with True keeps the image on the clipboard after the
    ''' application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        'MessageBoxを表示する
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
            MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        '何が選択されたか調べる
        If result = DialogResult.Yes Then
            'PictureBoxのイメージをクリップボードにコピーする
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
