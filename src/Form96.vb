' Builds a two-part quiz sheet on one 1310 × 1940 bitmap when the form loads. The upper part holds
' an instruction line and six numbered problems, and the same problems are drawn again from y =
' 1040 down with their answers. Load copies the problem, answer and layout arrays from Form91,
' picks a font set, and runs the block for the layout type in moniti(1). Each block places text
' through gyou2, which draws a marked-up string and wraps it, and GyouIti, which walks a string
' with the same widths without drawing and returns the x of its last "=" so answer lines can be
' aligned. The finished bitmap goes to PictureBox1; Button1 prints it scaled to one page, and a
' click on the picture copies it to the clipboard.
Imports System.Drawing.Printing
Imports System.Text

Public Class Form96

    Dim memoryImage As System.Drawing.Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the sheet that Load draws on through g and finally hands to PictureBox1. Its 1310 ×
    ''' 1940 size is the size pd_PrintPage scales to the page. Rows of the answer half are placed
    ''' 1040 px below the matching rows of the question half.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)

    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 (300 × 600) is the surface that gyou23 and kakko draw on through g3, instead of the
    ''' sheet.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Fonts are built once per form. Load copies one of two sets into fonttype1 to fonttype4, the
    ''' bold set when Form91.RadioButton1 is checked. The drawing methods read those fields, and
    ''' they also use fnt, fnti, fntt, fntc and fntcc directly, so those stay the same in both sets.
    ''' </summary>
    Dim fntcm As Font = New Font("Times New Roman", 23)
    Dim fnts As Font = New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As Font = New Font("ＭＳ 明朝", 20)
    Dim fntb As Font = New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As Font = New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As Font = New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As Font = New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As Font = New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As Font = New Font("Times New Roman", 26)
    Dim fntcc As Font = New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As Font = New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As Font = New Font("ＭＳ 明朝", 16)
    Dim fntgi As Font = New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As Font = New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As Font = New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As Font = New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As Font = New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As Font = New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b draws every rule, overline, arc and box on the sheet.
    ''' </summary>
    Dim pen1b As Pen = New Pen(Color.Black, 1)
    Dim pen2b As Pen = New Pen(Color.Black, 2)
    Dim pen3b As Pen = New Pen(Color.Black, 3)
    Dim pen4b As Pen = New Pen(Color.Black, 4)
    Dim hpen As Pen = New Pen(Color.Black, 1)
    Dim npen As Pen = New Pen(Color.Black, 1)
    Dim pen1r As Pen = New Pen(Color.Red, 1)

    Dim rnd As New Random
    ''' <summary>
    ''' moniti(1) selects the layout type in Load: 1 and 3 to 9, with 2 and 22 turned into 1.
    ''' moniti(2) = 2 or 3 moves the answer column to 350 or 420 px. moniti(10) = 3 lengthens the
    ''' type-4 rule by 30 px.
    ''' </summary>
    Public moniti(100) As Integer '小テスト番号
    ''' <summary>
    ''' These are parallel arrays indexed by problem number n. mondai(n) is the problem text and
    ''' mondai(0) the instruction line. monkotas(n) and monstkota(n) hold answer text, and Load also
    ''' reads monstkota(n + 10) and monstkota(n + 20) as further answer lines. Several layout types
    ''' split these strings at "\" into parts that are placed separately.
    ''' </summary>
    Public monkotas(100), mondai(120), monstkota(100) As String  '問題　答　文字指定　文字コード 問題番号
    Public monnum As Integer
    ''' <summary>
    ''' These are set only in Load: fonttype1 for body text, fonttype2 for small raised or inline
    ''' digits, fonttype3 for italic Latin letters and fonttype4 for the title. gyou2, gyou23 and
    ''' GyouIti read them, so Load must set them before any of those run.
    ''' </summary>
    Dim fonttype1, fonttype2, fonttype3, fonttype4 As Font

    ''' <summary>
    ''' Counts the bytes of the text in Shift_JIS, where ASCII and half-width kana take 1 byte and
    ''' full-width characters take 2. gyou2, gyou23 and GyouIti compare this count with the
    ''' character count to tell a half-width character (the counts are equal) from a full-width one.
    ''' A character that Shift_JIS cannot encode is replaced by one fallback byte, so it counts as
    ''' half-width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter. For example,
    ''' sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab". A negative iLength passes the
    ''' test and makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter. For example,
    ''' sLeft("abcde", 2) gives "ab". A negative iLength passes the test and makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Both dialogs are bound to the same pd, so the margins set here, and any changes the user
    ''' makes in the page setup dialog, reach pd_PrintPage through e.MarginBounds. Printing starts
    ''' only when the print dialog and then the page setup dialog both return OK.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        Dim pdlg1 As New PrintDialog
        pdlg1.Document = pd
        '用紙設定ダイアログボックスを表示する
        Dim pdlg2 As New PageSetupDialog
        pdlg2.Document = pd
        ' Margins are in hundredths of an inch, so 150 leaves 1.5 inches on every side unless the
        ' user changes them in the dialog.
        pdlg2.PageSettings.Margins.Top = 150
        pdlg2.PageSettings.Margins.Bottom = 150
        pdlg2.PageSettings.Margins.Right = 150
        pdlg2.PageSettings.Margins.Left = 150
        If pdlg1.ShowDialog() = DialogResult.OK Then

            If pdlg2.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        End If
    End Sub
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        'Rectangleを使うと多少は楽できる？
        Dim rect As Rectangle = e.MarginBounds
        Dim pimg As Image = Me.PictureBox1.Image
        ' Worked example: a Letter page (850 × 1100) with the 150 margins gives a 550 × 800
        ' rectangle. 550 / 1310 ≈ 0.420 and 800 / 1940 ≈ 0.412, so the smaller factor wins and the
        ' sheet prints at about 540 × 800, anchored at the top-left margin corner.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        ' The sheet is scaled to fit the margin rectangle, keeping the proportions of the
        ' 1310 × 1940 bitmap. The whole sheet always goes on one page.
        e.Graphics.DrawImage(Me.PictureBox1.Image, rect)
        '印刷ページの終了
        e.HasMorePages = False
    End Sub


    ''' <summary>
    ''' Draws a "{" in fntc on a 30 × 60 white tile, then stretches the tile onto g3 at 30 px wide
    ''' and bai px tall, so bai sets the brace height. With bai = 150 the glyph is stretched 2.5
    ''' times vertically. The tile is opaque and is placed 10 px left and 13 px above (xx, yy), so
    ''' it whites out whatever lies under its 30 × bai box.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img22 As New Bitmap(30, 60)
        Dim g22 As Graphics = Graphics.FromImage(img22)
        g22.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g22.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img22, xx - 10, yy - 13, 30, bai)
        g22.Dispose()
        img22.Dispose()
    End Sub

    ''' <summary>
    ''' Does the same as kakko but draws on the sheet through g. Load calls it with bai = 150, so
    ''' one tall brace spans the two text lines it places 55 px apart beside it.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img22 As New Bitmap(30, 60)
        Dim g22 As Graphics = Graphics.FromImage(img22)
        g22.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g22.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img22, xx - 10, yy - 13, 30, bai)
        g22.Dispose()
        img22.Dispose()
    End Sub



    ''' <summary>
    ''' Draws the marked-up string st on the sheet, starting at (xx, yy + 12) and wrapping after su
    ''' full-width characters. Each pass reads the first character of st, draws it, advances x and
    ''' counts units in cnt, and the pass ends by removing that character. Plain characters,
    ''' lowercase letters and marker characters each have their own glyph, font and advance. The $,
    ''' &amp;, @ and ¢ pairs and the #…/…# form consume a whole run in one pass. GyouIti repeats
    ''' these advances without drawing, so a width changed here must also change there, or the "="
    ''' alignment in Load drifts.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim x As Integer
        Dim y As Integer
        Dim cnt As Integer
        Dim cnt2 As Integer
        Dim a As Integer
        Dim a1 As Integer
        Dim aa As Integer
        Dim a2 As Integer
        Dim a3 As Integer
        Dim a4 As Integer
        Dim a5 As Integer
        Dim i As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim i4 As Integer
        Dim sosu As Integer
        Dim x2 As Integer
        Dim m1 As String
        Dim m2 As String
        Dim m3 As String
        Dim m4 As String
        Dim m5 As String
        ' imgnokosu is a 50 × 100 scratch tile for tall brackets. Every bracket in the string
        ' reuses it, and it is disposed when the loop ends.
        Dim imgnokosu As New Bitmap(50, 100)
        Dim gnokosu As Graphics = Graphics.FromImage(imgnokosu)
        Dim do2 As Boolean = False

        ' y is the line pitch: each wrap moves yy down by 40 px.
        y = 40   '移動量
        ' yy moves down by 12 px once. The fraction form later draws its upper part at yy - 12,
        ' which puts that part back on the caller's y.
        yy = 12 + yy
        x = 0
        cnt = 0

        ' The loop bound is taken once from the starting length, so there are exactly that many
        ' passes even though the multi-character forms shorten st faster. The spaces those forms
        ' append keep st long enough, because every pass ends with st.Remove(0, 1), which throws
        ' on an empty string. An empty st gives no passes and draws nothing.
        For ii = 1 To st.Length

            ' Þ and Ý switch do2 on and off without drawing, moving x or counting a unit. do2
            ' lowers the plain characters in a fraction's m3 line by 4 px, and the setting lasts
            ' until the next Ý or the end of the call.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                do2 = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                do2 = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, ii) < "{" Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If

                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                cnt2 = st.IndexOf("$")
                m2 = Microsoft.VisualBasic.Left(st, cnt2)
                m3 = ""
                For i = 1 To m2.Length + 2
                    m3 += " "
                Next
                st = st.Remove(0, cnt2) + m3
                g.DrawString(m2, fnti, Brushes.Black, xx + x + 3, yy)
                x = x + m2.Length * 32
                cnt = cnt + m2.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                gnokosu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gnokosu.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(imgnokosu, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                gnokosu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gnokosu.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(imgnokosu, xx + x + 3, yy - 12, 50, 200)
                ' A closing bracket advances 14 - 5 + 3 = 12 px, against 11 px for an opening one.
                x = x + 14 - 5 + 3
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                gnokosu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gnokosu.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(imgnokosu, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                gnokosu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gnokosu.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(imgnokosu, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                cnt2 = st.IndexOf("&")
                m2 = Microsoft.VisualBasic.Left(st, cnt2)
                m3 = ""
                For i = 1 To m2.Length + 2
                    m3 += " "
                Next
                st = st.Remove(0, cnt2) + m3
                g.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                x = x + 19
                cnt = cnt + 1
                m5 = m2
                For j = 1 To m2.Length
                    If Microsoft.VisualBasic.Left(m5, 1) >= "a" And Microsoft.VisualBasic.Left(m5, ii) < "{" Then
                        g.DrawString(Microsoft.VisualBasic.Left(m5, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(m5, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            x = x + 18
                        Else
                            x = x + 18
                        End If
                        cnt = cnt + 1
                    ElseIf Microsoft.VisualBasic.Left(m5, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + x, yy)
                        x = x + 10
                        cnt = cnt + 1
                    ElseIf Microsoft.VisualBasic.Left(m5, 1) >= "'" And Microsoft.VisualBasic.Left(m5, 1) < ":" Then
                        g.DrawString(Microsoft.VisualBasic.Left(m5, 1), fonttype1, Brushes.Black, xx + x, yy - 6 + 7)
                        x = x + 15
                        cnt = cnt + 1
                    Else
                        g.DrawString(Microsoft.VisualBasic.Left(m5, 1), fonttype1, Brushes.Black, xx + x, yy - 6 + 7)
                        x = x + 23
                        cnt = cnt + 1
                    End If
                    m5 = m5.Remove(0, 1)
                Next
                ' The overline starts 16 px per run character back from the current x, plus 10,
                ' and overhangs the end by 5 px. Worked example: for "&12&", x ends 19 + 30 = 49
                ' px past where the √ began, so the bar runs from 27 px to 54 px past that point,
                ' 1 px below yy.
                g.DrawLine(pen1b, xx + x - m2.Length * 16 + 10, yy + 1, xx + x + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                cnt2 = st.IndexOf("@")
                m2 = Microsoft.VisualBasic.Left(st, cnt2)
                m3 = ""
                For i = 1 To m2.Length + 2
                    m3 += " "
                Next
                st = st.Remove(0, cnt2) + m3
                g.DrawString(m2, fonttype1, Brushes.Black, xx + x + 3, yy)
                x = x + m2.Length * 16
                cnt = cnt + m2.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                cnt2 = st.IndexOf("¢")
                m2 = Microsoft.VisualBasic.Left(st, cnt2)
                m3 = ""
                For i = 1 To m2.Length + 2
                    m3 += " "
                Next
                st = st.Remove(0, cnt2) + m3
                g.DrawString(m2, fonttype1, Brushes.Black, xx + x + 3, yy)
                If m2.Length = 2 Then
                    g.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                End If

                x = x + m2.Length * 16
                cnt = cnt + m2.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                cnt2 = st.IndexOf("/")
                m2 = Microsoft.VisualBasic.Left(st, cnt2)
                ' The padding includes a full-width space. When it is reached later, it takes 28
                ' px and two units like any full-width character.
                st = (st.Remove(0, cnt2 + 1)) + "                   　  "
                cnt2 = st.IndexOf("#")
                m3 = Microsoft.VisualBasic.Left(st, cnt2)
                st = st.Remove(0, cnt2) + "                    　 "
                ' Every fraction-form item starts 2 px after the previous character.
                x = x + 2
                ' There are two short cases. m2 = "0" draws just "0" (15 px), and m3 = "1" draws
                ' m2 alone at 15 px per character, so "#0/5#" prints 0 and "#7/1#" prints 7, with
                ' no rule.
                If m2 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                    x = x + 15
                    cnt = cnt + 1
                ElseIf m3 = "1" Then
                    g.DrawString(m2, fonttype1, Brushes.Black, xx + x, yy)
                    x = x + m2.Length * 15
                    cnt = cnt + m2.ToString.Length
                Else
                    ' When m2 is shorter than m3, m2 is shifted right by a3 = 7 px per character
                    ' of difference to centre it over m3. For example, m2 "1" over m3 "12" gives
                    ' a3 = 7. m2 is drawn at yy - 12 and m3 23 px lower, with the rule at yy + 13.
                    If m2.ToString.Length < m3.ToString.Length Then
                        a3 = (m3.ToString.Length - m2.ToString.Length) * 7
                        a1 = xx + x + 5

                        '3段目の座標
                        a2 = 0
                        a5 = 0
                        a4 = 0
                        aa = 0
                        a = 0
                        ' m2 is laid out from a1 at 14 px per ordinary character, 10 px for ^ and
                        ' ~ (small 2 and 3), 14 px for Æ and 17 px for √. Lowercase letters are in
                        ' fonttype3, raised another 3 px.
                        For i2 = 0 To m2.Length - 1
                            If m2.Substring(i2, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, a1 + a3, yy - 12)
                                a2 = a1 + 15 + 5
                                a1 = a1 + 15 + 2
                                a = 6
                                aa = 2
                                x2 = a1
                                ' sosu counts the characters from the first √ to the end of m2,
                                ' including the √ itself, and sets the length of the radical bar
                                ' drawn after the loop.
                                sosu = m2.Length - m2.IndexOf("√")

                            ElseIf m2.Substring(i2, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, a1 + a3, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, a1 + a3, yy - 4)
                                a1 = a1 + 14
                            ElseIf m2.Substring(i2, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, a1 + a3 + 4, yy - 12)
                                a1 = a1 + 10
                            ElseIf m2.Substring(i2, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, a1 + a3 + 4, yy - 12)
                                a1 = a1 + 10
                            Else
                                If m2.Substring(i2, 1) >= "a" And m2.Substring(i2, 1) <= "z" Then
                                    g.DrawString(m2.Substring(i2, 1), fonttype3, Brushes.Black, a1 + a3, yy - 12 - 5 + 2)
                                Else
                                    g.DrawString(m2.Substring(i2, 1), fonttype1, Brushes.Black, a1 + a3, yy - 12)
                                End If
                                a1 = a1 + 14
                            End If
                            If a = 6 Then
                                If m2.Substring(i2, 1) = "+" Or m2.Substring(i2, 1) = "-" Then
                                    a4 = a1 + 5 - 14
                                End If
                            End If
                        Next

                        ' When m2 contains a √, the bar starts where the character after it begins
                        ' and runs 15 × sosu - 7 px at yy - 11. Worked example: for m2 "√3", sosu
                        ' = 2 and the bar is 23 px long.
                        If m2.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, x2 + a3, yy - 11, x2 + a3 + 15 * sosu - 7, yy - 11)
                        End If
                        '以下上段
                        For i = 0 To m3.Length - 1
                            ' m3 goes 23 px below m2, at 15 px per character. It is not shifted
                            ' here, because it is the longer part and sets the rule.
                            If m3.Substring(i, 1) >= "a" And m3.Substring(i, 1) <= "z" Then
                                g.DrawString(m3.Substring(i, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12 - 5 + 2)
                            ElseIf m3.Substring(i, 1) = "^" Then


                                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + 5 + 15 * i, 23 + yy - 12 + 2)
                            ElseIf m3.Substring(i, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 5 + 5 + 15 * i, 23 + yy - 12 + 2)
                            ElseIf m3.Substring(i, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 8)
                                do2 = True
                                g.DrawLine(pen1b, xx + x + 15 + 15 * (i + 1), 25 + yy - 9, xx + x + 15 + 15 * (i + 1) + 10, 25 + yy - 9)
                            ElseIf m3.Substring(i, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 8)
                                do2 = True
                                g.DrawLine(pen1b, xx + x + 15 + 15 * (i + 1), 25 + yy - 9, xx + x + 15 + 15 * (i + 1) + 25, 25 + yy - 9)
                            ElseIf do2 = False Then
                                g.DrawString(m3.Substring(i, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12) '上段
                            Else
                                g.DrawString(m3.Substring(i, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 8) '上段
                            End If
                        Next


                        ' In this case the rule and advance come from m3: a = 13 px per character
                        ' + 5, the rule runs from 5 to a + 13 px, and x moves a + 12. Worked
                        ' example: for m3 "12", a = 31, the rule is 39 px long and x moves 43. cnt
                        ' grows by m3's length + 1.
                        a = m3.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + a + 13, 25 + yy - 12)
                        x = x + a + 7 + 5
                        cnt = cnt + m3.ToString.Length + 1
                    Else
                        ' Otherwise m3 is centred under m2 by a3 = 7 px per character of
                        ' difference. It moves another aa = 2 px right when m2 holds a √.
                        a3 = (m2.ToString.Length - m3.ToString.Length) * 7
                        a1 = xx + x + 5
                        a2 = 0
                        a5 = 0
                        a4 = 0
                        aa = 0
                        a = 0
                        For i2 = 0 To m2.Length - 1
                            If m2.Substring(i2, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, a1, yy - 12)
                                a2 = a1 + 15 + 5
                                a1 = a1 + 15 + 2
                                a = 6
                                aa = 2
                            ElseIf m2.Substring(i2, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, a1, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, a1, yy - 4)
                                a1 = a1 + 14
                            ElseIf m2.Substring(i2, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, a1 + 4, yy - 12)
                                a1 = a1 + 10
                            ElseIf m2.Substring(i2, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, a1 + 4, yy - 12)
                                a1 = a1 + 10
                            ElseIf m2.Substring(i2, 1) >= "a" And m2.Substring(i2, 1) <= "z" Then
                                g.DrawString(m2.Substring(i2, 1), fonttype3, Brushes.Black, a1, yy - 12 - 5)
                                a1 = a1 + 14
                            Else
                                g.DrawString(m2.Substring(i2, 1), fonttype1, Brushes.Black, a1, yy - 12)
                                a1 = a1 + 14
                            End If
                            ' After a √ has been seen (a = 6), a4 records the position just before
                            ' any later + or -, so the radical bar can stop ahead of the sign.
                            If a = 6 Then
                                If m2.Substring(i2, 1) = "+" Or m2.Substring(i2, 1) = "-" Then
                                    a4 = a1 + 5 - 14
                                End If
                            End If
                        Next
                        ' The bar runs from a2, just after the √, to a4 when a sign followed the
                        ' root, and otherwise to a5, 5 px past the last character. Worked example:
                        ' for m2 "√2+1" starting at p, a2 = p + 20 and a4 = p + 36, so the bar
                        ' covers only the 2.
                        If a = 6 Then
                            a5 = a1 + 5
                            If a5 > a4 And a4 > 0 Then
                                g.DrawLine(pen1b, a2, yy - 11, a4, yy - 11)
                            Else
                                g.DrawLine(pen1b, a2, yy - 11, a5, yy - 11)
                            End If
                        End If
                        For i = 0 To m3.Length - 1
                            If m3.Substring(i, 1) >= "a" And m3.Substring(i, 1) <= "z" Then
                                g.DrawString(m3.Substring(i, 1), fonttype3, Brushes.Black, xx + x + 5 + a3 + aa + 15 * i, 23 + yy - 12 - 5 + 2) '上段
                            ElseIf m3.Substring(i, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + 5 + a3 + aa + 15 * i, 23 + yy - 12 + 2)
                            ElseIf m3.Substring(i, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 5 + 5 + a3 + aa + 15 * i, 23 + yy - 12 + 2)
                            ElseIf m3.Substring(i, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + a3 + aa + 15 * i, 23 + yy - 8)
                                do2 = True
                                g.DrawLine(pen1b, xx + x + 15 + a3 + aa + 15 * (i + 1), 25 + yy - 9, xx + x + 15 + a3 + aa + 15 * (i + 1) + 10, 25 + yy - 9)
                            ElseIf m3.Substring(i, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + a3 + aa + 15 * i, 23 + yy - 8)
                                do2 = True
                                g.DrawLine(pen1b, xx + x + 15 + a3 + aa + 15 * (i + 1), 25 + yy - 9, xx + x + 15 + a3 + aa + 15 * (i + 1) + 25, 25 + yy - 9)
                            Else
                                If do2 = False Then
                                    g.DrawString(m3.Substring(i, 1), fonttype1, Brushes.Black, xx + x + 5 + a3 + aa + 15 * i, 23 + yy - 12) '上段
                                Else
                                    g.DrawString(m3.Substring(i, 1), fonttype1, Brushes.Black, xx + x + 5 + a3 + aa + 15 * i, 23 + yy - 8) '上段
                                End If

                            End If
                        Next
                        ' In this case the rule and advance come from m2: a1 = 14 px per character
                        ' + 5, the rule runs from 5 to a1 + 7 + a px (a = 6 with a root), and x
                        ' moves a1 + 7 + a. Worked example: "#12/5#" gives a3 = 7, a1 = 33, a rule
                        ' from 5 to 40 px, and x moves 40 on top of the earlier 2.
                        a1 = m2.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + a1 + 7 + a, 25 + yy - 12)
                        x = x + a1 + 7 + 5 + a - 5
                        cnt = cnt + m2.ToString.Length + 1
                    End If
                End If

            Else
                ' Any other character is drawn in fonttype1. A half-width one, whose Shift_JIS
                ' byte count equals its length, takes 14 px and one unit. A full-width one takes
                ' 28 px and two units, except ° at 12 px, which still counts two. The padding
                ' spaces also land here.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    x = x + 14
                    cnt = cnt + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If
                    cnt = cnt + 2
                End If

            End If
            ' The line wraps when the units reach 2 × su, since su counts full-width characters,
            ' or when x passes 27 × su px. With su = 30, that is 60 units or 810 px.
            If cnt >= su * 2 Or x > 27 * su Then
                ' Position 1 of st still holds the character just handled, so position 2 is the
                ' next one. A following 。 ， , or ｡ is drawn at the end of this line and consumed
                ' with it, so no line starts with one. The space appended keeps st long enough for
                ' the fixed pass count.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If
                a2 = x
                cnt = 0
                ' x restarts at 0 relative to xx, so every wrapped line starts at the same left
                ' edge as the first line.
                yy = yy + y
                x = 0
            End If
            st = st.Remove(0, 1)
        Next
        gnokosu.Dispose()
        imgnokosu.Dispose()
    End Sub

    ''' <summary>
    ''' Uses the same layout, widths and wrap rule as gyou2, but draws on img3 through g3 instead of
    ''' the sheet. There is no Þ/Ý switch, so those characters are drawn as ordinary ones. Inside a
    ''' radical, letters use fntcc and other characters fnt rather than fonttype3 and fonttype1. In
    ''' the fraction form, m2 has no ~ case and m3 handles only letters, so other marker characters
    ''' there print as themselves.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim x As Integer
        Dim y As Integer
        Dim cnt As Integer
        Dim cnt2 As Integer
        Dim a As Integer
        Dim a1 As Integer
        Dim aa As Integer
        Dim a2 As Integer
        Dim a3 As Integer
        Dim a4 As Integer
        Dim a5 As Integer
        Dim i As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim i4 As Integer
        Dim sosu As Integer
        Dim x2 As Integer
        Dim m1 As String
        Dim m2 As String
        Dim m3 As String
        Dim m4 As String
        Dim m5 As String
        Dim imgnokosu As New Bitmap(50, 100)
        Dim gnokosu As Graphics = Graphics.FromImage(imgnokosu)

        y = 40   '移動量
        yy = 12 + yy
        x = 0
        cnt = 0

        For ii = 1 To st.Length
            ' Lowercase letters are tested against "a" and "z" on the first character, and are
            ' drawn 4 px raised in fonttype3 at 22 or 15 px, as in gyou2.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If

                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                cnt2 = st.IndexOf("$")
                m2 = Microsoft.VisualBasic.Left(st, cnt2)
                m3 = ""
                For i = 1 To m2.Length + 2
                    m3 += " "
                Next
                st = st.Remove(0, cnt2) + m3
                g3.DrawString(m2, fnti, Brushes.Black, xx + x + 3, yy)
                x = x + m2.Length * 32
                cnt = cnt + m2.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                gnokosu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gnokosu.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                ' The stretched bracket is 200 px tall, a third of img3's height, and its opaque
                ' tile blanks that box on img3.
                g3.DrawImage(imgnokosu, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                gnokosu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gnokosu.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(imgnokosu, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                gnokosu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gnokosu.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(imgnokosu, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                gnokosu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gnokosu.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(imgnokosu, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                cnt2 = st.IndexOf("&")
                m2 = Microsoft.VisualBasic.Left(st, cnt2)
                m3 = ""
                For i = 1 To m2.Length + 2
                    m3 += " "
                Next
                st = st.Remove(0, cnt2) + m3
                g3.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                x = x + 19
                cnt = cnt + 1
                m5 = m2
                For j = 1 To m2.Length
                    ' The non-bold fntcc and fnt are used here whichever font set Load chose, so
                    ' radicals on img3 do not turn bold.
                    If Microsoft.VisualBasic.Left(m5, 1) >= "a" And Microsoft.VisualBasic.Left(m5, ii) < "{" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(m5, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(m5, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            x = x + 18
                        Else
                            x = x + 18
                        End If
                        cnt = cnt + 1
                    ElseIf Microsoft.VisualBasic.Left(m5, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + x, yy)
                        x = x + 10
                        cnt = cnt + 1
                    ElseIf Microsoft.VisualBasic.Left(m5, 1) >= "'" And Microsoft.VisualBasic.Left(m5, 1) < ":" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(m5, 1), fnt, Brushes.Black, xx + x, yy - 6 + 7)
                        x = x + 15
                        cnt = cnt + 1
                    Else
                        g3.DrawString(Microsoft.VisualBasic.Left(m5, 1), fnt, Brushes.Black, xx + x, yy - 6 + 7)
                        x = x + 23
                        cnt = cnt + 1
                    End If
                    m5 = m5.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + x - m2.Length * 16 + 10, yy + 1, xx + x + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                cnt2 = st.IndexOf("@")
                m2 = Microsoft.VisualBasic.Left(st, cnt2)
                m3 = ""
                For i = 1 To m2.Length + 2
                    m3 += " "
                Next
                st = st.Remove(0, cnt2) + m3
                g3.DrawString(m2, fonttype1, Brushes.Black, xx + x + 3, yy)
                x = x + m2.Length * 16
                cnt = cnt + m2.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                cnt2 = st.IndexOf("¢")
                m2 = Microsoft.VisualBasic.Left(st, cnt2)
                m3 = ""
                For i = 1 To m2.Length + 2
                    m3 += " "
                Next
                st = st.Remove(0, cnt2) + m3
                g3.DrawString(m2, fonttype1, Brushes.Black, xx + x + 3, yy)
                If m2.Length = 2 Then
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                End If

                x = x + m2.Length * 16
                cnt = cnt + m2.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                cnt2 = st.IndexOf("/")
                m2 = Microsoft.VisualBasic.Left(st, cnt2)
                st = (st.Remove(0, cnt2 + 1)) + "                   　  "
                cnt2 = st.IndexOf("#")
                m3 = Microsoft.VisualBasic.Left(st, cnt2)
                st = st.Remove(0, cnt2) + "                    　 "
                ' The fraction form matches gyou2's advances: 2 px before, then a + 12 when m3 is
                ' longer, or a1 + 7 + a when it is not.
                x = x + 2
                If m2 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                    x = x + 15
                    cnt = cnt + 1
                ElseIf m3 = "1" Then
                    g3.DrawString(m2, fonttype1, Brushes.Black, xx + x, yy)
                    x = x + m2.Length * 15
                    cnt = cnt + m2.ToString.Length
                Else
                    If m2.ToString.Length < m3.ToString.Length Then
                        a3 = (m3.ToString.Length - m2.ToString.Length) * 7
                        a1 = xx + x + 5

                        '3段目の座標
                        a2 = 0
                        a5 = 0
                        a4 = 0
                        aa = 0
                        a = 0
                        For i2 = 0 To m2.Length - 1
                            If m2.Substring(i2, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, a1 + a3, yy - 12)
                                a2 = a1 + 15 + 5
                                a1 = a1 + 15 + 2
                                a = 6
                                aa = 2
                                x2 = a1
                                sosu = m2.Length - m2.IndexOf("√")
                            ElseIf m2.Substring(i2, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, a1 + a3, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, a1 + a3, yy - 4)
                                a1 = a1 + 14
                            ElseIf m2.Substring(i2, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, a1 + a3 + 4, yy - 12)
                                a1 = a1 + 10
                            Else
                                If m2.Substring(i2, 1) >= "a" And m2.Substring(i2, 1) <= "z" Then
                                    g3.DrawString(m2.Substring(i2, 1), fonttype3, Brushes.Black, a1 + a3, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(m2.Substring(i2, 1), fonttype1, Brushes.Black, a1 + a3, yy - 12)
                                End If
                                a1 = a1 + 14
                            End If
                            If a = 6 Then
                                If m2.Substring(i2, 1) = "+" Or m2.Substring(i2, 1) = "-" Then
                                    a4 = a1 + 5 - 14
                                End If
                            End If
                        Next
                        If m2.IndexOf("√") >= 0 Then
                            g3.DrawLine(pen1b, x2 + a3, yy - 11, x2 + a3 + 15 * sosu - 7, yy - 11)
                        End If

                        ' m3 here gets only two cases: lowercase letters in fonttype3 raised 3 px,
                        ' and everything else in fonttype1, so a ^ or ß in m3 prints as itself.
                        For i = 0 To m3.Length - 1
                            If m3.Substring(i, 1) >= "a" And m3.Substring(i, 1) <= "z" Then
                                g3.DrawString(m3.Substring(i, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12 - 5 + 2) '上段
                            Else
                                g3.DrawString(m3.Substring(i, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12) '上段
                            End If
                        Next
                        a = m3.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + a + 13, 25 + yy - 12)
                        x = x + a + 7 + 5
                        cnt = cnt + m3.ToString.Length + 1
                    Else
                        a3 = (m2.ToString.Length - m3.ToString.Length) * 7
                        a1 = xx + x + 5
                        a2 = 0
                        a5 = 0
                        a4 = 0
                        aa = 0
                        a = 0
                        For i2 = 0 To m2.Length - 1
                            If m2.Substring(i2, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, a1, yy - 12)
                                a2 = a1 + 15 + 5
                                a1 = a1 + 15 + 2
                                a = 6
                                aa = 2
                            ElseIf m2.Substring(i2, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, a1, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, a1, yy - 4)
                                a1 = a1 + 14
                            ElseIf m2.Substring(i2, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, a1 + 4, yy - 12)
                                a1 = a1 + 10
                            ElseIf m2.Substring(i2, 1) >= "a" And m2.Substring(i2, 1) <= "z" Then
                                g3.DrawString(m2.Substring(i2, 1), fonttype3, Brushes.Black, a1, yy - 12 - 5 + 2)
                                a1 = a1 + 14
                            Else
                                g3.DrawString(m2.Substring(i2, 1), fonttype1, Brushes.Black, a1, yy - 12)
                                a1 = a1 + 14
                            End If
                            If a = 6 Then
                                If m2.Substring(i2, 1) = "+" Or m2.Substring(i2, 1) = "-" Then
                                    a4 = a1 + 5 - 14
                                End If
                            End If
                        Next
                        If a = 6 Then
                            a5 = a1 + 5
                            If a5 > a4 And a4 > 0 Then
                                g3.DrawLine(pen1b, a2, yy - 11, a4, yy - 11)
                            Else
                                g3.DrawLine(pen1b, a2, yy - 11, a5, yy - 11)
                            End If
                        End If
                        For i = 0 To m3.Length - 1
                            If m3.Substring(i, 1) >= "a" And m3.Substring(i, 1) <= "z" Then
                                g3.DrawString(m3.Substring(i, 1), fonttype3, Brushes.Black, xx + x + 5 + a3 + aa + 15 * i, 23 + yy - 12 - 5 + 2) '上段
                            Else
                                g3.DrawString(m3.Substring(i, 1), fonttype1, Brushes.Black, xx + x + 5 + a3 + aa + 15 * i, 23 + yy - 12) '上段
                            End If
                        Next
                        a1 = m2.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + a1 + 7 + a, 25 + yy - 12)
                        x = x + a1 + 7 + 5 + a - 5
                        cnt = cnt + m2.ToString.Length + 1
                    End If
                End If

            Else
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    x = x + 14
                    cnt = cnt + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If
                    cnt = cnt + 2
                End If

            End If
            ' This is the same wrap rule as gyou2, with 40 px lines. img3 is 600 px tall, so one
            ' call fits about fourteen lines before later ones fall outside the bitmap and are
            ' clipped.
            If cnt >= su * 2 Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If
                a2 = x
                cnt = 0
                yy = yy + y
                x = 0
            End If
            st = st.Remove(0, 1)
        Next
        gnokosu.Dispose()
        imgnokosu.Dispose()
    End Sub


    ''' <summary>
    ''' Walks st with gyou2's advances and wrap rule but draws nothing on the sheet, and returns the
    ''' x of the last "=" measured from the start of its line. xx and yy never reach x, so the
    ''' result depends only on st and su. Load measures two lines this way and shifts the second by
    ''' the difference, so their "=" signs sit one above the other.
    ''' </summary>
    Function GyouIti(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) As Integer
        Dim x As Integer
        Dim y As Integer
        Dim y2, y3, y4 As Integer
        Dim cnt As Integer
        Dim cnt2 As Integer
        Dim a As Integer
        Dim a1 As Integer
        Dim aa As Integer
        Dim a2 As Integer
        Dim a3 As Integer
        Dim a4 As Integer
        Dim i As Integer
        Dim i2 As Integer
        Dim i3Iketa As Integer = 0
        Dim i3 As Integer
        Dim i4 As Integer
        Dim sosu As Integer
        Dim x2 As Integer
        Dim m1 As String
        Dim m2 As String
        Dim m3 As String
        Dim m4 As String
        Dim m5 As String
        Dim imgnokosu As New Bitmap(50, 100)
        Dim gnokosu As Graphics = Graphics.FromImage(imgnokosu)
        Dim do2 As Boolean = False

        y = 40   '移動量
        yy = 12 + yy
        x = 0
        cnt = 0

        For ii = 1 To st.Length

            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                do2 = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                do2 = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, ii) < "{" Then

                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If

                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "=" Then

                ' The offset before the "=" is kept, and the "=" then advances 14 px as in gyou2.
                ' The last "=" in the string wins; a string with no "=" returns 0.
                i3Iketa = x
                x = x + 14
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                ' $…$ runs are cut from st and padded exactly as in gyou2, adding 32 px per
                ' character without drawing.
                st = st.Remove(0, 1) + "   "
                cnt2 = st.IndexOf("$")
                m2 = Microsoft.VisualBasic.Left(st, cnt2)
                m3 = ""
                For i = 1 To m2.Length + 2
                    m3 += " "
                Next
                st = st.Remove(0, cnt2) + m3
                x = x + m2.Length * 32
                cnt = cnt + m2.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                ' The bracket branches paint only the local scratch tile, which this method never
                ' copies onto the sheet. They keep gyou2's 11 px and 12 px advances.
                gnokosu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gnokosu.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                x = x + 11
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                gnokosu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gnokosu.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                x = x + 14 - 5 + 3
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                gnokosu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gnokosu.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                x = x + 11
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                gnokosu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gnokosu.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                x = x + 14 - 5 + 3
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                ' & runs are measured with gyou2's 19 px radical and its per-character widths of
                ' 18, 10, 15 and 23 px.
                st = st.Remove(0, 1) + "   "
                cnt2 = st.IndexOf("&")
                m2 = Microsoft.VisualBasic.Left(st, cnt2)
                m3 = ""
                For i = 1 To m2.Length + 2
                    m3 += " "
                Next
                st = st.Remove(0, cnt2) + m3
                x = x + 19
                cnt = cnt + 1
                m5 = m2
                For j = 1 To m2.Length
                    If Microsoft.VisualBasic.Left(m5, 1) >= "a" And Microsoft.VisualBasic.Left(m5, ii) < "{" Then
                        If Microsoft.VisualBasic.Left(m5, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            x = x + 18
                        Else
                            x = x + 18
                        End If
                        cnt = cnt + 1
                    ElseIf Microsoft.VisualBasic.Left(m5, 1) = "^" Then
                        x = x + 10
                        cnt = cnt + 1
                    ElseIf Microsoft.VisualBasic.Left(m5, 1) >= "'" And Microsoft.VisualBasic.Left(m5, 1) < ":" Then
                        x = x + 15
                        cnt = cnt + 1
                    Else
                        x = x + 23
                        cnt = cnt + 1
                    End If
                    m5 = m5.Remove(0, 1)
                Next
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                cnt2 = st.IndexOf("@")
                m2 = Microsoft.VisualBasic.Left(st, cnt2)
                m3 = ""
                For i = 1 To m2.Length + 2
                    m3 += " "
                Next
                st = st.Remove(0, cnt2) + m3

                x = x + m2.Length * 16
                cnt = cnt + m2.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                cnt2 = st.IndexOf("¢")
                m2 = Microsoft.VisualBasic.Left(st, cnt2)
                m3 = ""
                For i = 1 To m2.Length + 2
                    m3 += " "
                Next
                st = st.Remove(0, cnt2) + m3
                If m2.Length = 2 Then

                Else

                End If

                x = x + m2.Length * 16
                cnt = cnt + m2.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then

                x = x + 17
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then

                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then

                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then

                x = x + 12
                cnt = cnt + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                cnt2 = st.IndexOf("/")
                m2 = Microsoft.VisualBasic.Left(st, cnt2)
                st = (st.Remove(0, cnt2 + 1)) + "                   　  "
                cnt2 = st.IndexOf("#")
                m3 = Microsoft.VisualBasic.Left(st, cnt2)
                st = st.Remove(0, cnt2) + "                    　 "
                x = x + 2
                If m2 = "0" Then
                    x = x + 15
                    cnt = cnt + 1
                ElseIf m3 = "1" Then
                    x = x + m2.Length * 15
                    cnt = cnt + m2.ToString.Length
                Else
                    If m2.ToString.Length < m3.ToString.Length Then
                        a3 = (m3.ToString.Length - m2.ToString.Length) * 7
                        a1 = xx + x + 5

                        '3段目の座標
                        a2 = 0
                        a4 = 0
                        aa = 0
                        a = 0
                        For i2 = 0 To m2.Length - 1
                            If m2.Substring(i2, 1) = "√" Then
                                a2 = a1 + 15 + 5
                                a1 = a1 + 15 + 2
                                a = 6
                                aa = 2
                                x2 = a1
                                sosu = m2.Length - m2.IndexOf("√")

                            ElseIf m2.Substring(i2, 1) = "Æ" Then
                                a1 = a1 + 14
                            ElseIf m2.Substring(i2, 1) = "^" Then
                                a1 = a1 + 10
                            Else
                                If m2.Substring(i2, 1) >= "a" And m2.Substring(i2, 1) <= "z" Then

                                Else

                                End If
                                a1 = a1 + 14
                            End If
                            If a = 6 Then
                                If m2.Substring(i2, 1) = "+" Or m2.Substring(i2, 1) = "-" Then
                                    a4 = a1 + 5 - 14
                                End If
                            End If
                        Next

                        If m2.IndexOf("√") > 0 Then

                        End If
                        '以下上段
                        For i = 0 To m3.Length - 1
                            If m3.Substring(i, 1) >= "a" And m3.Substring(i, 1) <= "z" Then

                            ElseIf m3.Substring(i, 1) = "^" Then

                            ElseIf m3.Substring(i, 1) = "ß" Then

                                do2 = True

                            ElseIf m3.Substring(i, 1) = "á" Then

                                do2 = True

                            ElseIf do2 = False Then

                            Else

                            End If
                        Next


                        a = m3.ToString.Length * 13 + 5

                        ' This is the same advance as gyou2 when m3 is longer: a = 13 px per
                        ' character of m3 + 5, and x moves a + 12.
                        x = x + a + 7 + 5
                        cnt = cnt + m3.ToString.Length + 1
                    Else
                        a3 = (m2.ToString.Length - m3.ToString.Length) * 7
                        a1 = xx + x + 5
                        a2 = 0
                        a4 = 0
                        aa = 0
                        a = 0
                        For i2 = 0 To m2.Length - 1
                            If m2.Substring(i2, 1) = "√" Then
                                a2 = a1 + 15 + 5
                                a1 = a1 + 15 + 2
                                a = 6
                                aa = 2
                            ElseIf m2.Substring(i2, 1) = "Æ" Then
                                a1 = a1 + 14
                            ElseIf m2.Substring(i2, 1) = "^" Then
                                a1 = a1 + 10
                            Else
                                If m2.Substring(i2, 1) >= "a" And m2.Substring(i2, 1) <= "z" Then

                                Else

                                End If
                                a1 = a1 + 14
                            End If
                            If a = 6 Then
                                If m2.Substring(i2, 1) = "+" Or m2.Substring(i2, 1) = "-" Then
                                    a4 = a1 + 5 - 14
                                End If
                            End If
                        Next
                        If a = 6 Then
                            a2 = a1 + 5
                            If a2 > a4 And a4 > 0 Then

                            Else

                            End If
                        End If
                        For i = 0 To m3.Length - 1
                            If m3.Substring(i, 1) >= "a" And m3.Substring(i, 1) <= "z" Then

                            ElseIf m3.Substring(i, 1) = "^" Then

                            ElseIf m3.Substring(i, 1) = "ß" Then

                                do2 = True

                            ElseIf m3.Substring(i, 1) = "á" Then

                                do2 = True

                            ElseIf do2 = False Then

                            Else

                            End If
                        Next
                        a1 = m2.ToString.Length * 14 + 5

                        ' This is the same advance as gyou2 when m2 is at least as long: m2's
                        ' length × 14 + 5, plus 7, plus 6 when m2 holds a √.
                        x = x + a1 + 7 + 5 + a - 5
                        cnt = cnt + m2.ToString.Length + 1
                    End If
                End If

            Else

                ' This is the same half-width or full-width test as gyou2: 14 px and one unit, or
                ' 28 px (12 px for °) and two units.
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    x = x + 14
                    cnt = cnt + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If
                    cnt = cnt + 2
                End If

            End If
            ' Wrapping resets x, so an "=" on a wrapped line is measured from that line's own
            ' start, not from the first line's.
            If cnt >= su * 2 Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then

                    st += " "
                    st = st.Remove(0, 1)
                End If
                a2 = x
                cnt = 0
                yy = yy + y
                x = 0
            End If
            st = st.Remove(0, 1)
        Next
        gnokosu.Dispose()
        imgnokosu.Dispose()
        Return i3Iketa
    End Function

    ''' <summary>
    ''' Asks before copying. SetDataObject with True keeps the image on the clipboard after the
    ''' application exits. The image copied is whatever PictureBox1 shows, which Load sets to the
    ''' sheet.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim ret As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
        If ret = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

    ''' <summary>
    ''' Builds the sheet in one pass. It picks the font set, copies Form91's arrays, reads the six
    ''' chosen problem numbers and draws titles and name boxes for both halves. Then it runs the
    ''' block for the layout type in moniti(1). Each block tests a single value, so only one
    ''' matches. Items 1 to 6 go in three rows of two, odd numbers at the left (x = 0) and even
    ''' numbers at the right (x = 650).
    ''' </summary>
    Private Sub Form96_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim i, i2, i3, i4 As Integer
        Dim moniita(6) As Integer
        ' Form91.RadioButton1 chooses the bold set, and gyou2 and GyouIti read fonttype1 to
        ' fonttype4 for every line drawn afterwards.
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
        Dim ii, y, i22 As Integer
        Dim m1, m2, m3, m4, m5 As String
        Dim a, x, x2 As Integer
        Dim m6, m7 As String
        Dim cnt, cnt2 As Integer
        Dim m12, m22, m32, m33, m44, m52, m72, m82, mc, mc2 As String
        ' Copies by index 0 to 100, so Form91's four arrays must each reach index 100. mondai
        ' keeps 121 slots here, but only these are filled.
        For i = 0 To 100
            mondai(i) = Form91.mondai(i)
            moniti(i) = Form91.moniti(i)
            monstkota(i) = Form91.monstkota(i)
            monkotas(i) = Form91.monkotas(i)
        Next
        ' CInt throws InvalidCastException on non-numeric text, so each of the six boxes must hold
        ' a number. Each number n is used as mondai(n), and for several types also as monstkota(n
        ' + 10) and monstkota(n + 20), so n must stay between 0 and 80 to remain inside the
        ' arrays' 0 to 100 range.
        moniita(1) = CInt(Form91.TextBox3.Text)
        moniita(2) = CInt(Form91.TextBox4.Text)
        moniita(3) = CInt(Form91.TextBox5.Text)
        moniita(4) = CInt(Form91.TextBox6.Text)
        moniita(5) = CInt(Form91.TextBox7.Text)
        moniita(6) = CInt(Form91.TextBox8.Text)
        ' Types 2 and 22 are laid out exactly as type 1.
        If moniti(1) = 2 Or moniti(1) = 22 Then
            moniti(1) = 1
        End If
        ' The whole sheet is cleared to white. Everything drawn at a y below 1040 forms the
        ' question half, and the same content drawn again 1040 px lower forms the answer half.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 chooses a numbered heading built from TextBox1, drawn at x = 190.
        ' Otherwise TextBox2's text is the heading, drawn 90 px further left.
        If Form91.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form91.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form91.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        ' RadioButton3 adds a boxed line for year, class, number and name at the top right of each
        ' half.
        If Form91.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        ' y = 70 is the indent of the type-1 answer lines. This x = 1040 is not read by the type-1
        ' block, which adds 1040 itself, and x is reset before the type-4 block.
        y = 70
        x = 1040
        If Form91.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form91.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + 1040)
        Else
            g.DrawString(Form91.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + 1040)
        End If

        If Form91.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + 1040)
            g.DrawRectangle(pen1b, 740, 30 + 1040, 550, 60)
        End If
        ' Type 1: each problem is one string, labelled with the full-width item number (StrConv
        ' Wide turns 3 into ３) and wrapped at 30 full-width characters. Odd i sits at y = 125 × i
        ' + 25 and even i at 125 × i - 100, so items 1 and 2 share y = 150, items 3 and 4 y = 400,
        ' and items 5 and 6 y = 650.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")  " + mondai(moniita(i)), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")  " + mondai(moniita(i)), 30)
                End If
            Next
        End If

        ' In the answer half of type 1, the problem is drawn again, wrapped at 35 characters. Up
        ' to three lines follow, from monstkota(n), (n + 10) and (n + 20), each prefixed with "="
        ' and placed 50, 100 and 150 px below it, 70 px in. Empty entries are skipped without
        ' closing the gap.
        If moniti(1) = 1 Then
            gyou2(0, 90 + 1040, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + 1040 - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")  " + mondai(moniita(i)), 35)

                    If monstkota(moniita(i)) <> "" Then
                        gyou2(y + 650, 125 * i + 1040 - 100 + 50, "=" + monstkota(moniita(i)), 35)
                    End If
                    If monstkota(moniita(i) + 10) <> "" Then
                        gyou2(y + 650, 125 * i + 1040 + 50 - 100 + 50, "=" + monstkota(moniita(i) + 10), 35)
                    End If
                    If monstkota(moniita(i) + 20) <> "" Then
                        gyou2(y + 650, 125 * i + 1040 + 100 - 100 + 50, "=" + monstkota(moniita(i) + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * i + 125 + 1040 - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")  " + mondai(moniita(i)), 35)

                    If monstkota(moniita(i)) <> "" Then
                        gyou2(y, 125 * i + 125 + 1040 - 100 + 50, "=" + monstkota(moniita(i)), 35)
                    End If
                    If monstkota(moniita(i) + 10) <> "" Then
                        gyou2(y, 125 * i + 125 + 1040 + 50 - 100 + 50, "=" + monstkota(moniita(i) + 10), 35)
                    End If
                    If monstkota(moniita(i) + 20) <> "" Then
                        gyou2(y, 125 * i + 125 + 1040 + 100 - 100 + 50, "=" + monstkota(moniita(i) + 20), 35)
                    End If
                End If
            Next
        End If

        x = 0
        ' a lengthens the type-4 rule by 30 px when moniti(10) is 3, and is 0 otherwise.
        If moniti(10) = 3 Then
            a = 30

        Else
            a = 0

        End If


        ' Type 4: mondai(n) must contain two "\" separators. The three parts are placed as m2 at
        ' the top, 140 px in, m4 at 100 px and m5 at 140 px, both 30 px lower, with a rule 72 px
        ' below the item top running from 100 to 280 + a px. A missing separator makes IndexOf
        ' return -1, and Substring then throws.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                m2 = "" : m4 = "" : m5 = ""
                m1 = mondai(moniita(i))
                cnt = m1.IndexOf("\")
                m2 = m1.Substring(0, cnt)
                m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\")
                m4 = m1.Substring(0, cnt)
                m5 = m1.Substring(cnt + 1)

                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gyou2(650 + 100, 125 * i + x - 100 + 30, m4, 15)
                    gyou2(650 + 140, 125 * i + x - 100, m2, 15)
                    gyou2(650 + 140, 125 * i + x - 100 + 30, m5, 15)
                    g.DrawLine(pen1b, 650 + 100, 125 * i + x - 100 + 40 + 15 + 5 + 12, 650 + 100 + 180 + a, 125 * i + x - 100 + 40 + 15 + 5 + 12)
                Else
                    gyou2(0, 125 * i + 125 + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gyou2(100, 125 * i + 125 - 100 + x + 30, m4, 15)
                    gyou2(100 + 40, 125 * i + 125 - 100 + x, m2, 15)
                    gyou2(100 + 40, 125 * i + 125 - 100 + x + 30, m5, 15)
                    g.DrawLine(pen1b, 100, 125 * i + 125 - 100 + 40 + 15 + 5 + 12, 100 + 180 + a, 125 * i + 125 - 100 + 40 + 15 + 5 + 12)
                End If
            Next
        End If


        ' y is reset to 0 and offsets the type-4 answer column. It stays 0 for later types unless
        ' the type-3 or moniti(2) assignments below change it.
        y = 0
        x = 1040
        If moniti(1) = 4 Then
            gyou2(0, 90 + x, mondai(0), 20)

            For i = 1 To 6
                m2 = "" : m4 = "" : m5 = ""
                m1 = mondai(moniita(i))
                cnt = m1.IndexOf("\")
                m2 = m1.Substring(0, cnt)
                m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\")
                m4 = m1.Substring(0, cnt)
                m5 = m1.Substring(cnt + 1)
                If i Mod 2 = 0 Then
                    gyou2(650 + y, 125 * i + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gyou2(650 + y + 100, 125 * i + x - 100 + 30, m4, 15)
                    gyou2(650 + y + 100 + 40, 125 * i + x - 100, m2, 15)
                    gyou2(650 + y + 100 + 40, 125 * i + x - 100 + 30, m5, 15)
                    g.DrawLine(pen1b, 650 + y + 100, 125 * i + x - 100 + 40 + 15 + 5 + 12, 650 + y + 100 + 180 + a, 125 * i + x - 100 + 40 + 15 + 5 + 12)
                    ' The answer half adds monkotas(n) 60 px below the item top, under the rule
                    ' and 140 px in.
                    gyou2(650 + y + 100 + 40, 125 * i + x - 100 + 60, monkotas(moniita(i)), 15)
                Else
                    gyou2(0 + y, 125 * i + 125 + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gyou2(100 + y, 125 * i + 125 - 100 + x + 30, m4, 15)
                    gyou2(100 + y + 40, 125 * i + 125 - 100 + x, m2, 15)
                    gyou2(100 + y + 40, 125 * i + 125 - 100 + x + 30, m5, 15)
                    g.DrawLine(pen1b, 100 + y, 125 * i + x + 125 - 100 + 40 + 15 + 5 + 12, 100 + y + 180 + a, 125 * i + x + 125 - 100 + 40 + 15 + 5 + 12)
                    gyou2(100 + y + 40, 125 * i + x + 125 - 100 + 60, monkotas(moniita(i)), 15)
                End If
            Next
        End If


        '--------------------
        i3 = 0
        ' i3 and i4 hold "=" offsets returned by GyouIti for type 3. i3 comes from the first
        ' answer line and i4 from each later one.
        i4 = 20
        x = 0

        ' The type-3 question half is laid out like type 1, wrapped at 30 characters.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")  " + mondai(moniita(i)), 30)

                Else
                    gyou2(0, 125 * i + 125 + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")  " + mondai(moniita(i)), 30)

                End If
            Next
        End If
        x = 1040
        If moniti(1) = 3 Then
            ' y becomes the left edge of the answer column: 300 for type 3, moved to 350 or 420
            ' when moniti(2) is 2 or 3. The moniti(2) tests run for every type, so they also shift
            ' the answer columns of types 5 to 9, which add y to their x positions.
            y = 300
        End If
        If moniti(2) = 2 Then
            y = 350
        End If
        If moniti(2) = 3 Then
            y = 420
        End If
        If moniti(1) = 3 Then
            gyou2(0, 90 + 1040, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")  " + mondai(moniita(i)), 35)

                    ' The first answer line is drawn on the problem's own row, y px from the left
                    ' of its column, and measured. i3 is the x of its last "=".
                    If monstkota(moniita(i)) <> "" Then
                        gyou2(y + 650, 125 * i + x - 100, monstkota(moniita(i)), 35)
                        i3 = GyouIti(y + 650, 125 * i + x - 100, monstkota(moniita(i)), 35)
                    End If
                    If monstkota(moniita(i) + 10) <> "" Then
                        ' Each further line is measured and shifted by i3 - i4, so its "=" sits
                        ' under the first one; the lines are 50 px apart. Worked example: if the
                        ' first line is "2x+1=7", its "=" is at 14 + 15 + 14 + 14 = 57 px. For a
                        ' second line "x=3", i4 = 15, so that line is drawn 42 px right of y +
                        ' 650.
                        i4 = GyouIti(y + 650, 125 * i + x - 100, monstkota(moniita(i) + 10), 35)
                        gyou2(y + 650 + i3 - i4, 125 * i + x - 100 + 50, monstkota(moniita(i) + 10).ToString, 35)
                    End If
                    If monstkota(moniita(i) + 20) <> "" Then
                        i4 = GyouIti(y + 650, 125 * i + x - 100, monstkota(moniita(i) + 20), 35)
                        gyou2(y + 650 + i3 - i4, 125 * i + x - 100 + 100, monstkota(moniita(i) + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * i + 125 + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")  " + mondai(moniita(i)), 35)

                    If monstkota(moniita(i)) <> "" Then
                        gyou2(y, 125 * i + 125 + x - 100, monstkota(moniita(i)), 35)
                        i3 = GyouIti(y, 125 * i + 125 + x - 100, monstkota(moniita(i)), 35)
                    End If
                    If monstkota(moniita(i) + 10) <> "" Then
                        i4 = GyouIti(y, 125 * i + 125 + x - 100, monstkota(moniita(i) + 10), 35)
                        gyou2(y + i3 - i4, 125 * i + 125 + x - 100 + 50, monstkota(moniita(i) + 10), 35)
                    End If
                    If monstkota(moniita(i) + 20) <> "" Then
                        i4 = GyouIti(y, 125 * i + 125 + x - 100, monstkota(moniita(i) + 20), 35)
                        gyou2(y + i3 - i4, 125 * i + 125 + x - 100 + 100, monstkota(moniita(i) + 20), 35)
                    End If
                End If
            Next
        End If

        '------------------------------------------------------------------------------------------------------------
        x = 0
        ' Type 5: mondai(n) has one "\". Its two parts, m2 and m4, go 55 px apart at 86 + y px
        ' from the column edge, with a 150 px brace at 70 px joining them.
        If moniti(1) = 5 Then
            gyou2(0, 90 + x, mondai(0), 25)
            For i = 1 To 6
                m1 = mondai(moniita(i))
                cnt = m1.IndexOf("\")
                m2 = m1.Substring(0, cnt)
                m4 = m1.Substring(cnt + 1)
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    ' The brace tile lands 10 px left of x = 720 and 3 px above the item top, and
                    ' is 150 px tall, so it spans both lines.
                    gkakko(650 + 70, 125 * i + 10 + x - 100, 150)
                    gyou2(86 + y + 650, 125 * i + x - 100, m2, 20)
                    gyou2(86 + y + 650, 125 * i + x - 100 + 55, m4, 20)

                Else
                    gyou2(0, 125 * i + 125 + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gkakko(70, 125 * i + 125 + 10 + x - 100, 150)
                    gyou2(86 + y, 125 * i + 125 + x - 100, m2, 20)
                    gyou2(86 + y, 125 * i + 125 + x - 100 + 55, m4, 20)
                End If
            Next

            x = 1040
            gyou2(0, 90 + x, mondai(0), 25)
            For i = 1 To 6
                m1 = mondai(moniita(i))
                cnt = m1.IndexOf("\")
                m2 = m1.Substring(0, cnt)
                m4 = m1.Substring(cnt + 1)

                ' Answer parsing for type 5: monkotas(n) splits at one "\" into m6 and m7, shown
                ' as "m6,m7". monstkota(n) splits at four separators into m3, m5, m22, m33 and
                ' m44, so it must contain at least four "\".
                m1 = monkotas(moniita(i))
                cnt = m1.IndexOf("\")
                m6 = m1.Substring(0, cnt)
                m7 = m1.Substring(cnt + 1)

                m1 = monstkota(moniita(i))
                cnt = m1.IndexOf("\")
                m3 = m1.Substring(0, cnt)
                m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\")
                m5 = m1.Substring(0, cnt)
                m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\")
                m22 = m1.Substring(0, cnt)
                m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\")
                m33 = m1.Substring(0, cnt)
                m44 = m1.Substring(cnt + 1)

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 125 * i + x - 100, "(10)", 35)
                    Else
                        gyou2(650, 125 * i + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    End If
                    gkakko(650 + 70, 125 * i + 10 + x - 100, 150)
                    gyou2(86 + y + 650, 125 * i + x - 100, m2, 20)
                    gyou2(86 + y + 650, 125 * i + x - 100 + 55, m4, 20)
                    gyou2(86 + y + 650 + 0 + 400, 125 * i + x - 100 + 210, m6 + "," + m7, 20)

                    ' m3 sits 220 px in. m22 goes 30 px lower at the same x, with m5 20 px to its
                    ' left on that line. m33 goes 60 px down. The rule 70 px down runs from 200 to
                    ' 400 px, and the monkotas pair sits 210 px down at 400 px.
                    gyou2(86 + y + 650 + 220, 125 * i + x - 100, m3, 20)
                    gyou2(86 + y + 650 + 220, 125 * i + x - 100 + 30, m22, 20)
                    gyou2(86 + y + 650 + 200, 125 * i + x - 100 + 30, m5, 20)
                    gyou2(86 + y + 650 + 220, 125 * i + x - 100 + 60, m33, 20)
                    ' m44 is shown 90 px down only when it differs from m33 with m33's surrounding
                    ' spaces trimmed.
                    If m33.Trim <> m44 Then
                        gyou2(86 + y + 650 + 250 + 70, 125 * i + x - 100 + 90, m44, 20)
                    End If

                    ' monstkota(n + 10) and monstkota(n + 20) are drawn whole, 120 and 150 px
                    ' down, at 250 and 320 px.
                    gyou2(86 + y + 650 + 250, 125 * i + x - 100 + 120, monstkota(moniita(i) + 10), 20)
                    gyou2(86 + y + 650 + 250 + 70, 125 * i + x - 100 + 150, monstkota(moniita(i) + 20), 20)
                    g.DrawLine(pen1b, 86 + y + 650 + 200, 125 * i + x - 100 + 70, 86 + y + 650 + 400, 125 * i + x - 100 + 70)

                Else
                    gyou2(0, 125 * i + 125 + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gkakko(70, 125 * i + 125 + 10 + x - 100, 150)
                    gyou2(86 + y, 125 * i + 125 + x - 100, m2, 20)
                    gyou2(86 + y, 125 * i + 125 + x - 100 + 55, m4, 20)
                    gyou2(86 + y + 0 + 400, 125 * i + 125 + x - 100 + 210, m6 + "," + m7, 20)

                    gyou2(86 + y + 220, 125 * i + 125 + x - 100, m3, 20)
                    gyou2(86 + y + 220, 125 * i + 125 + x - 100 + 30, m22, 20)
                    gyou2(86 + y + 200, 125 * i + 125 + x - 100 + 30, m5, 20)
                    gyou2(86 + y + 220, 125 * i + 125 + x - 100 + 60, m33, 20)
                    If m33.Trim <> m44 Then
                        gyou2(86 + y + 250 + 70, 125 * i + 125 + x - 100 + 90, m44, 20)
                    End If

                    gyou2(86 + y + 250, 125 * i + 125 + x - 100 + 120, monstkota(moniita(i) + 10), 20)
                    gyou2(86 + y + 250 + 70, 125 * i + 125 + x - 100 + 150, monstkota(moniita(i) + 20), 20)
                    g.DrawLine(pen1b, 86 + y + 200, 125 * i + 125 + x - 100 + 70, 86 + y + 400, 125 * i + 125 + x - 100 + 70)
                End If
            Next
        End If

        ' Type 6: the question half is laid out like type 5. x is 0 here, because only the type-5
        ' block sets it to 1040, and that block cannot run in the same call.
        If moniti(1) = 6 Then
            gyou2(0, 90 + x, mondai(0), 25)
            For i = 1 To 6
                m1 = mondai(moniita(i))
                cnt = m1.IndexOf("\")
                m2 = m1.Substring(0, cnt)
                m4 = m1.Substring(cnt + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 125 * i + x - 100, "(10)", 35)
                    Else
                        gyou2(650, 125 * i + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    End If
                    gkakko(650 + 70, 125 * i + 10 + x - 100, 150)
                    gyou2(86 + y + 650, 125 * i + x - 100, m2, 20)
                    gyou2(86 + y + 650, 125 * i + x - 100 + 55, m4, 20)

                Else
                    gyou2(0, 125 * i + 125 + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gkakko(70, 125 * i + 125 + 10 + x - 100, 150)
                    gyou2(86 + y, 125 * i + 125 + x - 100, m2, 20)
                    gyou2(86 + y, 125 * i + 125 + x - 100 + 55, m4, 20)
                End If
            Next

            x = 1040
            gyou2(0, 90 + x, mondai(0), 25)
            For i = 1 To 6
                m1 = mondai(moniita(i))
                cnt = m1.IndexOf("\")
                m2 = m1.Substring(0, cnt)
                m4 = m1.Substring(cnt + 1)

                m1 = monkotas(moniita(i))
                cnt = m1.IndexOf("\")
                m6 = m1.Substring(0, cnt)
                m7 = m1.Substring(cnt + 1)

                ' monstkota(n) splits at two "\" into m3, m5 and m44, so it must contain at least
                ' two separators.
                m1 = monstkota(moniita(i))
                cnt = m1.IndexOf("\")
                m3 = m1.Substring(0, cnt)
                m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\")
                m5 = m1.Substring(0, cnt)
                m44 = m1.Substring(cnt + 1)


                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 125 * i + x - 100, "(10)", 35)
                    Else
                        gyou2(650, 125 * i + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    End If
                    gkakko(650 + 70, 125 * i + 10 + x - 100, 150)
                    gyou2(86 + y + 650, 125 * i + x - 100, m2, 20)
                    gyou2(86 + y + 650, 125 * i + x - 100 + 55, m4, 20)
                    gyou2(86 + y + 650 + 0 + 400, 125 * i + x - 100 + 130, m6 + "," + m7, 20)
                    gyou2(86 + y + 650 + 220, 125 * i + x - 100, m3, 20)
                    ' cnt and cnt2 are reused for "=" offsets: m5 and m44 are shifted by cnt -
                    ' cnt2 so their "=" signs line up under m3's. The yy passed to GyouIti does
                    ' not affect its result, so the differing second arguments in the two columns
                    ' measure the same way.
                    cnt = GyouIti(86 + y + 650 + 220, 125 * i + x - 100, m3, 20)
                    cnt2 = GyouIti(86 + y + 650 + 220, 125 * i + x - 100, m5, 20)
                    gyou2(86 + y + 650 + 220 + cnt - cnt2, 125 * i + x - 100 + 30, m5, 20)
                    cnt2 = GyouIti(86 + y + 650 + 220, 125 * i + x - 100 + 60, m44, 20)
                    gyou2(86 + y + 650 + 220 + cnt - cnt2, 125 * i + x - 100 + 60, m44, 20)
                    ' monstkota(n + 10) is drawn without alignment, 90 px down at 220 px. The
                    ' monkotas pair goes 130 px down at 400 px.
                    gyou2(86 + y + 650 + 220, 125 * i + x - 100 + 90, monstkota(moniita(i) + 10), 20)
                Else
                    gyou2(0, 125 * i + 125 + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gkakko(70, 125 * i + 125 + 10 + x - 100, 150)
                    gyou2(86 + y, 125 * i + 125 + x - 100, m2, 20)
                    gyou2(86 + y, 125 * i + 125 + x - 100 + 55, m4, 20)
                    gyou2(86 + y + 0 + 400, 125 * i + 125 + x - 100 + 130, m6 + "," + m7, 20)
                    gyou2(86 + y + 220, 125 * i + 125 + x - 100, m3, 20)
                    cnt = GyouIti(86 + y + 220, 125 * i + x - 100, m3, 20)
                    cnt2 = GyouIti(86 + y + 220, 125 * i + x - 100 + 125 + 30, m5, 20)
                    gyou2(86 + y + 220 + cnt - cnt2, 125 * i + 125 + x - 100 + 30, m5, 20)
                    cnt2 = GyouIti(86 + y + 220, 125 * i + x - 100 + 125 + 60, m44, 20)
                    gyou2(86 + y + 220 + cnt - cnt2, 125 * i + 125 + x - 100 + 60, m44, 20)
                    gyou2(86 + y + 220, 125 * i + 125 + x - 100 + 90, monstkota(moniita(i) + 10), 20)
                End If
            Next
        End If

        '---------------------------------------------------------------------------------------------------
        If moniti(1) = 7 Then
            ' Type 7: the question half is laid out like type 5. The answer half shows two stacked
            ' blocks, from monstkota(n) and monstkota(n + 10), and each string must contain at
            ' least four "\" separators.
            gyou2(0, 90 + x, mondai(0), 25)
            For i = 1 To 6
                m1 = mondai(moniita(i))
                cnt = m1.IndexOf("\")
                m2 = m1.Substring(0, cnt)
                m4 = m1.Substring(cnt + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 125 * i + x - 100, "(10)", 35)
                    Else
                        gyou2(650, 125 * i + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    End If
                    gkakko(650 + 70, 125 * i + 10 + x - 100, 150)
                    gyou2(86 + y + 650, 125 * i + x - 100, m2, 20)
                    gyou2(86 + y + 650, 125 * i + x - 100 + 55, m4, 20)
                Else
                    gyou2(0, 125 * i + 125 + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gkakko(70, 125 * i + 125 + 10 + x - 100, 150)
                    gyou2(86 + y, 125 * i + 125 + x - 100, m2, 20)
                    gyou2(86 + y, 125 * i + 125 + x - 100 + 55, m4, 20)
                End If
            Next

            x = 1040
            gyou2(0, 90 + x, mondai(0), 25)
            For i = 1 To 6
                m1 = mondai(moniita(i))
                cnt = m1.IndexOf("\")
                m2 = m1.Substring(0, cnt)
                m4 = m1.Substring(cnt + 1)

                m1 = monkotas(moniita(i))
                cnt = m1.IndexOf("\")
                m6 = m1.Substring(0, cnt)
                m7 = m1.Substring(cnt + 1)

                m1 = monstkota(moniita(i))
                cnt = m1.IndexOf("\")
                m3 = m1.Substring(0, cnt)
                m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\")
                m5 = m1.Substring(0, cnt)
                m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\")
                m22 = m1.Substring(0, cnt)
                m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\")
                m33 = m1.Substring(0, cnt)
                m44 = m1.Substring(cnt + 1)

                m1 = monstkota(moniita(i) + 10)
                cnt = m1.IndexOf("\")
                m52 = m1.Substring(0, cnt)
                m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\")
                m32 = m1.Substring(0, cnt)
                m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\")
                m72 = m1.Substring(0, cnt)
                m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\")
                m82 = m1.Substring(0, cnt)
                m12 = m1.Substring(cnt + 1)
                ' monstkota(n + 20) is optional. When present, it needs one "\", and its two parts
                ' go under the problem at 130 and 160 px down. When empty, both parts are "" and
                ' gyou2 draws nothing for them.
                If monstkota(moniita(i) + 20) <> "" Then
                    m1 = monstkota(moniita(i) + 20)
                    cnt = m1.IndexOf("\")
                    mc = m1.Substring(0, cnt)
                    mc2 = m1.Substring(cnt + 1)
                Else
                    mc = ""
                    mc2 = ""
                End If
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gkakko(650 + 70, 125 * i + 10 + x - 100, 150)
                    gyou2(86 + y + 650, 125 * i + x - 100, m2, 20)
                    gyou2(86 + y + 650, 125 * i + x - 100 + 55, m4, 20)
                    ' Each block puts its first part 220 px in, its second and third parts on the
                    ' next line at 220 and 200 px, its fourth part 60 px down and its fifth 250 px
                    ' further right and 20 px higher. The rules 70 and 170 px down run from 200 to
                    ' 450 px, and the blocks are 100 px apart.
                    gyou2(86 + y + 650 + 0 + 350, 125 * i + x - 100 + 200, m6 + "," + m7, 20)

                    gyou2(86 + y + 650 + 220, 125 * i + x - 100, m3, 20)
                    gyou2(86 + y + 650 + 220, 125 * i + x - 100 + 30, m5, 20)
                    gyou2(86 + y + 650 + 200, 125 * i + x - 100 + 30, m22, 20)
                    gyou2(86 + y + 650 + 220, 125 * i + x - 100 + 60, m33, 20)

                    gyou2(86 + y + 650 + 220 + 250, 125 * i + x - 100 + 60 - 20, m44, 20)
                    g.DrawLine(pen1b, 86 + y + 650 + 200, 125 * i + x - 100 + 70, 86 + y + 650 + 450, 125 * i + x - 100 + 70)
                    gyou2(86 + y + 650 + 220, 125 * i + x - 100 + 100, m52, 20)
                    gyou2(86 + y + 650 + 220, 125 * i + x - 100 + 130, m32, 20)
                    gyou2(86 + y + 650 + 200, 125 * i + x - 100 + 130, m72, 20)
                    gyou2(86 + y + 650 + 220, 125 * i + x - 100 + 160, m82, 20)

                    gyou2(86 + y + 650 + 220 + 250, 125 * i + x - 100 + 160 - 20, m12, 20)
                    g.DrawLine(pen1b, 86 + y + 650 + 200, 125 * i + x - 100 + 170, 86 + y + 650 + 450, 125 * i + x - 100 + 170)
                    gyou2(86 + y + 650, 125 * i + x - 100 + 130, mc, 20)
                    gyou2(86 + y + 650, 125 * i + x - 100 + 160, mc2, 20)
                Else
                    gyou2(0, 125 * i + 125 + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gkakko(70, 125 * i + 125 + 10 + x - 100, 150)
                    gyou2(86 + y, 125 * i + 125 + x - 100, m2, 20)
                    gyou2(86 + y, 125 * i + 125 + x - 100 + 55, m4, 20)
                    gyou2(86 + y + 350, 125 * i + 125 + x - 100 + 200, m6 + "," + m7, 20)
                    gyou2(86 + y + 220, 125 * i + 125 + x - 100, m3, 20)
                    gyou2(86 + y + 220, 125 * i + 125 + x - 100 + 30, m5, 20)
                    gyou2(86 + y + 200, 125 * i + 125 + x - 100 + 30, m22, 20)
                    gyou2(86 + y + 220, 125 * i + 125 + x - 100 + 60, m33, 20)

                    gyou2(86 + y + 220 + 250, 125 * i + 125 + x - 100 + 60 - 20, m44, 20)
                    g.DrawLine(pen1b, 86 + y + 200, 125 * i + 125 + x - 100 + 70, 86 + y + 450, 125 * i + 125 + x - 100 + 70)
                    gyou2(86 + y + 220, 125 * i + 125 + x - 100 + 100, m52, 20)
                    gyou2(86 + y + 220, 125 * i + 125 + x - 100 + 130, m32, 20)
                    gyou2(86 + y + 200, 125 * i + 125 + x - 100 + 130, m72, 20)
                    gyou2(86 + y + 220, 125 * i + 125 + x - 100 + 160, m82, 20)

                    gyou2(86 + y + 220 + 250, 125 * i + 125 + x - 100 + 160 - 20, m12, 20)
                    g.DrawLine(pen1b, 86 + y + 200, 125 * i + 125 + x - 100 + 170, 86 + y + 450, 125 * i + 125 + x - 100 + 170)
                    gyou2(86 + y, 125 * i + 125 + x - 100 + 130, mc, 20)
                    gyou2(86 + y, 125 * i + 125 + x - 100 + 160, mc2, 20)
                End If
            Next
        End If
        '---------------------------
        '------------------------------------------------------------------------------------------------------------
        If moniti(1) = 8 Then
            ' Type 8: the parsing matches type 7, including the four-separator requirement on
            ' monstkota(n) and monstkota(n + 10). The blocks sit 100 px further right (320 and 300
            ' px), and the rules run from 300 to 550 px.
            gyou2(0, 90 + x, mondai(0), 25)
            For i = 1 To 6
                m1 = mondai(moniita(i))
                cnt = m1.IndexOf("\")
                m2 = m1.Substring(0, cnt)
                m4 = m1.Substring(cnt + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 125 * i + x - 100, "(10)", 35)
                    Else
                        gyou2(650, 125 * i + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    End If
                    gkakko(650 + 70, 125 * i + 10 + x - 100, 150)
                    gyou2(86 + y + 650, 125 * i + x - 100, m2, 20)
                    gyou2(86 + y + 650, 125 * i + x - 100 + 55, m4, 20)

                Else
                    gyou2(0, 125 * i + 125 + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gkakko(70, 125 * i + 125 + 10 + x - 100, 150)
                    gyou2(86 + y, 125 * i + 125 + x - 100, m2, 20)
                    gyou2(86 + y, 125 * i + 125 + x - 100 + 55, m4, 20)
                End If
            Next

            x = 1040
            gyou2(0, 90 + x, mondai(0), 25)
            For i = 1 To 6
                m1 = mondai(moniita(i))
                cnt = m1.IndexOf("\")
                m2 = m1.Substring(0, cnt)
                m4 = m1.Substring(cnt + 1)

                m1 = monkotas(moniita(i))
                cnt = m1.IndexOf("\")
                m6 = m1.Substring(0, cnt)
                m7 = m1.Substring(cnt + 1)

                m1 = monstkota(moniita(i))
                cnt = m1.IndexOf("\")
                m3 = m1.Substring(0, cnt)
                m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\")
                m5 = m1.Substring(0, cnt)
                m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\")
                m22 = m1.Substring(0, cnt)
                m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\")
                m33 = m1.Substring(0, cnt)
                m44 = m1.Substring(cnt + 1)

                m1 = monstkota(moniita(i) + 10)
                cnt = m1.IndexOf("\")
                m52 = m1.Substring(0, cnt)
                m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\")
                m32 = m1.Substring(0, cnt)
                m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\")
                m72 = m1.Substring(0, cnt)
                m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\")
                m82 = m1.Substring(0, cnt)
                m12 = m1.Substring(cnt + 1)
                If monstkota(moniita(i) + 20) <> "" Then
                    m1 = monstkota(moniita(i) + 20)
                    cnt = m1.IndexOf("\")
                    mc = m1.Substring(0, cnt)
                    mc2 = m1.Substring(cnt + 1)
                Else
                    mc = ""
                    mc2 = ""
                End If
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gkakko(650 + 70, 125 * i + 10 + x - 100, 150)
                    gyou2(86 + y + 650, 125 * i + x - 100, m2, 20)
                    gyou2(86 + y + 650, 125 * i + x - 100 + 55, m4, 20)
                    gyou2(86 + y + 650 + 0 + 350, 125 * i + x - 100 + 200, m6 + "," + m7, 20)

                    gyou2(86 + y + 650 + 320, 125 * i + x - 100, m3, 20)
                    gyou2(86 + y + 650 + 320, 125 * i + x - 100 + 30, m5, 20)
                    gyou2(86 + y + 650 + 300, 125 * i + x - 100 + 30, m22, 20)
                    gyou2(86 + y + 650 + 320, 125 * i + x - 100 + 60, m33, 20)


                    g.DrawLine(pen1b, 86 + y + 650 + 300, 125 * i + x - 100 + 70, 86 + y + 650 + 550, 125 * i + x - 100 + 70)
                    gyou2(86 + y + 650 + 320, 125 * i + x - 100 + 100, m52, 20)
                    gyou2(86 + y + 650 + 320, 125 * i + x - 100 + 130, m32, 20)
                    gyou2(86 + y + 650 + 300, 125 * i + x - 100 + 130, m72, 20)
                    gyou2(86 + y + 650 + 320, 125 * i + x - 100 + 160, m82, 20)

                    g.DrawLine(pen1b, 86 + y + 650 + 300, 125 * i + x - 100 + 170, 86 + y + 650 + 550, 125 * i + x - 100 + 170)
                    gyou2(86 + y + 650, 125 * i + x - 100 + 130, mc, 20)
                    gyou2(86 + y + 650, 125 * i + x - 100 + 160, mc2, 20)
                Else
                    gyou2(0, 125 * i + 125 + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gkakko(70, 125 * i + 125 + 10 + x - 100, 150)
                    gyou2(86 + y, 125 * i + 125 + x - 100, m2, 20)
                    gyou2(86 + y, 125 * i + 125 + x - 100 + 55, m4, 20)
                    gyou2(86 + y + 350, 125 * i + 125 + x - 100 + 200, m6 + "," + m7, 20)
                    gyou2(86 + y + 320, 125 * i + 125 + x - 100, m3, 20)
                    gyou2(86 + y + 320, 125 * i + 125 + x - 100 + 30, m5, 20)
                    gyou2(86 + y + 300, 125 * i + 125 + x - 100 + 30, m22, 20)
                    gyou2(86 + y + 320, 125 * i + 125 + x - 100 + 60, m33, 20)


                    g.DrawLine(pen1b, 86 + y + 300, 125 * i + 125 + x - 100 + 70, 86 + y + 550, 125 * i + 125 + x - 100 + 70)
                    gyou2(86 + y + 320, 125 * i + 125 + x - 100 + 100, m52, 20)
                    gyou2(86 + y + 320, 125 * i + 125 + x - 100 + 130, m32, 20)
                    gyou2(86 + y + 300, 125 * i + 125 + x - 100 + 130, m72, 20)
                    gyou2(86 + y + 320, 125 * i + 125 + x - 100 + 160, m82, 20)

                    g.DrawLine(pen1b, 86 + y + 300, 125 * i + 125 + x - 100 + 170, 86 + y + 550, 125 * i + 125 + x - 100 + 170)
                    gyou2(86 + y, 125 * i + 125 + x - 100 + 130, mc, 20)
                    gyou2(86 + y, 125 * i + 125 + x - 100 + 160, mc2, 20)
                End If
            Next
        End If
        '-----------------------------------------------------------------
        If moniti(1) = 9 Then
            ' Type 9 resets x itself. The answer half's instruction line wraps at 20 full-width
            ' characters, against 25 in the question half.
            x = 0

            gyou2(0, 90 + x, mondai(0), 25)
            For i = 1 To 6
                m1 = mondai(moniita(i))
                cnt = m1.IndexOf("\")
                m2 = m1.Substring(0, cnt)
                m4 = m1.Substring(cnt + 1)
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gkakko(650 + 70, 125 * i + 10 + x - 100, 150)
                    gyou2(86 + y + 650, 125 * i + x - 100, m2, 20)
                    gyou2(86 + y + 650, 125 * i + x - 100 + 55, m4, 20)

                Else
                    gyou2(0, 125 * i + 125 + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gkakko(70, 125 * i + 125 + 10 + x - 100, 150)
                    gyou2(86 + y, 125 * i + 125 + x - 100, m2, 20)
                    gyou2(86 + y, 125 * i + 125 + x - 100 + 55, m4, 20)
                End If
            Next
            x = 1040
            '+++++++++++++++++++++++++++++++++++++++++
            gyou2(0, 90 + x, mondai(0), 20)
            For i = 1 To 6
                ' Answers for type 9: monkotas(n) splits into m6 and m7, and monstkota(n) splits
                ' at two "\" into m3, m5 and m52. monstkota(n + 10) and monstkota(n + 20) are used
                ' whole.
                m1 = mondai(moniita(i)) : cnt = m1.IndexOf("\") : m2 = m1.Substring(0, cnt)
                m4 = m1.Substring(cnt + 1) : m1 = monkotas(moniita(i)) : cnt = m1.IndexOf("\")
                m6 = m1.Substring(0, cnt) : m7 = m1.Substring(cnt + 1) : m1 = monstkota(moniita(i))
                cnt = m1.IndexOf("\") : m3 = m1.Substring(0, cnt) : m1 = m1.Substring(cnt + 1)
                cnt = m1.IndexOf("\") : m5 = m1.Substring(0, cnt) : m52 = m1.Substring(cnt + 1)
                m12 = monstkota(moniita(i) + 10)
                m22 = monstkota(moniita(i) + 20)

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 125 * i + x - 100, "(10)", 35)
                    Else
                        gyou2(650, 125 * i + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    End If
                    gkakko(650 + 70, 125 * i + 10 + x - 100, 150)
                    gyou2(86 + y + 650, 125 * i + x - 100, m2, 20)
                    gyou2(86 + y + 650, 125 * i + x - 100 + 55, m4, 20)

                    gyou2(86 + y + 650 + 160, 125 * i + x - 100, m3, 20)
                    ' m3 is measured with su = 20, and m5 and m52 with su = 35. The offsets still
                    ' match, because su only decides wrapping, unless a line wraps before its "=".
                    ' m52 is drawn with " ," appended.
                    cnt = GyouIti(86 + y + 650 + 160, 125 * i + x - 100, m3, 20)
                    cnt2 = GyouIti(86 + y + 650 + 160, 125 * i + x - 100 + 50, m5, 35)
                    gyou2(86 + y + 650 + cnt - cnt2 + 160, 125 * i + x - 100 + 50, m5, 35)
                    cnt2 = GyouIti(86 + y + 650 + 160, 125 * i + x - 100 + 100, m52, 35)
                    gyou2(86 + y + 650 + cnt - cnt2 + 160, 125 * i + x - 100 + 100, m52 + " ,", 35)

                    ' The column at 350 px holds monstkota(n + 10), monstkota(n + 20) and "m6,m7",
                    ' placed 50 px apart.
                    gyou2(86 + y + 650 + 350, 125 * i + x - 100 + 50, m12, 35)
                    gyou2(86 + y + 650 + 350, 125 * i + x - 100 + 100, m22, 35)
                    gyou2(86 + y + 650 + 350, 125 * i + x - 100 + 150, m6 + "," + m7, 35)


                Else
                    gyou2(0, 125 * i + 125 + x - 100, "(" + StrConv(i.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gkakko(70, 125 * i + 125 + 10 + x - 100, 150)
                    gyou2(86 + y, 125 * i + 125 + x - 100, m2, 20)
                    gyou2(86 + y, 125 * i + 125 + x - 100 + 55, m4, 20)

                    gyou2(86 + y + 160, 125 * i + 125 + x - 100, m3, 20)
                    cnt = GyouIti(86 + y + 160, 125 * i + 125 + x - 100, m3, 20)
                    cnt2 = GyouIti(86 + y + 160, 125 * i + 125 + x - 100 + 50, m5, 35)
                    gyou2(86 + y + cnt - cnt2 + 160, 125 * i + 125 + x - 100 + 50, m5, 35)
                    cnt2 = GyouIti(86 + y + 160, 125 * i + 125 + x - 100 + 100, m52, 35)
                    gyou2(86 + y + cnt - cnt2 + 160, 125 * i + 125 + x - 100 + 100, m52 + " ,", 35)

                    gyou2(86 + y + 350, 125 * i + 125 + x - 100 + 50, m12, 35)
                    gyou2(86 + y + 350, 125 * i + 125 + x - 100 + 100, m22, 35)
                    gyou2(86 + y + 350, 125 * i + 125 + x - 100 + 150, m6 + "," + m7, 35)
                End If
            Next


        End If
        ' The sheet is shown only here, after every block has drawn. pd_PrintPage and
        ' PictureBox1_Click both read it from PictureBox1.
        PictureBox1.Image = img
    End Sub
End Class
