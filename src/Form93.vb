' Draws a worksheet onto a 1310×1940 bitmap when the form loads: the question half starts at the
' top, and a second copy sits 1040 px lower with 解答 added to its title plus the monstkota and
' monkotas strings. Form93_Load copies the data and layout codes from Form91 and picks the one
' block that matches moniti(1). That block places six items in two columns by calling gyou2, which
' walks a string with inline markers for fractions, roots, small digits, tall brackets and italic
' runs, and draws it with line wrapping. GyouIti repeats gyou2's width arithmetic without drawing
' and returns where an '=' falls, so later lines can be shifted to line up under it. All drawing
' goes through the shared g on img with the fonttype1 to fonttype4 fields, which Load must set
' first. PictureBox1 then holds the image, which the print handler scales onto one page and the
' click handler can copy to the clipboard.
Imports System.Drawing.Printing

Public Class Form93
    Dim memoryImage As Bitmap

    ''' <summary>
    ''' canvas and gc are public and the same size as img; the drawing in this form goes to img
    ''' through g instead.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the sheet that every layout draws on through g. The question half starts at y 0 and
    ''' the answer half at y 1040, the offset a in Form93_Load, which hands img to PictureBox1 when
    ''' it is done.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940) '表示用
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600) '表示用
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 and its g3 are the target of kakko and gyou23. gyou2, gkakko and GyouIti each declare
    ''' locals with the same names, so inside those methods g3 means their own scratch bitmap, not
    ''' this 300×600 one.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600) '表示用
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600) '写真
    Dim pg As Graphics = Graphics.FromImage(pic)
    'フォント
    Dim fntcm As New Font("Times New Roman", 23)
    ''' <summary>
    ''' These font fields are fixed. Form93_Load copies one of two sets into fonttype1 to fonttype4,
    ''' and gyou2 draws most text through those. The $…$ runs use fnti and the root sign uses fnt
    ''' directly, so neither follows the bold choice.
    ''' </summary>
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
    ' ペン
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random()
    ''' <summary>
    ''' moniti, mondai, monstkota and monkotas are filled from Form91's arrays of the same names in
    ''' Form93_Load, indexes 0 to 100. moniti(1) picks the layout, and moniti(2) and moniti(10)
    ''' adjust offsets. mondai(0) is the heading line and mondai(1) to mondai(6) are the items.
    ''' monstkota holds up to three extra strings per item, at c, c + 10 and c + 20.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    ''' <summary>
    ''' mondai has 121 slots, but the load loop copies only 0 to 100 and the layouts read only 0 to
    ''' 6.
    ''' </summary>
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' fonttype1 (plain text), fonttype2 (small digits), fonttype3 (letters) and fonttype4 (titles)
    ''' stay unset until Form93_Load assigns them. gyou2 and gyou23 draw with them, so neither may
    ''' run before that.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Counts the bytes of the text in the Shift_JIS encoding: a half-width character such as "a"
    ''' gives 1 and a full-width one such as "あ" gives 2. gyou2, gyou23 and GyouIti compare this
    ''' count with Length to tell the two widths apart.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length;
    ''' sRight("abcde", 2) is "de". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength > stTarget.Length Then Return stTarget
        Return stTarget.Substring(stTarget.Length - iLength)
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is longer;
    ''' sLeft("abcde", 2) is "ab". A negative length makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength > stTarget.Length Then Return stTarget
        Return stTarget.Substring(0, iLength)
    End Function
    ''' <summary>
    ''' Prints the sheet. The print dialog comes first and the page setup dialog second, and both
    ''' are bound to the same PrintDocument. Print runs only when both return OK, so cancelling
    ''' either one prints nothing. pd_PrintPage draws the page.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'プリントドキュメントオブジェクト作成
        Dim pd As New PrintDocument()
        '印刷ページ指定イベントハンドラ追加
        AddHandler pd.PrintPage, New PrintPageEventHandler(AddressOf pd_PrintPage)
        'プリント用ダイアログオブジェクト作成
        Dim pdlg As New PrintDialog()
        'プリントドキュメントオブジェクト設定
        pdlg.Document = pd
        'プリントページ設定ダイアログオブジェクト作成
        Dim psdlg As New PageSetupDialog()
        'プリントドキュメントオブジェクト設定
        psdlg.Document = pd
        ' Page margins are in hundredths of an inch, so 150 gives 1.5 inches on every side. They
        ' are set on the dialog's page settings before the dialog opens.
        psdlg.PageSettings.Margins.Top = 150
        psdlg.PageSettings.Margins.Bottom = 150
        psdlg.PageSettings.Margins.Right = 150
        psdlg.PageSettings.Margins.Left = 150
        '印刷ダイアログを指定して開く
        Dim result As DialogResult = pdlg.ShowDialog()
        '[印刷]ボタンが押された
        If result = DialogResult.OK Then
            'ページ設定ダイアログを指定して開く
            Dim psresult As DialogResult = psdlg.ShowDialog()
            '[OK ]ボタンが押された
            If psresult = DialogResult.OK Then
                ' Print raises PrintPage, and pd_PrintPage sets HasMorePages to False, so the job
                ' ends after one page.
                pd.Print()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prints the whole sheet on one page, scaled to fit the margin rectangle with its 1310×1940
    ''' proportions kept. It needs PictureBox1.Image, which Form93_Load sets.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim margineBounds As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' Example: a 550×800 margin area gives Math.Min(550/1310, 800/1940) = Math.Min(0.420,
        ' 0.412) = 0.412. The height sets the scale, and the image prints at 540×800.
        Dim scale As Double = Math.Min(margineBounds.Width / pimg.Width, margineBounds.Height / pimg.Height)
        ' The rectangle keeps the margin's top-left corner. One side fills its margin, and the
        ' spare width or height is left blank on the right or at the bottom.
        margineBounds = New Rectangle(margineBounds.X, margineBounds.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        e.Graphics.DrawImage(PictureBox1.Image, margineBounds)
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a tall "{" onto the form's g3. The glyph is rendered in fntc into a 30×60 scratch
    ''' bitmap, then stretched to 30 wide and bai high at (xx - 10, yy - 13), so bai sets the brace
    ''' height; 150 gives 2.5 times the scratch height. The local img3 hides the field of the same
    ''' name, so disposing it here leaves g3's target alone.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img3 As New Bitmap(30, 60) '表示用
        Dim g4 As Graphics = Graphics.FromImage(img3)
        ' The white fill makes the stretched copy cover what lies under it with white; a new
        ' Bitmap starts transparent.
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img3, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img3.Dispose()
    End Sub
    ''' <summary>
    ''' Works like kakko but draws onto g, the sheet. Form93_Load calls it with bai 150 at x 70 or
    ''' 720 to put a brace before the two stacked lines of an item. Its local g3 hides the form's
    ''' g3, so the form's 300×600 img3 is not touched.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img3 As New Bitmap(30, 60) '表示用
        Dim g3 As Graphics = Graphics.FromImage(img3)
        g3.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g3.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img3, xx - 10, yy - 13, 30, bai)
        g3.Dispose()
        img3.Dispose()
    End Sub
    ''' <summary>
    ''' Draws st on the sheet through g from (xx, yy + 12), one leading character per pass. The loop
    ''' runs once per character of the original string, and every pass ends by removing the first
    ''' character. Marker branches take a whole delimited run in one pass and pad st with spaces, so
    ''' the fixed count never empties it. d is the x advance in pixels and i a width count in
    ''' half-width units. When i reaches su * 2 or d passes 27 * su, the next pass starts 40 px
    ''' lower, back at xx.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim i, k, d, x, y, z, s, w, tako, ana, tate, naga, naga2, naga3, ruto1, ruto2 As Integer
        Dim s1, s2, s3, s4, s5, s6, s7 As String
        Dim img3 As New Bitmap(50, 100) '表示用
        Dim g3 As Graphics = Graphics.FromImage(img3)
        ' aru lowers later plain denominator characters by 4 px once a denominator has drawn a
        ' root sign. "Þ" sets it and "Ý" clears it, and it stays set for the rest of the call.
        Dim aru As Boolean = False

        ' y is the line pitch added on each wrap.
        y = 40
        ' Moves the baseline 12 px down, so callers pass the top of the row.
        yy = 12 + yy
        d = 0
        i = 0
        For nn As Integer = 1 To st.Length
            ' Þ and Ý act only as switches: they draw nothing and advance neither d nor i.
            If Strings.Left(st, 1) = "Þ" Then
                aru = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                aru = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, nn) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + d, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    d += 22
                Else
                    d += 15
                End If
                i += 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                s = st.IndexOf("$")
                s1 = Strings.Left(st, s)
                s2 = ""
                For h As Integer = 1 To s1.Length + 2
                    s2 += " "
                Next
                st = st.Remove(0, s) + s2
                g.DrawString(s1, fnti, Brushes.Black, xx + d + 3, yy)
                d += s1.Length * 32
                i += s1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + d + 3, yy - 12)
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + d + 3, yy - 12)
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + d + 3, yy)
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + d + 3, yy)
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img3, xx + d + 5, yy - 12, 50, 200)
                d += 11
                i += 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img3, xx + d + 3, yy - 12, 50, 200)
                d += 14 - 5 + 3
                i += 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img3, xx + d + 5, yy - 12, 50, 200)
                d += 11
                i += 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img3, xx + d + 3, yy - 12, 50, 200)
                d += 14 - 5 + 3
                i += 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                s = st.IndexOf("&")
                s1 = Strings.Left(st, s)
                s2 = ""
                For h As Integer = 1 To s1.Length + 2
                    s2 += " "
                Next
                st = st.Remove(0, s) + s2
                g.DrawString("√", fnt, Brushes.Black, xx + d + 3, yy)
                d += 19
                i += 1

                s3 = s1
                ' Inner walk over the radicand. Letters take 18 px, and ^ draws a 2 in fntt.
                ' Characters that sort from the apostrophe up to before the colon, which includes
                ' digits, parentheses, + and -, take 15 px; anything else takes 23. Each counts
                ' one unit of i.
                For z = 1 To s1.Length
                    If Strings.Left(s3, 1) >= "a" And Strings.Left(s3, nn) < "{" Then
                        g.DrawString(Strings.Left(s3, 1), fonttype3, Brushes.Black, xx + d, yy - 6 + 3)
                        ' Both choices add 18 px, so every letter in the radicand takes 18 px.
                        If Strings.Left(s3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            d += 18
                        Else
                            d += 18
                        End If
                        i += 1
                    ElseIf Strings.Left(s3, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + d, yy)
                        d += 10
                        i += 1
                    ElseIf Strings.Left(s3, 1) >= "'" And Strings.Left(s3, 1) < ":" Then
                        g.DrawString(Strings.Left(s3, 1), fonttype1, Brushes.Black, xx + d, yy - 6 + 7)
                        d += 15
                        i += 1
                    Else
                        g.DrawString(Strings.Left(s3, 1), fonttype1, Brushes.Black, xx + d, yy - 6 + 7)
                        d += 23
                        i += 1
                    End If
                    ' s3 loses one character per pass, so Left(s3, 1) is always the current
                    ' character.
                    s3 = s3.Remove(0, 1)
                Next
                g.DrawLine(pen1b, xx + d - s1.Length * 16 + 10, yy + 1, xx + d + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                s = st.IndexOf("@")
                s1 = Strings.Left(st, s)
                s2 = ""
                For h As Integer = 1 To s1.Length + 2
                    s2 += " "
                Next
                st = st.Remove(0, s) + s2
                g.DrawString(s1, fonttype1, Brushes.Black, xx + d + 3, yy)
                d += s1.Length * 16
                i += s1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                s = st.IndexOf("¢")
                s1 = Strings.Left(st, s)
                s2 = ""
                For h As Integer = 1 To s1.Length + 2
                    s2 += " "
                Next
                st = st.Remove(0, s) + s2
                g.DrawString(s1, fonttype1, Brushes.Black, xx + d + 3, yy)
                If s1.Length = 2 Then
                    g.DrawArc(pen1b, xx + d + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + d + 8, yy - 2, 36, 10, 185, 170)
                End If
                d += s1.Length * 16
                i += s1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + d + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + d + 3, yy + 8)
                d += 17
                i += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + d + 3, yy)
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + d + 3, yy - 12)
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + d + 3, yy - 12)
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                s = st.IndexOf("/")
                s1 = Strings.Left(st, s)
                st = st.Remove(0, s + 1) + "                   　  "
                s = st.IndexOf("#")
                s2 = Strings.Left(st, s)
                st = st.Remove(0, s) + "                    　 "
                d += 2
                ' A numerator of "0" draws a plain 0, and a denominator of "1" draws the numerator
                ' alone, so neither case gets a bar.
                If s1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + d, yy)
                    d += 15
                    i += 1
                ElseIf s2 = "1" Then
                    g.DrawString(s1, fonttype1, Brushes.Black, xx + d, yy)
                    d += s1.Length * 15
                    i += s1.ToString.Length
                Else
                    ' Numerator shorter than denominator: ana adds 7 px per missing character to
                    ' centre the numerator; s1 = "1" and s2 = "12" give ana = 7. The numerator
                    ' sits 12 px above the baseline, the denominator 11 px below it, and the bar
                    ' at 13 px below it.
                    If s1.ToString.Length < s2.ToString.Length Then
                        ana = (s2.ToString.Length - s1.ToString.Length) * 7
                        tako = xx + d + 5
                        naga = 0
                        naga2 = 0
                        naga3 = 0
                        x = 0
                        w = 0
                        ' tako is the running x of the numerator. Letters and plain characters
                        ' take 14 px, ^ and ~ take 10 px, and a root sign takes 17 px.
                        For l As Integer = 0 To s1.Length - 1
                            If s1.Substring(l, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, tako + ana, yy - 12)
                                naga2 = tako + 15 + 5
                                tako += 15 + 2
                                naga = 6
                                x = 2
                                ' ruto1 is the x just right of the root sign, before ana is added.
                                ' ruto2 counts the characters from the first root sign to the end,
                                ' the sign included. For "1+√2", ruto2 = 4 - 2 = 2, which gives a
                                ' 23-px overbar.
                                ruto1 = tako
                                ruto2 = s1.Length - s1.IndexOf("√")
                            ElseIf s1.Substring(l, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, tako + ana, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, tako + ana, yy - 4)
                                tako += 14
                            ElseIf s1.Substring(l, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, tako + ana + 4, yy - 12)
                                tako += 10
                            ElseIf s1.Substring(l, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, tako + ana + 4, yy - 12)
                                tako += 10
                            ElseIf s1.Substring(l, 1) >= "a" And s1.Substring(l, 1) <= "z" Then
                                g.DrawString(s1.Substring(l, 1), fonttype3, Brushes.Black, tako + ana, yy - 12 - 5 + 2)
                                tako += 14
                            Else
                                g.DrawString(s1.Substring(l, 1), fonttype1, Brushes.Black, tako + ana, yy - 12)
                                tako += 14
                            End If
                            If naga = 6 Then
                                If s1.Substring(l, 1) = "+" Or s1.Substring(l, 1) = "-" Then
                                    w = tako + 5 - 14
                                End If
                            End If
                        Next
                        ' The overbar is drawn whenever the numerator holds a root, even as its first
                        ' character. It is 15 px per character from the root on, minus 7, and sits
                        ' at yy - 11.
                        If s1.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, ruto1 + ana, yy - 11, ruto1 + ana + 15 * ruto2 - 7, yy - 11)
                        End If
                        ' Denominator characters sit on a fixed 15-px grid from xx + d + 5,
                        ' whatever their own widths. ß and á draw a root sign with a 10-px or
                        ' 25-px overbar and set aru, which drops later plain characters by 4 px.
                        For k = 0 To s2.Length - 1
                            If s2.Substring(k, 1) >= "a" And s2.Substring(k, 1) <= "z" Then
                                g.DrawString(s2.Substring(k, 1), fonttype3, Brushes.Black, xx + d + 5 + 15 * k, 23 + yy - 12 - 5 + 2)
                            ElseIf s2.Substring(k, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + d + 5 + 5 + 15 * k, 23 + yy - 12 + 2)
                            ElseIf s2.Substring(k, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, xx + d + 5 + 5 + 15 * k, 23 + yy - 12 + 2)
                            ElseIf s2.Substring(k, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + d + 5 + 15 * k, 23 + yy - 8)
                                aru = True
                                g.DrawLine(pen1b, xx + d + 15 + 15 * (k + 1), 25 + yy - 9, xx + d + 15 + 15 * (k + 1) + 10, 25 + yy - 9)
                            ElseIf s2.Substring(k, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + d + 5 + 15 * k, 23 + yy - 8)
                                aru = True
                                g.DrawLine(pen1b, xx + d + 15 + 15 * (k + 1), 25 + yy - 9, xx + d + 15 + 15 * (k + 1) + 25, 25 + yy - 9)
                            Else
                                If aru = False Then
                                    g.DrawString(s2.Substring(k, 1), fonttype1, Brushes.Black, xx + d + 5 + 15 * k, 23 + yy - 12)
                                Else
                                    g.DrawString(s2.Substring(k, 1), fonttype1, Brushes.Black, xx + d + 5 + 15 * k, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' The bar and the advance follow the denominator here: s2 = "12" gives
                        ' tate = 31, a bar 39 px long from xx + d + 5, and d grows by 43.
                        tate = s2.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + d + 5, 25 + yy - 12, xx + d + tate + 13, 25 + yy - 12)
                        d += tate + 7 + 5
                        ' The fraction counts one unit more than its denominator's length toward
                        ' the wrap limit.
                        i += s2.ToString.Length + 1
                    Else
                        ' Numerator at least as long as the denominator: now ana shifts the
                        ' denominator right instead, and the numerator is drawn from tako with no
                        ' offset. "12/5" gives ana = 7.
                        ana = (s1.ToString.Length - s2.ToString.Length) * 7
                        tako = xx + d + 5
                        naga = 0
                        naga2 = 0
                        naga3 = 0
                        x = 0
                        w = 0
                        For l As Integer = 0 To s1.Length - 1
                            If s1.Substring(l, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, tako, yy - 12)
                                naga2 = tako + 15 + 5
                                tako += 15 + 2
                                ' naga = 6 marks that a root was seen and also lengthens the
                                ' fraction bar by 6 px. x = 2 moves every denominator character 2
                                ' px right.
                                naga = 6
                                x = 2
                            ElseIf s1.Substring(l, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, tako, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, tako, yy - 4)
                                tako += 14
                            ElseIf s1.Substring(l, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, tako + 4, yy - 12)
                                tako += 10
                            ElseIf s1.Substring(l, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, tako + 4, yy - 12)
                                tako += 10
                            ElseIf s1.Substring(l, 1) >= "a" And s1.Substring(l, 1) <= "z" Then
                                g.DrawString(s1.Substring(l, 1), fonttype3, Brushes.Black, tako, yy - 12 - 5)
                                tako += 14
                            Else
                                g.DrawString(s1.Substring(l, 1), fonttype1, Brushes.Black, tako, yy - 12)
                                tako += 14
                            End If

                            ' w is set to 5 px right of the left edge of each + or - that comes
                            ' after a root sign, so after the loop it holds the last one.
                            If naga = 6 Then
                                If s1.Substring(l, 1) = "+" Or s1.Substring(l, 1) = "-" Then
                                    w = tako + 5 - 14
                                End If
                            End If
                        Next
                        ' The numerator's overbar runs from just past the root sign (naga2) to the
                        ' numerator's end (naga3), or stops at w when a + or - follows the root.
                        ' For "√3+1" from tako T: naga2 = T + 20, w = T + 36 and naga3 = T + 64,
                        ' so the bar covers only the 3.
                        If naga = 6 Then
                            naga3 = tako + 5
                            If naga3 > w And w > 0 Then
                                g.DrawLine(pen1b, naga2, yy - 11, w, yy - 11)
                            Else
                                g.DrawLine(pen1b, naga2, yy - 11, naga3, yy - 11)
                            End If
                        End If
                        ' The denominator is placed on the same 15-px grid, shifted right by ana
                        ' and x.
                        For l As Integer = 0 To s2.Length - 1
                            If s2.Substring(l, 1) >= "a" And s2.Substring(l, 1) <= "z" Then
                                g.DrawString(s2.Substring(l, 1), fonttype3, Brushes.Black, xx + d + 5 + ana + x + 15 * l, 23 + yy - 12 - 5 + 2)
                            ElseIf s2.Substring(l, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + d + 5 + 5 + ana + x + 15 * l, 23 + yy - 12 + 2)
                            ElseIf s2.Substring(l, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, xx + d + 5 + 5 + ana + x + 15 * l, 23 + yy - 12 + 2)
                            ElseIf s2.Substring(l, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + d + 5 + ana + x + 15 * l, 23 + yy - 8)
                                aru = True
                                g.DrawLine(pen1b, xx + d + 15 + ana + x + 15 * (l + 1), 25 + yy - 9, xx + d + 15 + ana + x + 15 * (l + 1) + 10, 25 + yy - 9)
                            ElseIf s2.Substring(l, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + d + 5 + ana + x + 15 * l, 23 + yy - 8)
                                aru = True
                                g.DrawLine(pen1b, xx + d + 15 + ana + x + 15 * (l + 1), 25 + yy - 9, xx + d + 15 + ana + x + 15 * (l + 1) + 25, 25 + yy - 9)
                            Else
                                If aru = False Then
                                    g.DrawString(s2.Substring(l, 1), fonttype1, Brushes.Black, xx + d + 5 + ana + x + 15 * l, 23 + yy - 12)
                                Else
                                    g.DrawString(s2.Substring(l, 1), fonttype1, Brushes.Black, xx + d + 5 + ana + x + 15 * l, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' The bar follows the numerator at 14 px per character plus naga. "12/5"
                        ' gives tate = 33, a bar from xx + d + 5 to xx + d + 40, and d then grows
                        ' by 40.
                        tate = s1.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + d + 5, 25 + yy - 12, xx + d + tate + 7 + naga, 25 + yy - 12)
                        d += tate + 7 + 5 + naga - 5
                        i += s1.ToString.Length + 1
                    End If
                End If
            Else
                ' Any other character is drawn in fonttype1 on the baseline. LenB tells half-width
                ' (14 px, one unit) from full-width (28 px, two units). The degree sign takes the
                ' two-byte path but advances only 12 px.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + d, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    d += 14
                    i += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        d += 12
                    Else
                        d += 28
                    End If
                    i += 2
                End If
            End If
            ' The wrap check runs after each token. With su = 20 a line ends after 40 half-width
            ' units, such as 20 full-width characters, or once d passes 540 px. If the next
            ' character is 。, ，, , or ｡, it is drawn at the end of this line and dropped from st
            ' so it does not start the next line. The appended space keeps the length.
            If i >= su * 2 Or d > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + d, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                k = d
                i = 0
                yy = yy + y
                d = 0
            End If
            ' Every pass consumes the current character here. Marker branches leave their closing
            ' delimiter at the front, so this Remove drops it.
            st = st.Remove(0, 1)
        Next
        ' Only the local scratch pair is disposed; g and img stay alive for later calls.
        g3.Dispose()
        img3.Dispose()
    End Sub
    ''' <summary>
    ''' Same markup walk as gyou2, but the branches draw onto the form's g3 (the 300×600 img3). In
    ''' fractions, the denominator handles only letters and plain characters. Bracket glyphs are
    ''' built in the local img4.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim ruto1 As Integer
        Dim ruto2 As Integer
        Dim i, k, d, x, y, z, s, w, tako, ana, tate, naga, naga2, naga3 As Integer
        Dim s1, s2, s3, s4, s5, s6, s7 As String
        ' img4 and g4 are the scratch pair for bracket glyphs, because in this method g3 is the
        ' output.
        Dim img4 As New Bitmap(50, 100) '表示用
        Dim g4 As Graphics = Graphics.FromImage(img4)
        y = 40
        yy = 12 + yy
        d = 0
        i = 0
        For nn As Integer = 1 To st.Length
            ' Letters are tested as a to z and drawn on g3. Þ and Ý have no case in this method
            ' and fall through to the plain-character branch.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + d, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    d += 22
                Else
                    d += 15
                End If
                i += 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                s = st.IndexOf("$")
                s1 = Strings.Left(st, s)
                s2 = ""
                For h As Integer = 1 To s1.Length + 2
                    s2 += " "
                Next
                st = st.Remove(0, s) + s2
                ' Everything lands on the form's 300×600 img3, so xx and yy must keep the text
                ' inside that area; GDI+ clips anything past its edges.
                g3.DrawString(s1, fnti, Brushes.Black, xx + d + 3, yy)
                d += s1.Length * 32
                i += s1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + d + 3, yy - 12)
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + d + 3, yy - 12)
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + d + 3, yy)
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + d + 3, yy)
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + d + 5, yy - 12, 50, 200)
                d += 11
                i += 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + d + 3, yy - 12, 50, 200)
                d += 14 - 5 + 3
                i += 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + d + 5, yy - 12, 50, 200)
                d += 11
                i += 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + d + 3, yy - 12, 50, 200)
                d += 14 - 5 + 3
                i += 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                s = st.IndexOf("&")
                s1 = Strings.Left(st, s)
                s2 = ""
                For h As Integer = 1 To s1.Length + 2
                    s2 += " "
                Next
                st = st.Remove(0, s) + s2
                g3.DrawString("√", fnt, Brushes.Black, xx + d + 3, yy)
                d += 19
                i += 1

                s3 = s1
                For z = 1 To s1.Length
                    If Strings.Left(s3, 1) >= "a" And Strings.Left(s3, nn) < "{" Then
                        g3.DrawString(Strings.Left(s3, 1), fntcc, Brushes.Black, xx + d, yy - 6 + 3)
                        ' Both choices add 18 px, as in gyou2.
                        If Strings.Left(s3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            d += 18
                        Else
                            d += 18
                        End If
                        i += 1
                    ElseIf Strings.Left(s3, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + d, yy)
                        d += 10
                        i += 1
                    ElseIf Strings.Left(s3, 1) >= "'" And Strings.Left(s3, 1) < ":" Then
                        g3.DrawString(Strings.Left(s3, 1), fnt, Brushes.Black, xx + d, yy - 6 + 7)
                        d += 15
                        i += 1
                    Else
                        g3.DrawString(Strings.Left(s3, 1), fnt, Brushes.Black, xx + d, yy - 6 + 7)
                        d += 23
                        i += 1
                    End If
                    s3 = s3.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + d - s1.Length * 16 + 10, yy + 1, xx + d + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                s = st.IndexOf("@")
                s1 = Strings.Left(st, s)
                s2 = ""
                For h As Integer = 1 To s1.Length + 2
                    s2 += " "
                Next
                st = st.Remove(0, s) + s2
                g3.DrawString(s1, fonttype1, Brushes.Black, xx + d + 3, yy)
                d += s1.Length * 16
                i += s1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                s = st.IndexOf("¢")
                s1 = Strings.Left(st, s)
                s2 = ""
                For h As Integer = 1 To s1.Length + 2
                    s2 += " "
                Next
                st = st.Remove(0, s) + s2
                g3.DrawString(s1, fonttype1, Brushes.Black, xx + d + 3, yy)
                If s1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + d + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + d + 8, yy - 2, 36, 10, 185, 170)
                End If
                d += s1.Length * 16
                i += s1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + d + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + d + 3, yy + 8)
                d += 17
                i += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + d + 3, yy)
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + d + 3, yy - 12)
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + d + 3, yy - 12)
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                s = st.IndexOf("/")
                s1 = Strings.Left(st, s)
                st = st.Remove(0, s + 1) + "                   　  "
                s = st.IndexOf("#")
                s2 = Strings.Left(st, s)
                st = st.Remove(0, s) + "                    　 "
                d += 2
                If s1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + d, yy)
                    d += 15
                    i += 1
                ElseIf s2 = "1" Then
                    g3.DrawString(s1, fonttype1, Brushes.Black, xx + d, yy)
                    d += s1.Length * 15
                    i += s1.ToString.Length
                Else
                    ' The fraction arithmetic matches gyou2's, including the centring offset ana
                    ' and the numerator overbar built from ruto1 and ruto2.
                    If s1.ToString.Length < s2.ToString.Length Then
                        ana = (s2.ToString.Length - s1.ToString.Length) * 7
                        tako = xx + d + 5
                        naga = 0
                        naga2 = 0
                        naga3 = 0
                        x = 0
                        w = 0
                        For l As Integer = 0 To s1.Length - 1
                            If s1.Substring(l, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, tako + ana, yy - 12)
                                naga2 = tako + 15 + 5
                                tako += 15 + 2
                                naga = 6
                                x = 2
                                ruto1 = tako
                                ruto2 = s1.Length - s1.IndexOf("√")
                            ElseIf s1.Substring(l, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, tako + ana, yy - 2 - 12)
                                g3.DrawString("-", fonttype1, Brushes.Black, tako + ana, yy - 4)
                                tako += 14
                            ElseIf s1.Substring(l, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, tako + ana + 4, yy - 12)
                                tako += 10
                            ElseIf s1.Substring(l, 1) >= "a" And s1.Substring(l, 1) <= "z" Then
                                g3.DrawString(s1.Substring(l, 1), fonttype3, Brushes.Black, tako + ana, yy - 12 - 5 + 2)
                                tako += 14
                            Else
                                g3.DrawString(s1.Substring(l, 1), fonttype1, Brushes.Black, tako + ana, yy - 12)
                                tako += 14
                            End If
                            If naga = 6 Then
                                If s1.Substring(l, 1) = "+" Or s1.Substring(l, 1) = "-" Then
                                    w = tako + 5 - 14
                                End If
                            End If
                        Next
                        If s1.IndexOf("√") >= 0 Then
                            g3.DrawLine(pen1b, ruto1 + ana, yy - 11, ruto1 + ana + 15 * ruto2 - 7, yy - 11)
                        End If
                        For k = 0 To s2.Length - 1
                            If s2.Substring(k, 1) >= "a" And s2.Substring(k, 1) <= "z" Then
                                g3.DrawString(s2.Substring(k, 1), fonttype3, Brushes.Black, xx + d + 5 + 15 * k, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(s2.Substring(k, 1), fonttype1, Brushes.Black, xx + d + 5 + 15 * k, 23 + yy - 12)
                            End If
                        Next
                        tate = s2.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + d + 5, 25 + yy - 12, xx + d + tate + 13, 25 + yy - 12)
                        d += tate + 7 + 5
                        i += s2.ToString.Length + 1
                    Else
                        ana = (s1.ToString.Length - s2.ToString.Length) * 7
                        tako = xx + d + 5
                        naga = 0
                        naga2 = 0
                        naga3 = 0
                        x = 0
                        w = 0
                        For l As Integer = 0 To s1.Length - 1
                            If s1.Substring(l, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, tako, yy - 12)
                                naga2 = tako + 15 + 5
                                tako += 15 + 2
                                naga = 6
                                x = 2
                            ElseIf s1.Substring(l, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, tako, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, tako, yy - 4)
                                tako += 14
                            ElseIf s1.Substring(l, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, tako + 4, yy - 12)
                                tako += 10
                            ElseIf s1.Substring(l, 1) >= "a" And s1.Substring(l, 1) <= "z" Then
                                g3.DrawString(s1.Substring(l, 1), fonttype3, Brushes.Black, tako, yy - 12 - 5 + 2)
                                tako += 14
                            Else
                                g3.DrawString(s1.Substring(l, 1), fonttype1, Brushes.Black, tako, yy - 12)
                                tako += 14
                            End If
                            If naga = 6 Then
                                If s1.Substring(l, 1) = "+" Or s1.Substring(l, 1) = "-" Then
                                    w = tako + 5 - 14
                                End If
                            End If
                        Next
                        If naga = 6 Then
                            naga3 = tako + 5
                            If naga3 > w And w > 0 Then
                                g3.DrawLine(pen1b, naga2, yy - 11, w, yy - 11)
                            Else
                                g3.DrawLine(pen1b, naga2, yy - 11, naga3, yy - 11)
                            End If
                        End If
                        For l As Integer = 0 To s2.Length - 1
                            If s2.Substring(l, 1) >= "a" And s2.Substring(l, 1) <= "z" Then
                                g3.DrawString(s2.Substring(l, 1), fonttype3, Brushes.Black, xx + d + 5 + ana + x + 15 * l, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(s2.Substring(l, 1), fonttype1, Brushes.Black, xx + d + 5 + ana + x + 15 * l, 23 + yy - 12)
                            End If
                        Next
                        tate = s1.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + d + 5, 25 + yy - 12, xx + d + tate + 7 + naga, 25 + yy - 12)
                        d += tate + 7 + 5 + naga - 5
                        i += s1.ToString.Length + 1
                    End If
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + d, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    d += 14
                    i += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        d += 12
                    Else
                        d += 28
                    End If
                    i += 2
                End If
            End If
            ' The wrap limits are the same as in gyou2: i against su * 2 and d against 27 * su.
            If i >= su * 2 Or d > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + d, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                k = d
                i = 0
                yy = yy + y
                d = 0
            End If
            st = st.Remove(0, 1)
        Next
        ' Only the local scratch pair is disposed; g3 and the form's img3 stay in use.
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Measures a line the way gyou2 would draw it and returns the x offset of the last "=",
    ''' relative to the start of its own line, or 0 when there is none. It repeats gyou2's d and i
    ''' arithmetic without drawing, so a width rule changed in gyou2 must change here too or the
    ''' alignment drifts. The result depends only on st and su; xx and yy move nothing it returns.
    ''' </summary>
    Function GyouIti(xx As Integer, yy As Integer, st As String, su As Integer) As Integer
        Dim i, k, d, x, y, z, s, w, tako, ana, tate, naga, naga2, naga3, ruto1, ruto2 As Integer
        Dim s1, s2, s3, s4, s5, s6, s7 As String
        Dim img3 As New Bitmap(50, 100) '表示用
        Dim g3 As Graphics = Graphics.FromImage(img3)
        Dim aru As Boolean = False
        Dim ika As Integer
        y = 40
        yy = 12 + yy
        d = 0
        i = 0
        For nn As Integer = 1 To st.Length
            ' Þ and Ý only toggle aru, which changes no width.
            If Strings.Left(st, 1) = "Þ" Then
                aru = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                aru = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, nn) < "{" Then
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    d += 22
                Else
                    d += 15
                End If
                i += 1
            ElseIf Strings.Left(st, 1) = "=" Then
                ' ika takes d before the "=" is counted, so it is the x where the "=" starts.
                ika = d
                d += 14
                i += 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                s = st.IndexOf("$")
                s1 = Strings.Left(st, s)
                s2 = ""
                For h As Integer = 1 To s1.Length + 2
                    s2 += " "
                Next
                st = st.Remove(0, s) + s2
                d += s1.Length * 32
                i += s1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' The bracket branches draw only into the local scratch bitmap, which is disposed
                ' at the end. Only their advances of 11 or 12 px reach the result.
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                d += 11
                i += 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                d += 14 - 5 + 3
                i += 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                d += 11
                i += 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                d += 14 - 5 + 3
                i += 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                s = st.IndexOf("&")
                s1 = Strings.Left(st, s)
                s2 = ""
                For h As Integer = 1 To s1.Length + 2
                    s2 += " "
                Next
                st = st.Remove(0, s) + s2
                ' This matches gyou2's root run: 19 px for the sign plus the per-character widths
                ' below. The overbar adds no width.
                d += 19
                i += 1

                s3 = s1
                For z = 1 To s1.Length
                    ' Both choices add 18 px, as in gyou2.
                    If Strings.Left(s3, 1) >= "a" And Strings.Left(s3, nn) < "{" Then
                        If Strings.Left(s3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            d += 18
                        Else
                            d += 18
                        End If
                        i += 1
                    ElseIf Strings.Left(s3, 1) = "^" Then
                        d += 10
                        i += 1
                    ElseIf Strings.Left(s3, 1) >= "'" And Strings.Left(s3, 1) < ":" Then
                        d += 15
                        i += 1
                    Else
                        d += 23
                        i += 1
                    End If
                    s3 = s3.Remove(0, 1)
                Next
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                s = st.IndexOf("@")
                s1 = Strings.Left(st, s)
                s2 = ""
                For h As Integer = 1 To s1.Length + 2
                    s2 += " "
                Next
                st = st.Remove(0, s) + s2
                d += s1.Length * 16
                i += s1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                s = st.IndexOf("¢")
                s1 = Strings.Left(st, s)
                s2 = ""
                For h As Integer = 1 To s1.Length + 2
                    s2 += " "
                Next
                st = st.Remove(0, s) + s2
                If s1.Length = 2 Then
                Else
                End If
                d += s1.Length * 16
                i += s1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                d += 17
                i += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                d += 12
                i += 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' Fraction widths come from the same s1/s2 split and the same formulas as in
                ' gyou2; only the d and i changes reach the result.
                st = st.Remove(0, 1) + "  "
                s = st.IndexOf("/")
                s1 = Strings.Left(st, s)
                st = st.Remove(0, s + 1) + "                   　  "
                s = st.IndexOf("#")
                s2 = Strings.Left(st, s)
                st = st.Remove(0, s) + "                    　 "
                d += 2
                ' A 0 numerator takes 15 px, and a 1 denominator leaves the numerator at 15 px per
                ' character, as in gyou2.
                If s1 = "0" Then
                    d += 15
                    i += 1
                ElseIf s2 = "1" Then
                    d += s1.Length * 15
                    i += s1.ToString.Length
                Else
                    If s1.ToString.Length < s2.ToString.Length Then
                        ana = (s2.ToString.Length - s1.ToString.Length) * 7
                        tako = xx + d + 5
                        naga = 0
                        naga2 = 0
                        naga3 = 0
                        x = 0
                        w = 0
                        For l As Integer = 0 To s1.Length - 1
                            If s1.Substring(l, 1) = "√" Then
                                naga2 = tako + 15 + 5
                                tako += 15 + 2
                                naga = 6
                                x = 2
                                ruto1 = tako
                                ruto2 = s1.Length - s1.IndexOf("√")
                            ElseIf s1.Substring(l, 1) = "Æ" Then
                                tako += 14
                            ElseIf s1.Substring(l, 1) = "^" Then
                                tako += 10
                            ElseIf s1.Substring(l, 1) >= "a" And s1.Substring(l, 1) <= "z" Then
                                tako += 14
                            Else
                                tako += 14
                            End If
                            If naga = 6 Then
                                If s1.Substring(l, 1) = "+" Or s1.Substring(l, 1) = "-" Then
                                    w = tako + 5 - 14
                                End If
                            End If
                        Next
                        If s1.IndexOf("√") > 0 Then

                        End If
                        For k = 0 To s2.Length - 1
                            If s2.Substring(k, 1) >= "a" And s2.Substring(k, 1) <= "z" Then

                            ElseIf s2.Substring(k, 1) = "^" Then

                            ElseIf s2.Substring(k, 1) = "ß" Then
                                aru = True
                            ElseIf s2.Substring(k, 1) = "á" Then
                                aru = True
                            Else
                                If aru = False Then

                                Else

                                End If
                            End If
                        Next
                        ' 13 px per denominator character plus 17 in total, so a two-character
                        ' denominator takes 43 px.
                        tate = s2.ToString.Length * 13 + 5

                        d += tate + 7 + 5
                        i += s2.ToString.Length + 1
                    Else
                        ana = (s1.ToString.Length - s2.ToString.Length) * 7
                        tako = xx + d + 5
                        naga = 0
                        naga2 = 0
                        naga3 = 0
                        x = 0
                        w = 0
                        For l As Integer = 0 To s1.Length - 1
                            If s1.Substring(l, 1) = "√" Then
                                naga2 = tako + 15 + 5
                                tako += 15 + 2
                                naga = 6
                                x = 2
                            ElseIf s1.Substring(l, 1) = "Æ" Then
                                tako += 14
                            ElseIf s1.Substring(l, 1) = "^" Then
                                tako += 10
                            ElseIf s1.Substring(l, 1) >= "a" And s1.Substring(l, 1) <= "z" Then
                                tako += 14
                            Else
                                tako += 14
                            End If

                            If naga = 6 Then
                                If s1.Substring(l, 1) = "+" Or s1.Substring(l, 1) = "-" Then
                                    w = tako + 5 - 14
                                End If
                            End If
                        Next
                        If naga = 6 Then
                            naga3 = tako + 5
                            If naga3 > w And w > 0 Then

                            Else

                            End If
                        End If
                        For l As Integer = 0 To s2.Length - 1
                            If s2.Substring(l, 1) >= "a" And s2.Substring(l, 1) <= "z" Then

                            ElseIf s2.Substring(l, 1) = "^" Then

                            ElseIf s2.Substring(l, 1) = "ß" Then
                                aru = True
                            ElseIf s2.Substring(l, 1) = "á" Then
                                aru = True
                            Else
                                If aru = False Then

                                Else

                                End If
                            End If
                        Next
                        ' 14 px per numerator character plus 12 and naga: 40 px for "12/5", and 46
                        ' for "√2/5", whose root adds naga = 6.
                        tate = s1.ToString.Length * 14 + 5

                        d += tate + 7 + 5 + naga - 5
                        i += s1.ToString.Length + 1
                    End If
                End If
            Else

                ' The half-width and full-width widths are the same as in gyou2's plain branch.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    d += 14
                    i += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        d += 12
                    Else
                        d += 28
                    End If
                    i += 2
                End If
            End If
            ' The wrap test must match gyou2's, because a wrap resets d and so changes the offset
            ' of any later "=".
            If i >= su * 2 Or d > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                k = d
                i = 0
                yy = yy + y
                d = 0
            End If
            st = st.Remove(0, 1)
        Next
        g3.Dispose()
        img3.Dispose()
        ' Example: "2x+3=7" advances 14 for 2, 15 for x, 14 for + and 14 for 3, so the "=" starts
        ' at 57.
        Return ika
    End Function
    ''' <summary>
    ''' Draws the whole sheet once when the form opens. It picks the font set, copies Form91's data,
    ''' writes the titles and the optional name box on both halves, runs the block that matches
    ''' moniti(1), and shows img. Each block places six items in two columns: odd c at x 0, y 125c +
    ''' 25 and even c at x 650, y 125c - 100. Items 1 and 2 share the row at y 150, 3 and 4 the row
    ''' at 400, and 5 and 6 the row at 650; the answer half adds 1040.
    ''' </summary>
    Private Sub Form93_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim xx, yy, su As Integer
        Dim st As String
        ' Form91.RadioButton1 selects the bold set for plain text, small digits, letters and
        ' titles; otherwise the regular set is used. This must run before any drawing below.
        If Form91.RadioButton1.Checked = True Then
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
        Dim a, b As Integer
        Dim s1, s2, s3, s4, s5, s6, s7, s8, s9, s10, s11, s12, s13, s14, s15, s16, s17 As String
        Dim tako, naga, naga2 As Integer
        Dim l, k, d, x, y, z, s, w, tate, ana, naka As Integer

        ' Copies indexes 0 to 100 of Form91's four arrays into this form's arrays; the layouts
        ' below read only these copies.
        For i As Integer = 0 To 100
            mondai(i) = Form91.mondai(i)
            moniti(i) = Form91.moniti(i)
            monstkota(i) = Form91.monstkota(i)
            monkotas(i) = Form91.monkotas(i)
        Next

        ' Layout codes 2 and 22 are drawn by layout 1's block.
        If moniti(1) = 2 Or moniti(1) = 22 Then
            moniti(1) = 1
        End If

        ' Clears the sheet to white, since a new bitmap starts transparent.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' The title is "小テスト" plus TextBox1's text at x 190, or TextBox2's text alone at x 100.
        If Form91.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & (Form91.TextBox1.Text), fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form91.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds the grade, class, number and name line inside a 550×60 box at the top
        ' right.
        If Form91.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' a is the vertical offset of the answer half, and b is the x indent of layout 1's answer
        ' lines.
        a = 1040
        b = 70
        If Form91.RadioButton40.Checked = True Then
            ' The answer half repeats the title with 解答 appended, and the name box when
            ' RadioButton3 is checked.
            g.DrawString("小テスト" & (Form91.TextBox1.Text) & "解答", fonttype4, Brushes.Black, 190, 10 + a)
        Else
            g.DrawString(Form91.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + a)
        End If
        If Form91.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + a)
            g.DrawRectangle(pen1b, 740, 30 + a, 550, 60)
        End If

        ' Layout 1, question half: mondai(0) is drawn as a heading wrapped at 20, then each item
        ' as its number and mondai(c), wrapped at 30.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For c = 1 To 6
                If c Mod 2 = 0 Then
                    ' StrConv with VbStrConv.Wide makes the number full-width, so item 2 is
                    ' labelled "(２)" followed by two spaces.
                    gyou2(650, 125 * c - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(c), 30)
                Else
                    gyou2(0, 125 * c + 125 - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(c), 30)
                End If
            Next
        End If
        ' Layout 1, answer half: the same items wrapped at 35. Under each come up to three lines
        ' from monstkota(c), monstkota(c + 10) and monstkota(c + 20), each prefixed with "=" at x
        ' + 70 and spaced 50 px apart from 50 px below the item. The rows are fixed, so an empty
        ' string leaves its row blank.
        If moniti(1) = 1 Then
            gyou2(0, 90 + a, mondai(0), 20)
            For c = 1 To 6
                If c Mod 2 = 0 Then
                    gyou2(650, 125 * c + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(c), 35)
                    If monstkota(c) <> "" Then
                        gyou2(b + 650, 125 * c + a - 100 + 50, "=" & monstkota(c), 35)
                    End If
                    If monstkota(c + 10) <> "" Then
                        gyou2(b + 650, 125 * c + a + 50 - 100 + 50, "=" & monstkota(c + 10), 35)
                    End If
                    If monstkota(c + 20) <> "" Then
                        gyou2(b + 650, 125 * c + a + 100 - 100 + 50, "=" & monstkota(c + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * c + 125 + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(c), 35)
                    If monstkota(c) <> "" Then
                        gyou2(b, 125 * c + 125 + a - 100 + 50, "=" & monstkota(c), 35)
                    End If
                    If monstkota(c + 10) <> "" Then
                        gyou2(b, 125 * c + 125 + a + 50 - 100 + 50, "=" & monstkota(c + 10), 35)
                    End If
                    If monstkota(c + 20) <> "" Then
                        gyou2(b, 125 * c + 125 + a + 100 - 100 + 50, "=" & monstkota(c + 20), 35)
                    End If
                End If
            Next
        End If
        a = 0
        ' k lengthens layout 4's fraction line by 30 px when moniti(10) is 3.
        If moniti(10) = 3 Then
            k = 30
        Else
            k = 0
        End If
        ' Layout 4: mondai(c) must hold two backslashes. The text before the first is s1, the text
        ' between them s2, and the text after the second s3. With fewer than two, IndexOf gives -1
        ' and Substring throws ArgumentOutOfRangeException.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For c = 1 To 6
                s1 = ""
                s2 = ""
                s3 = ""
                s4 = mondai(c)
                l = s4.IndexOf("\")
                s1 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s2 = s4.Substring(0, l)
                s3 = s4.Substring(l + 1)
                If c Mod 2 = 0 Then
                    gyou2(650, 125 * c + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gyou2(750, 125 * c + a - 100 + 30, s2, 15)
                    gyou2(790, 125 * c + a - 100, s1, 15)
                    gyou2(790, 125 * c + a - 100 + 30, s3, 15)
                    g.DrawLine(pen1b, 750, 125 * c + a - 100 + 72, 930 + k, 125 * c + a - 100 + 72)
                Else
                    gyou2(0, 125 * c + 125 + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100, 125 * c + 125 - 100 + a + 30, s2, 15)
                    gyou2(140, 125 * c + 125 - 100 + a, s1, 15)
                    gyou2(140, 125 * c + 125 - 100 + a + 30, s3, 15)
                    g.DrawLine(pen1b, 100, 125 * c + 125 - 100 + 72, 280 + k, 125 * c + 125 - 100 + 72)
                End If
            Next
        End If
        ' Layout 4, answer half: the same pieces plus monkotas(c), drawn at the s1 column with its
        ' top at the line's height.
        b = 0
        a = 1040
        If moniti(1) = 4 Then
            gyou2(0, 90 + a, mondai(0), 20)
            For c = 1 To 6
                s1 = ""
                s2 = ""
                s3 = ""
                s4 = mondai(c)
                l = s4.IndexOf("\")
                s1 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s2 = s4.Substring(0, l)
                s3 = s4.Substring(l + 1)
                If c Mod 2 = 0 Then
                    gyou2(650 + b, 125 * c + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gyou2(650 + b + 100, 125 * c + a - 100 + 30, s2, 15)
                    gyou2(650 + b + 100 + 40, 125 * c + a - 100, s1, 15)
                    gyou2(650 + b + 100 + 40, 125 * c + a - 100 + 30, s3, 15)
                    g.DrawLine(pen1b, 650 + b + 100, 125 * c + a - 100 + 72, 650 + b + 100 + 180 + k, 125 * c + a - 100 + 72)
                    gyou2(650 + b + 100 + 40, 125 * c + a - 100 + 60, monkotas(c), 15)
                Else
                    gyou2(0 + b, 125 * c + 125 + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100 + b, 125 * c + 125 - 100 + a + 30, s2, 15)
                    gyou2(100 + b + 40, 125 * c + 125 - 100 + a, s1, 15)
                    gyou2(100 + b + 40, 125 * c + 125 - 100 + a + 30, s3, 15)
                    g.DrawLine(pen1b, 100 + b, 125 * c + a + 125 - 100 + 72, 100 + b + 180 + k, 125 * c + a + 125 - 100 + 72)
                    gyou2(100 + b + 40, 125 * c + a + 125 - 100 + 60, monkotas(c), 15)
                End If
            Next
        End If
        x = 0
        y = 20
        a = 0
        ' Layout 3, question half: the same as layout 1's, with no answer lines.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For c = 1 To 6
                If c Mod 2 = 0 Then
                    gyou2(650, 125 * c + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(c), 30)
                Else
                    gyou2(0, 125 * c + 125 + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(c), 30)
                End If
            Next
        End If
        ' b sets where layout 3's answer lines start: 300 by default, or 350 or 420 when moniti(2)
        ' is 2 or 3. b is not reset after this, so moniti(2) = 2 or 3 also moves layouts 5 to 9
        ' right by 350 or 420 px.
        a = 1040
        If moniti(1) = 3 Then
            b = 300
        End If
        If moniti(2) = 2 Then
            b = 350
        End If
        If moniti(2) = 3 Then
            b = 420
        End If
        ' Layout 3, answer half: monstkota(c) is drawn level with the item, and monstkota(c + 10)
        ' and monstkota(c + 20) go 50 and 100 px lower, shifted by x - y so their "=" lines up
        ' under the first one's. Example: "2x+3=7" gives x = 57 and "2x=4" gives y = 29, so the
        ' second line starts 28 px further right.
        If moniti(1) = 3 Then
            gyou2(0, 90 + a, mondai(0), 20)
            For c = 1 To 6
                If c Mod 2 = 0 Then
                    gyou2(650, 125 * c + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(c), 35)
                    If monstkota(c) <> "" Then
                        gyou2(b + 650, 125 * c + a - 100, monstkota(c), 35)
                        ' x keeps its earlier value when monstkota(c) is empty, so the later
                        ' shifts then use an earlier item's offset, or 0 before any.
                        x = GyouIti(b + 650, 125 * c + a - 100, monstkota(c), 35)
                    End If
                    If monstkota(c + 10) <> "" Then
                        y = GyouIti(b + 650, 125 * c + a - 100, monstkota(c + 10), 35)
                        gyou2(b + 650 + x - y, 125 * c + a - 100 + 50, monstkota(c + 10).ToString(), 35)
                    End If
                    If monstkota(c + 20) <> "" Then
                        y = GyouIti(b + 650, 125 * c + a - 100, monstkota(c + 20), 35)
                        gyou2(b + 650 + x - y, 125 * c + a - 100 + 100, monstkota(c + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * c + 125 + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(c), 35)
                    If monstkota(c) <> "" Then
                        gyou2(b, 125 * c + 125 + a - 100, monstkota(c), 35)
                        x = GyouIti(b, 125 * c + 125 + a - 100, monstkota(c), 35)
                    End If
                    If monstkota(c + 10) <> "" Then
                        y = GyouIti(b, 125 * c + 125 + a - 100, monstkota(c + 10), 35)
                        gyou2(b + x - y, 125 * c + 125 + a - 100 + 50, monstkota(c + 10), 35)
                    End If
                    If monstkota(c + 20) <> "" Then
                        y = GyouIti(b, 125 * c + 125 + a - 100, monstkota(c + 20), 35)
                        gyou2(b + x - y, 125 * c + 125 + a - 100 + 100, monstkota(c + 20), 35)
                    End If
                End If
            Next
        End If
        a = 0
        ' Layout 5: each mondai(c) is split at its first backslash into two lines, drawn 55 px
        ' apart to the right of a 150-px brace from gkakko. Without a backslash, Substring(0, -1)
        ' throws.
        If moniti(1) = 5 Then
            gyou2(0, 90 + a, mondai(0), 25)
            For c = 1 To 6
                s4 = mondai(c)
                l = s4.IndexOf("\")
                s1 = s4.Substring(0, l)
                s3 = s4.Substring(l + 1)
                If c Mod 2 = 0 Then
                    gyou2(650, 125 * c + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gkakko(720, 125 * c + a + 10 - 100, 150)
                    gyou2(86 + b + 650, 125 * c + a - 100, s1, 20)
                    gyou2(86 + b + 650, 125 * c + a - 100 + 55, s3, 20)
                Else
                    gyou2(0, 125 * c + 125 + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gkakko(70, 125 * c + 125 + a - 100 + 10, 150)
                    gyou2(86 + b, 125 * c + 125 + a - 100, s1, 20)
                    gyou2(86 + b, 125 * c + 125 + a - 100 + 55, s3, 20)
                End If
            Next
            ' Layout 5, answer half: monkotas(c) needs one backslash and is drawn as its two parts
            ' joined by a comma. monstkota(c) needs four backslashes and yields s7, s8, s2, s9 and
            ' s10, in that order.
            a = 1040
            gyou2(0, 90 + a, mondai(0), 25)
            For c = 1 To 6
                s4 = mondai(c)
                l = s4.IndexOf("\")
                s1 = s4.Substring(0, l)
                s3 = s4.Substring(l + 1)
                s4 = monkotas(c)
                l = s4.IndexOf("\")
                s5 = s4.Substring(0, l)
                s6 = s4.Substring(l + 1)

                s4 = monstkota(c)
                l = s4.IndexOf("\")
                s7 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s8 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s2 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s9 = s4.Substring(0, l)
                s10 = s4.Substring(l + 1)
                If c Mod 2 = 0 Then
                    If c = 10 Then
                        gyou2(650, 125 * c + a - 100, "(10)", 35)
                    Else
                        gyou2(650, 125 * c + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    End If
                    gkakko(720, 125 * c + a - 100 + 10, 150)
                    gyou2(86 + b + 650, 125 * c + a - 100, s1, 20)
                    gyou2(86 + b + 650, 125 * c + a - 100 + 55, s3, 20)
                    ' Rows of working from x + 220: s7 on the item row, s2 30 px lower with s8 20
                    ' px to its left on the same row, s9 at 60, and a 200-px line at 70. Below
                    ' come s10 at 90, monstkota(c + 10) at 120 and monstkota(c + 20) at 150, and
                    ' the comma pair at row 210.
                    gyou2(86 + b + 650 + 400, 125 * c + a - 100 + 210, s5 & "," & s6, 20)
                    gyou2(86 + b + 650 + 220, 125 * c + a - 100, s7, 20)
                    gyou2(86 + b + 650 + 220, 125 * c + a - 100 + 30, s2, 20)
                    gyou2(86 + b + 650 + 200, 125 * c + a - 100 + 30, s8, 20)
                    gyou2(86 + b + 650 + 220, 125 * c + a - 100 + 60, s9, 20)

                    ' s9 is trimmed before the comparison but s10 is not, so s10 is hidden only
                    ' when it equals s9 without s9's outer spaces.
                    If s9.Trim <> s10 Then
                        gyou2(86 + b + 650 + 250 + 70, 125 * c + a - 100 + 90, s10, 20)
                    End If
                    gyou2(86 + b + 650 + 250, 125 * c + a - 100 + 120, monstkota(c + 10), 20)
                    gyou2(86 + b + 650 + 250 + 70, 125 * c + a - 100 + 150, monstkota(c + 20), 20)
                    g.DrawLine(pen1b, 86 + b + 650 + 200, 125 * c + a - 100 + 70, 86 + b + 650 + 400, 125 * c + a - 100 + 70)
                Else
                    gyou2(0, 125 * c + 125 + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gkakko(70, 125 * c + 125 + a - 100 + 10, 150)
                    gyou2(86 + b, 125 * c + 125 + a - 100, s1, 20)
                    gyou2(86 + b, 125 * c + 125 + a - 100 + 55, s3, 20)
                    gyou2(86 + b + 400, 125 * c + 125 + a - 100 + 210, s5 & "," & s6, 20)
                    gyou2(86 + b + 220, 125 * c + 125 + a - 100, s7, 20)
                    gyou2(86 + b + 220, 125 * c + 125 + a - 100 + 30, s2, 20)
                    gyou2(86 + b + 200, 125 * c + 125 + a - 100 + 30, s8, 20)
                    gyou2(86 + b + 220, 125 * c + 125 + a - 100 + 60, s9, 20)

                    If s9.Trim <> s10 Then
                        gyou2(86 + b + 250 + 70, 125 * c + 125 + a - 100 + 90, s10, 20)
                    End If
                    gyou2(86 + b + 250, 125 * c + 125 + a - 100 + 120, monstkota(c + 10), 20)
                    gyou2(86 + b + 250 + 70, 125 * c + 125 + a - 100 + 150, monstkota(c + 20), 20)
                    g.DrawLine(pen1b, 86 + b + 200, 125 * c + 125 + a - 100 + 70, 86 + b + 400, 125 * c + 125 + a - 100 + 70)
                End If
            Next
        End If
        ' Layout 6: the question half is drawn like layout 5's. The answer half splits
        ' monstkota(c) into three fields, which needs two backslashes, and adds monstkota(c + 10)
        ' at row 90.
        If moniti(1) = 6 Then
            gyou2(0, 90 + a, mondai(0), 25)
            For c = 1 To 6
                s4 = mondai(c)
                l = s4.IndexOf("\")
                s1 = s4.Substring(0, l)
                s3 = s4.Substring(l + 1)
                If c Mod 2 = 0 Then
                    If c = 10 Then
                        gyou2(650, 125 * c + a - 100, "(10)", 35)
                    Else
                        gyou2(650, 125 * c + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    End If
                    gkakko(720, 125 * c + a - 100 + 10, 150)
                    gyou2(86 + b + 650, 125 * c + a - 100, s1, 20)
                    gyou2(86 + b + 650, 125 * c + a - 100 + 55, s3, 20)
                Else
                    gyou2(0, 125 * c + 125 + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gkakko(70, 125 * c + 125 + a - 100 + 10, 150)
                    gyou2(86 + b, 125 * c + 125 + a - 100, s1, 20)
                    gyou2(86 + b, 125 * c + 125 + a - 100 + 55, s3, 20)
                End If
            Next
            a = 1040
            gyou2(0, 90 + a, mondai(0), 25)
            For c = 1 To 6
                s4 = mondai(c)
                l = s4.IndexOf("\")
                s1 = s4.Substring(0, l)
                s3 = s4.Substring(l + 1)
                s4 = monkotas(c)
                l = s4.IndexOf("\")
                s5 = s4.Substring(0, l)
                s6 = s4.Substring(l + 1)
                s4 = monstkota(c)
                l = s4.IndexOf("\")
                s7 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s2 = s4.Substring(0, l)
                s8 = s4.Substring(l + 1)
                If c Mod 2 = 0 Then
                    If c = 10 Then
                        gyou2(650, 125 * c + a - 100, "(10)", 35)
                    Else
                        gyou2(650, 125 * c + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    End If
                    gkakko(720, 125 * c + a - 100 + 10, 150)
                    gyou2(86 + b + 650, 125 * c + a - 100, s1, 20)
                    gyou2(86 + b + 650, 125 * c + a - 100 + 55, s3, 20)
                    ' The monkotas pair sits at row 130 in this layout, not at 210.
                    gyou2(86 + b + 650 + 400, 125 * c + a - 100 + 130, s5 & "," & s6, 20)
                    gyou2(86 + b + 650 + 220, 125 * c + a - 100, s7, 20)
                    ' Layout 6 uses three fields of monstkota(c): s7, s2 and s8. s2 and s8 are
                    ' shifted by y - x so their '=' lines up with the one in s7. GyouIti measures
                    ' with the limit of 20 that gyou2 draws with.
                    y = GyouIti(86 + b + 650 + 220, 125 * c + a - 100, s7, 20)
                    x = GyouIti(86 + b + 650 + 220, 125 * c + a - 100, s2, 20)
                    gyou2(86 + b + 650 + 220 + y - x, 125 * c + a - 100 + 30, s2, 20)

                    x = GyouIti(86 + b + 650 + 220, 125 * c + a - 100 + 60, s8, 20)

                    gyou2(86 + b + 650 + 220 + y - x, 125 * c + a - 100 + 60, s8, 20)

                    gyou2(86 + b + 650 + 220, 125 * c + a - 100 + 90, monstkota(c + 10), 20)
                Else
                    gyou2(0, 125 * c + 125 + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gkakko(70, 125 * c + 125 + a - 100 + 10, 150)
                    gyou2(86 + b, 125 * c + 125 + a - 100, s1, 20)
                    gyou2(86 + b, 125 * c + 125 + a - 100 + 55, s3, 20)
                    gyou2(86 + b + 400, 125 * c + 125 + a - 100 + 130, s5 & "," & s6, 20)
                    gyou2(86 + b + 220, 125 * c + 125 + a - 100, s7, 20)
                    ' The yy passed to GyouIti differs from where s7 is drawn, but GyouIti's
                    ' result depends only on the string and the limit, so the offsets still match.
                    y = GyouIti(86 + b + 220, 125 * c + a - 100, s7, 20)
                    x = GyouIti(86 + b + 220, 125 * c + a - 100 + 125 + 30, s2, 20)
                    gyou2(86 + b + 220 + y - x, 125 * c + 125 + a - 100 + 30, s2, 20)

                    x = GyouIti(86 + b + 220, 125 * c + a - 100 + 125 + 60, s8, 20)

                    gyou2(86 + b + 220 + y - x, 125 * c + 125 + a - 100 + 60, s8, 20)

                    gyou2(86 + b + 220, 125 * c + 125 + a - 100 + 90, monstkota(c + 10), 20)
                End If
            Next
        End If

        ' Layout 7: each item gets two blocks of working. monstkota(c) and monstkota(c + 10) each
        ' need four backslashes and give five fields. monstkota(c + 20) is optional; when present,
        ' it needs one backslash and gives two lines drawn under the question at rows 130 and 160.
        If moniti(1) = 7 Then
            gyou2(0, 90 + a, mondai(0), 25)
            For c = 1 To 6
                s4 = mondai(c)
                l = s4.IndexOf("\")
                s1 = s4.Substring(0, l)
                s3 = s4.Substring(l + 1)
                If c Mod 2 = 0 Then
                    If c = 10 Then
                        gyou2(650, 125 * c + a - 100, "(10)", 35)
                    Else
                        gyou2(650, 125 * c + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    End If
                    gkakko(720, 125 * c + a - 100 + 10, 150)
                    gyou2(86 + b + 650, 125 * c + a - 100, s1, 20)
                    gyou2(86 + b + 650, 125 * c + a - 100 + 55, s3, 20)
                Else
                    gyou2(0, 125 * c + 125 + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gkakko(70, 125 * c + 125 + a - 100 + 10, 150)
                    gyou2(86 + b, 125 * c + 125 + a - 100, s1, 20)
                    gyou2(86 + b, 125 * c + 125 + a - 100 + 55, s3, 20)
                End If
            Next
            a = 1040
            gyou2(0, 90 + a, mondai(0), 25)
            For c = 1 To 6
                s4 = mondai(c)
                l = s4.IndexOf("\")
                s1 = s4.Substring(0, l)
                s3 = s4.Substring(l + 1)

                s4 = monkotas(c)
                l = s4.IndexOf("\")
                s5 = s4.Substring(0, l)
                s6 = s4.Substring(l + 1)

                s4 = monstkota(c)
                l = s4.IndexOf("\")
                s7 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s2 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s8 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s9 = s4.Substring(0, l)
                s10 = s4.Substring(l + 1)

                s4 = monstkota(c + 10)
                l = s4.IndexOf("\")
                s11 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s12 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s13 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s14 = s4.Substring(0, l)
                s15 = s4.Substring(l + 1)

                ' An empty monstkota(c + 20) gives two empty strings, and gyou2 draws nothing for
                ' them because its loop runs zero times.
                If monstkota(c + 20) <> "" Then
                    s4 = monstkota(c + 20)
                    l = s4.IndexOf("\")
                    s16 = s4.Substring(0, l)
                    s17 = s4.Substring(l + 1)
                Else
                    s16 = ""
                    s17 = ""
                End If

                If c Mod 2 = 0 Then
                    gyou2(650, 125 * c + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gkakko(720, 125 * c + a - 100 + 10, 150)
                    gyou2(86 + b + 650, 125 * c + a - 100, s1, 20)
                    gyou2(86 + b + 650, 125 * c + a - 100 + 55, s3, 20)
                    gyou2(86 + b + 650 + 350, 125 * c + a - 100 + 200, s5 & "," & s6, 20)
                    gyou2(86 + b + 650 + 220, 125 * c + a - 100, s7, 20)
                    gyou2(86 + b + 650 + 220, 125 * c + a - 100 + 30, s2, 20)
                    gyou2(86 + b + 650 + 200, 125 * c + a - 100 + 30, s8, 20)
                    gyou2(86 + b + 650 + 220, 125 * c + a - 100 + 60, s9, 20)

                    ' s10 goes 250 px right of the block and 20 px above s9's row, just past the
                    ' right end of the 250-px line drawn at row 70.
                    gyou2(86 + b + 650 + 220 + 250, 125 * c + a - 100 + 60 - 20, s10, 20)
                    g.DrawLine(pen1b, 86 + b + 650 + 200, 125 * c + a - 100 + 70, 86 + b + 650 + 450, 125 * c + a - 100 + 70)


                    ' The second block repeats the first 100 px lower, with s11 to s15 taken from
                    ' monstkota(c + 10).
                    gyou2(86 + b + 650 + 220, 125 * c + a - 100 + 100, s11, 20)
                    gyou2(86 + b + 650 + 220, 125 * c + a - 100 + 130, s12, 20)
                    gyou2(86 + b + 650 + 200, 125 * c + a - 100 + 130, s13, 20)
                    gyou2(86 + b + 650 + 220, 125 * c + a - 100 + 160, s14, 20)

                    gyou2(86 + b + 650 + 220 + 250, 125 * c + a - 100 + 160 - 20, s15, 20)
                    g.DrawLine(pen1b, 86 + b + 650 + 200, 125 * c + a - 100 + 170, 86 + b + 650 + 450, 125 * c + a - 100 + 170)

                    gyou2(86 + b + 650, 125 * c + a - 100 + 130, s16, 20)
                    gyou2(86 + b + 650, 125 * c + a - 100 + 160, s17, 20)
                Else
                    gyou2(0, 125 * c + 125 + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gkakko(70, 125 * c + 125 + a - 100 + 10, 150)
                    gyou2(86 + b, 125 * c + 125 + a - 100, s1, 20)
                    gyou2(86 + b, 125 * c + 125 + a - 100 + 55, s3, 20)
                    gyou2(86 + b + 350, 125 * c + 125 + a - 100 + 200, s5 & "," & s6, 20)

                    gyou2(86 + b + 220, 125 * c + 125 + a - 100, s7, 20)
                    gyou2(86 + b + 220, 125 * c + 125 + a - 100 + 30, s2, 20)
                    gyou2(86 + b + 200, 125 * c + 125 + a - 100 + 30, s8, 20)
                    gyou2(86 + b + 220, 125 * c + 125 + a - 100 + 60, s9, 20)

                    gyou2(86 + b + 220 + 250, 125 * c + 125 + a - 100 + 60 - 20, s10, 20)
                    g.DrawLine(pen1b, 86 + b + 200, 125 * c + 125 + a - 100 + 70, 86 + b + 450, 125 * c + 125 + a - 100 + 70)


                    gyou2(86 + b + 220, 125 * c + 125 + a - 100 + 100, s11, 20)
                    gyou2(86 + b + 220, 125 * c + 125 + a - 100 + 130, s12, 20)
                    gyou2(86 + b + 200, 125 * c + 125 + a - 100 + 130, s13, 20)
                    gyou2(86 + b + 220, 125 * c + 125 + a - 100 + 160, s14, 20)

                    gyou2(86 + b + 220 + 250, 125 * c + 125 + a - 100 + 160 - 20, s15, 20)
                    g.DrawLine(pen1b, 86 + b + 200, 125 * c + 125 + a - 100 + 170, 86 + b + 450, 125 * c + 125 + a - 100 + 170)


                    gyou2(86 + b, 125 * c + 125 + a - 100 + 130, s16, 20)
                    gyou2(86 + b, 125 * c + 125 + a - 100 + 160, s17, 20)
                End If
            Next
        End If


        ' Layout 8: parsed like layout 7, so monstkota(c) and monstkota(c + 10) still need four
        ' backslashes each. The working blocks sit 100 px further right, from x + 300, and s10 and
        ' s15 are not drawn.
        If moniti(1) = 8 Then
            gyou2(0, 90 + a, mondai(0), 25)
            For c = 1 To 6
                s4 = mondai(c)
                l = s4.IndexOf("\")
                s1 = s4.Substring(0, l)
                s3 = s4.Substring(l + 1)
                If c Mod 2 = 0 Then
                    If c = 10 Then
                        gyou2(650, 125 * c + a - 100, "(10)", 35)
                    Else
                        gyou2(650, 125 * c + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    End If
                    gkakko(720, 125 * c + a - 100 + 10, 150)
                    gyou2(86 + b + 650, 125 * c + a - 100, s1, 20)
                    gyou2(86 + b + 650, 125 * c + a - 100 + 55, s3, 20)
                Else
                    gyou2(0, 125 * c + 125 + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gkakko(70, 125 * c + 125 + a - 100 + 10, 150)
                    gyou2(86 + b, 125 * c + 125 + a - 100, s1, 20)
                    gyou2(86 + b, 125 * c + 125 + a - 100 + 55, s3, 20)
                End If
            Next
            a = 1040
            gyou2(0, 90 + a, mondai(0), 25)
            For c = 1 To 6
                s4 = mondai(c)
                l = s4.IndexOf("\")
                s1 = s4.Substring(0, l)
                s3 = s4.Substring(l + 1)

                s4 = monkotas(c)
                l = s4.IndexOf("\")
                s5 = s4.Substring(0, l)
                s6 = s4.Substring(l + 1)

                s4 = monstkota(c)
                l = s4.IndexOf("\")
                s7 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s2 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s8 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s9 = s4.Substring(0, l)
                s10 = s4.Substring(l + 1)

                s4 = monstkota(c + 10)
                l = s4.IndexOf("\")
                s11 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s12 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s13 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s14 = s4.Substring(0, l)
                s15 = s4.Substring(l + 1)

                If monstkota(c + 20) <> "" Then
                    s4 = monstkota(c + 20)
                    l = s4.IndexOf("\")
                    s16 = s4.Substring(0, l)
                    s17 = s4.Substring(l + 1)
                Else
                    s16 = ""
                    s17 = ""
                End If

                If c Mod 2 = 0 Then
                    gyou2(650, 125 * c + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gkakko(720, 125 * c + a - 100 + 10, 150)
                    gyou2(86 + b + 650, 125 * c + a - 100, s1, 20)
                    gyou2(86 + b + 650, 125 * c + a - 100 + 55, s3, 20)
                    gyou2(86 + b + 650 + 350, 125 * c + a - 100 + 200, s5 & "," & s6, 20)
                    gyou2(86 + b + 650 + 320, 125 * c + a - 100, s7, 20)
                    gyou2(86 + b + 650 + 320, 125 * c + a - 100 + 30, s2, 20)
                    gyou2(86 + b + 650 + 300, 125 * c + a - 100 + 30, s8, 20)
                    gyou2(86 + b + 650 + 320, 125 * c + a - 100 + 60, s9, 20)
                    g.DrawLine(pen1b, 86 + b + 650 + 300, 125 * c + a - 100 + 70, 86 + b + 650 + 550, 125 * c + a - 100 + 70)

                    gyou2(86 + b + 650 + 320, 125 * c + a - 100 + 100, s11, 20)
                    gyou2(86 + b + 650 + 320, 125 * c + a - 100 + 130, s12, 20)
                    gyou2(86 + b + 650 + 300, 125 * c + a - 100 + 130, s13, 20)
                    gyou2(86 + b + 650 + 320, 125 * c + a - 100 + 160, s14, 20)

                    g.DrawLine(pen1b, 86 + b + 650 + 300, 125 * c + a - 100 + 170, 86 + b + 650 + 550, 125 * c + a - 100 + 170)


                    gyou2(86 + b + 650, 125 * c + a - 100 + 130, s16, 20)
                    gyou2(86 + b + 650, 125 * c + a - 100 + 160, s17, 20)
                Else
                    gyou2(0, 125 * c + 125 + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gkakko(70, 125 * c + 125 + a - 100 + 10, 150)
                    gyou2(86 + b, 125 * c + 125 + a - 100, s1, 20)
                    gyou2(86 + b, 125 * c + 125 + a - 100 + 55, s3, 20)
                    gyou2(86 + b + 350, 125 * c + 125 + a - 100 + 200, s5 & "," & s6, 20)

                    gyou2(86 + b + 320, 125 * c + 125 + a - 100, s7, 20)
                    gyou2(86 + b + 320, 125 * c + 125 + a - 100 + 30, s2, 20)
                    gyou2(86 + b + 300, 125 * c + 125 + a - 100 + 30, s8, 20)
                    gyou2(86 + b + 320, 125 * c + 125 + a - 100 + 60, s9, 20)
                    g.DrawLine(pen1b, 86 + b + 300, 125 * c + 125 + a - 100 + 70, 86 + b + 550, 125 * c + 125 + a - 100 + 70)


                    gyou2(86 + b + 320, 125 * c + 125 + a - 100 + 100, s11, 20)
                    gyou2(86 + b + 320, 125 * c + 125 + a - 100 + 130, s12, 20)
                    gyou2(86 + b + 300, 125 * c + 125 + a - 100 + 130, s13, 20)
                    gyou2(86 + b + 320, 125 * c + 125 + a - 100 + 160, s14, 20)

                    g.DrawLine(pen1b, 86 + b + 300, 125 * c + 125 + a - 100 + 170, 86 + b + 550, 125 * c + 125 + a - 100 + 170)


                    gyou2(86 + b, 125 * c + 125 + a - 100 + 130, s16, 20)
                    gyou2(86 + b, 125 * c + 125 + a - 100 + 160, s17, 20)
                End If
            Next
        End If
        ' Layout 9: the answer half splits monstkota(c) into s7, s8 and s9, which needs two
        ' backslashes, and takes monstkota(c + 10) and monstkota(c + 20) whole.
        If moniti(1) = 9 Then
            a = 0
            gyou2(0, 90 + a, mondai(0), 25)
            For c = 1 To 6
                s4 = mondai(c)
                l = s4.IndexOf("\")
                s1 = s4.Substring(0, l)
                s3 = s4.Substring(l + 1)
                If c Mod 2 = 0 Then
                    gyou2(650, 125 * c + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gkakko(720, 125 * c + a - 100 + 10, 150)
                    gyou2(86 + b + 650, 125 * c + a - 100, s1, 20)
                    gyou2(86 + b + 650, 125 * c + a - 100 + 55, s3, 20)
                Else
                    gyou2(0, 125 * c + 125 + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gkakko(70, 125 * c + 125 + a - 100 + 10, 150)
                    gyou2(86 + b, 125 * c + 125 + a - 100, s1, 20)
                    gyou2(86 + b, 125 * c + 125 + a - 100 + 55, s3, 20)
                End If
            Next
            a = 1040
            gyou2(0, 90 + a, mondai(0), 20)
            For c = 1 To 6
                s4 = mondai(c)
                l = s4.IndexOf("\")
                s1 = s4.Substring(0, l)
                s3 = s4.Substring(l + 1)

                s4 = monkotas(c)
                l = s4.IndexOf("\")
                s5 = s4.Substring(0, l)
                s6 = s4.Substring(l + 1)

                s4 = monstkota(c)
                l = s4.IndexOf("\")
                s7 = s4.Substring(0, l)
                s4 = s4.Substring(l + 1)
                l = s4.IndexOf("\")
                s8 = s4.Substring(0, l)
                s9 = s4.Substring(l + 1)

                s10 = monstkota(c + 10)
                s11 = monstkota(c + 20)

                If c Mod 2 = 0 Then
                    If c = 10 Then
                        gyou2(650, 125 * c + a - 100, "(10)", 35)
                    Else
                        gyou2(650, 125 * c + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    End If

                    gkakko(720, 125 * c + a - 100 + 10, 150)
                    gyou2(86 + b + 650, 125 * c + a - 100, s1, 20)
                    gyou2(86 + b + 650, 125 * c + a - 100 + 55, s3, 20)

                    gyou2(86 + b + 650 + 160, 125 * c + a - 100, s7, 20)
                    ' ana is the "=" offset in s7, measured at limit 20, and naka is that of s8 or
                    ' s9 at limit 35, the limits each line is drawn with. Both lines are shifted
                    ' by ana - naka to put their "=" under s7's.
                    ana = GyouIti(86 + b + 650 + 160, 125 * c + a - 100, s7, 20)
                    naka = GyouIti(86 + b + 650 + 160, 125 * c + a - 100 + 50, s8, 35)

                    gyou2(86 + b + 650 + ana - naka + 160, 125 * c + a - 100 + 50, s8, 35)

                    naka = GyouIti(86 + b + 650 + 160, 125 * c + a - 100 + 100, s9, 35)

                    gyou2(86 + b + 650 + ana - naka + 160, 125 * c + a - 100 + 100, s9, 35)

                    ' The right column at x + 350 holds monstkota(c + 10) and monstkota(c + 20) on
                    ' the rows of s8 and s9, then the monkotas pair at row 150.
                    gyou2(86 + b + 650 + 350, 125 * c + a - 100 + 50, s10, 35)
                    gyou2(86 + b + 650 + 350, 125 * c + a - 100 + 100, s11, 35)

                    gyou2(86 + b + 650 + 350, 125 * c + a - 100 + 150, s5 & "," & s6, 35)
                Else
                    gyou2(0, 125 * c + 125 + a - 100, "(" & StrConv(c.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gkakko(70, 125 * c + 125 + a - 100 + 10, 150)
                    gyou2(86 + b, 125 * c + 125 + a - 100, s1, 20)
                    gyou2(86 + b, 125 * c + 125 + a - 100 + 55, s3, 20)

                    gyou2(86 + b + 160, 125 * c + 125 + a - 100, s7, 20)
                    ana = GyouIti(86 + b + 160, 125 * c + 125 + a - 100, s7, 20)
                    naka = GyouIti(86 + b + 160, 125 * c + 125 + a - 100 + 50, s8, 35)

                    gyou2(86 + b + ana - naka + 160, 125 * c + 125 + a - 100 + 50, s8, 35)

                    naka = GyouIti(86 + b + 160, 125 * c + 125 + a - 100 + 100, s9, 35)

                    gyou2(86 + b + ana - naka + 160, 125 * c + 125 + a - 100 + 100, s9, 35)

                    gyou2(86 + b + 350, 125 * c + 125 + a - 100 + 50, s10, 35)
                    gyou2(86 + b + 350, 125 * c + 125 + a - 100 + 100, s11, 35)

                    gyou2(86 + b + 350, 125 * c + 125 + a - 100 + 150, s5 & "," & s6, 35)
                End If
            Next

        End If
        ' PictureBox1 shows img itself, and pd_PrintPage and PictureBox1_Click read it from there.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks whether to copy the sheet to the clipboard and, on Yes, puts PictureBox1.Image there;
    ''' the confirmation message shows even when there is no image.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        Dim result1 As DialogResult =
    MessageBox.Show("クリックボードにコピーしますか？", "",
    MessageBoxButtons.YesNo,
    MessageBoxIcon.Information)

        If result1 = DialogResult.Yes Then
            With PictureBox1

                '表示されている画像があれば、クリップボードにコピー
                If Not .Image Is Nothing Then
                    ' The second argument True keeps the image on the clipboard after the
                    ' application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With

            'メッセージを表示する
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
