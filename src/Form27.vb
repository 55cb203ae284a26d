' Composes a worksheet on one 1310x1940 bitmap from data copied out of Form21 when the form loads.
' The questions sit in the upper part and the same questions with their answers sit 1040 px lower;
' the result is shown in PictureBox1 for printing or copying to the clipboard. Text reaches the
' bitmap through gyou2, which walks a string one character at a time, turns marker characters into
' superscripts, roots, fractions, tall brackets and italic letters, and wraps lines by a width
' budget. gyou23 renders the same markup onto img3, and kakko and gkakko draw stretched braces.
' Form27_Load picks fonttype1 to fonttype4 before its first gyou2 call and sets PictureBox1.Image
' as its last step, and printing and copying both read that image.
Imports System.Drawing.Printing
Public Class Form27

    ''' <summary>
    ''' Returns the Shift_JIS byte count of the string. gyou2 and gyou23 compare it with the
    ''' character count to tell a one-byte (half-width) character from a two-byte (full-width) one,
    ''' so "A" gives 1 and "あ" gives 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, so ("abcdef", 2) gives "ef". A length larger than the
    ''' string returns the whole string. A negative length makes Substring throw, because the start
    ''' index passes the end.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring((stTarget.Length - iLength))
        Else
            Return stTarget
        End If
    End Function

    '文字列の先頭から指定数値分切り出す
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' A length larger than the string returns it unchanged, so ("abc", 5) gives "abc". A
        ' negative length reaches Substring and throws ArgumentOutOfRangeException.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' Page bitmap holding both halves: the question sheet from y 0 and the answer sheet from y
    ''' 1040 (sonata in Form27_Load). It becomes PictureBox1.Image and is therefore what gets
    ''' printed and copied.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    ''' <summary>
    ''' Drawing surface for img, used by gyou2, gkakko and Form27_Load.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' Inside gyou2, gyou23, kakko and gkakko, a local g2 of the same name hides this field. Those
    ''' routines therefore draw their glyph tiles on their own temporary bitmaps, not on img2.
    ''' </summary>
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 and g3 are the drawing target of gyou23 and kakko, a 300 px wide surface.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Two font sets live here, and Form27_Load copies one of them into fonttype1 to fonttype4:
    ''' bold (fntb, fnttb, fntccb, fntTaitol2) or regular (fnt, fntt, fntcc, fntTaitol1). Some fonts
    ''' are used directly by the renderers instead, such as fnti for "$" chunks and fnt for the root
    ''' sign.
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
    ''' Copies of Form21's question data, filled for indices 0 to 100 in Form27_Load; mondai has 121
    ''' slots, so 101 to 120 stay Nothing. moniti(1) picks the layout and moniti(10) the
    ''' fraction-bar width. mondai holds the question text, monstkota the "=" lines of the answer
    ''' half, and monkotas the text under the rule in the fraction layout.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Chosen in Form27_Load: fonttype1 for body text, fonttype2 for small digits, fonttype3 for
    ''' italic letters and fonttype4 for titles. They are Nothing until then, and DrawString rejects
    ''' a Nothing font, so the renderers must not run before Load has set them.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Prints the current PictureBox1 image. The PrintDocument's PrintPage event is routed to
    ''' pd_PrintPage, then the printer dialog and the page-setup dialog are shown in turn. Print
    ''' runs only when both return OK, so cancelling either one prints nothing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        '印刷ドキュメントを一つ作成
        Dim pd As New PrintDocument
        '印刷するときに呼ばれるイベントハンドラを追加
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        ' Binding the dialog to pd makes the printer chosen there the one pd prints to.
        Dim dlg As New PrintDialog 'プリントダイアグラムを表示するときの色々な設定が行える（インスタンス化）
        dlg.Document = pd 'PrintDocumentのインスタンスをセットする
        '印刷ページを設定するための画面を表示する
        Dim dlg_ As New PageSetupDialog
        dlg_.Document = pd
        ' Margins are in hundredths of an inch, so 150 presets 1.5 inches on each of the four
        ' sides before the page-setup dialog shows them. The user may still change them, and
        ' pd_PrintPage fits the image into whatever MarginBounds results.
        dlg_.PageSettings.Margins.Top = 150
        dlg_.PageSettings.Margins.Bottom = 150
        dlg_.PageSettings.Margins.Right = 150
        dlg_.PageSettings.Margins.Left = 150
        'プリンター選択画面を表示する（非表示にしても可）
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'ページ設定画面を表示する
            If dlg_.ShowDialog() = Windows.Forms.DialogResult.OK Then
                '印刷を行う（「PrintPage」イベント発生）
                pd.Print()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Scales the whole two-page image to fit the margin rectangle, keeping its aspect ratio, so
    ''' one printed sheet always holds both pages.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As PrintPageEventArgs)
        '余白の内側に描画範囲を決定
        Dim r As Rectangle = e.MarginBounds
        ' PictureBox1.Image is read without a check. It is set at the end of Form27_Load, so
        ' printing relies on the form having loaded.
        Dim pimg As Image = PictureBox1.Image
        ' VB's / on two integers yields a Double, so the ratios are not truncated. Example:
        ' MarginBounds of 650x900 and the 1310x1940 image give min(0.496, 0.464) = 0.464. The
        ' image then prints at about 608x900 from the margin's top-left corner.
        Dim scale As Double = Math.Min(r.Width / pimg.Width, r.Height / pimg.Height)
        r = New Rectangle(r.X, r.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        '描画範囲に画像を描画
        e.Graphics.DrawImage(PictureBox1.Image, r)

        '一ページで印刷が終わる
        e.HasMorePages = False
    End Sub


    ''' <summary>
    ''' Draws "{" in fntc on a 30x60 white tile, then stretches the tile onto g3 at (xx-10, yy-13)
    ''' with width 30 and height bai. A bai of 120 doubles the glyph's height so the brace can span
    ''' several lines. The white tile also blanks whatever lay beneath that rectangle.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim bmp As Bitmap
        bmp = New Bitmap(30, 60)
        Dim g2 As Graphics
        g2 = Graphics.FromImage(bmp)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(bmp, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        bmp.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the same tall brace as kakko, but onto g, the page bitmap. The temporary tile and its
    ''' Graphics are disposed before returning.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)

        Dim bmp As Bitmap
        bmp = New Bitmap(30, 60)
        Dim g2 As Graphics
        g2 = Graphics.FromImage(bmp)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(bmp, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        bmp.Dispose()

    End Sub

    ''' <summary>
    ''' Renders one markup string at (xx, yy) on g and wraps it. kisuu is the x advance in pixels
    ''' from xx, and gousuu is a width count in half-width units. A line breaks once gousuu reaches
    ''' 2*su or kisuu passes 27*su; with su = 20 that is 40 units or beyond 540 px. The For bound is
    ''' fixed at the starting length, and each pass removes the first character at the end of the
    ''' body. Multi-character tokens therefore append spaces to st so enough characters remain for
    ''' the passes left; the padding draws as blank space.
    ''' </summary>
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim gousuu, yy2, kan, kisuu, csu, CSU2, hnp, k1, k2, hanu, hnp2 As Integer
        Dim wa, bu As String
        Dim bmp As Bitmap
        Dim sho As Integer
        Dim jh, jsb As String
        ' 50x100 scratch tile for brackets. It is drawn at 50x200, twice its height, so a bracket
        ' spans both rows of a fraction.
        bmp = New Bitmap(50, 100)
        Dim g2 As Graphics = Graphics.FromImage(bmp)
        Dim nsu As Integer
        Dim zen As Boolean = False
        Dim matu As String
        ' Line pitch: each wrap moves yy down 40 px. The 12 px added to yy shifts the first line
        ' down as well.
        kan = 40
        yy = 12 + yy
        kisuu = 0
        gousuu = 0
        Dim zx, zx2 As Integer

        For iii As Integer = 1 To st.Length '文字数分繰り返し

            ' "Þ" and "Ý" draw nothing and take no width; they only switch zen on and off. zen
            ' lowers plain denominator characters by 4 px (yy-8 instead of yy-12) and stays set
            ' for the rest of the call; "ß" and "á" also turn it on.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                zen = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                zen = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, iii) < "{" Then
                'english
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + kisuu, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    kisuu += 22
                Else
                    kisuu += 15
                End If
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                sho = st.IndexOf("$")
                jh = Microsoft.VisualBasic.Left(st, sho)
                jsb = ""
                For i As Integer = 1 To jh.Length + 2 Step 1
                    jsb = jsb + " "
                Next
                st = st.Remove(0, sho) + jsb
                g.DrawString(jh, fnti, Brushes.Black, xx + kisuu + 3, yy)
                kisuu = kisuu + jh.Length * 32
                gousuu = gousuu + jh.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + kisuu + 3, yy - 12)
                kisuu = kisuu + 12
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + kisuu + 3, yy - 12)
                kisuu = kisuu + 12
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + kisuu + 3, yy)
                kisuu = kisuu + 12
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + kisuu + 3, yy)
                kisuu = kisuu + 12
                gousuu += 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(bmp, xx + kisuu + 5, yy - 12, 50, 200)
                kisuu = kisuu + 11
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(bmp, xx + kisuu + 3, yy - 12, 50, 200)
                kisuu = kisuu + 14 - 5 + 3
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(bmp, xx + kisuu + 5, yy - 12, 50, 200)
                kisuu = kisuu + 11
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(bmp, xx + kisuu + 3, yy - 12, 50, 200)
                kisuu = kisuu + 14 - 5 + 3
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then

                st = st.Remove(0, 1) + "   "
                sho = st.IndexOf("&")
                jh = Microsoft.VisualBasic.Left(st, sho)
                jsb = ""
                For i As Integer = 1 To jh.Length + 2 Step 1
                    jsb = jsb + " "
                Next
                st = st.Remove(0, sho) + jsb
                g.DrawString("√", fnt, Brushes.Black, xx + kisuu + 3, yy)
                kisuu = kisuu + 19
                gousuu += 1
                matu = jh
                For iii2 As Integer = 1 To jh.Length Step 1
                    If Microsoft.VisualBasic.Left(matu, 1) >= "a" And Microsoft.VisualBasic.Left(matu, iii) < "{" Then
                        g.DrawString(Microsoft.VisualBasic.Left(matu, 1), fonttype3, Brushes.Black, xx + kisuu, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(matu, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            kisuu += 18
                        Else
                            kisuu += 18
                        End If
                        gousuu += 1
                    ElseIf Microsoft.VisualBasic.Left(matu, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + kisuu, yy)
                        kisuu = kisuu + 10
                        gousuu += 1
                    ElseIf Microsoft.VisualBasic.Left(matu, 1) >= "'" And Microsoft.VisualBasic.Left(matu, 1) < ":" Then
                        g.DrawString(Microsoft.VisualBasic.Left(matu, 1), fonttype1, Brushes.Black, xx + kisuu, yy - 6 + 7)
                        kisuu += 15
                        gousuu += 1
                    Else
                        g.DrawString(Microsoft.VisualBasic.Left(matu, 1), fonttype1, Brushes.Black, xx + kisuu, yy - 6 + 7)
                        kisuu += 23
                        gousuu += 1
                    End If

                    matu = matu.Remove(0, 1)
                Next
                g.DrawLine(pen1b, xx + kisuu - jh.Length * 16 + 10, yy + 1, xx + kisuu + 5, yy + 1)

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then

                st = st.Remove(0, 1) + "   "
                sho = st.IndexOf("@")
                jh = Microsoft.VisualBasic.Left(st, sho)
                jsb = ""
                For i As Integer = 1 To jh.Length + 2 Step 1
                    jsb = jsb + " "
                Next
                st = st.Remove(0, sho) + jsb
                g.DrawString(jh, fonttype1, Brushes.Black, xx + kisuu + 3, yy)
                kisuu = kisuu + jh.Length * 16
                gousuu = gousuu + jh.Length

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then

                st = st.Remove(0, 1) + "   "
                sho = st.IndexOf("¢")
                jh = Microsoft.VisualBasic.Left(st, sho)
                jsb = ""
                For i As Integer = 1 To jh.Length + 2 Step 1
                    jsb = jsb + " "
                Next
                st = st.Remove(0, sho) + jsb
                g.DrawString(jh, fonttype1, Brushes.Black, xx + kisuu + 3, yy)
                If jh.Length = 2 Then
                    g.DrawArc(pen1b, xx + kisuu + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + kisuu + 8, yy - 2, 36, 10, 185, 170)
                End If

                kisuu = kisuu + jh.Length * 16
                gousuu = gousuu + jh.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + kisuu + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + kisuu + 3, yy + 8)
                kisuu += 17
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + kisuu + 3, yy)
                kisuu = kisuu + 12
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + kisuu + 3, yy - 12)
                kisuu = kisuu + 12
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + kisuu + 3, yy - 12)
                kisuu += 12
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                sho = st.IndexOf("/")
                wa = Microsoft.VisualBasic.Left(st, sho)
                st = st.Remove(0, sho + 1) + "                   　  "
                sho = st.IndexOf("#")
                bu = Microsoft.VisualBasic.Left(st, sho)
                st = st.Remove(0, sho) + "                    　 "
                kisuu = kisuu + 2
                ' wa "0" prints a plain 0, and bu "1" prints wa inline. Otherwise the shorter part
                ' is centred by csu, 7 px per character of length difference. A bar is drawn 13 px
                ' below yy, with the numerator above it and the denominator below it.
                If wa = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + kisuu, yy)
                    kisuu = kisuu + 15
                    gousuu += 1
                ElseIf bu = "1" Then
                    g.DrawString(wa, fonttype1, Brushes.Black, xx + kisuu, yy)
                    kisuu = kisuu + wa.Length * 15
                    gousuu = gousuu + wa.ToString.Length
                ElseIf wa.ToString.Length < bu.ToString.Length Then
                    csu = (bu.ToString.Length - wa.ToString.Length) * 7
                    CSU2 = xx + kisuu + 5
                    hanu = 0
                    zx = 0
                    zx2 = 0
                    hnp2 = 0
                    hnp = 0
                    For i As Integer = 0 To wa.Length - 1 Step 1
                        ' In the numerator, "√" takes 17 px and sets hanu to 6 and hnp2 to 2. k1
                        ' remembers where the radicand starts, and k2 counts the characters from
                        ' the √ to the end of wa. Other characters take 14 px and "^" 10 px.
                        If wa.Substring(i, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, CSU2 + csu, yy - 12)
                            zx = CSU2 + 15 + 5
                            CSU2 = CSU2 + 15 + 2
                            hanu = 6
                            hnp2 = 2
                            k1 = CSU2
                            k2 = wa.Length - wa.IndexOf("√")
                        ElseIf wa.Substring(i, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, CSU2 + csu, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, CSU2 + csu, yy - 4)
                            CSU2 = CSU2 + 14
                        ElseIf wa.Substring(i, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, CSU2 + csu + 4, yy - 12)
                            CSU2 = CSU2 + 10
                        ElseIf wa.Substring(i, 1) >= "a" And wa.Substring(i, 1) <= "z" Then
                            g.DrawString(wa.Substring(i, 1), fonttype3, Brushes.Black, CSU2 + csu, yy - 12 - 5 + 2)
                            CSU2 = CSU2 + 14
                        Else
                            g.DrawString(wa.Substring(i, 1), fonttype1, Brushes.Black, CSU2 + csu, yy - 12)
                            CSU2 = CSU2 + 14
                        End If
                        ' After a √, each later "+" or "-" sets hnp to 5 px right of where that
                        ' sign starts.
                        If hanu = 6 Then
                            If wa.Substring(i, 1) = "+" Or wa.Substring(i, 1) = "-" Then
                                hnp = CSU2 + 5 - 14
                            End If
                        End If
                    Next
                    ' The overline starts after the √ and spans 15 px for each character from the
                    ' √ to the end of wa. It is drawn whenever wa holds a √.
                    If wa.IndexOf("√") >= 0 Then
                        g.DrawLine(pen1b, k1 + csu, yy - 11, k1 + csu + 15 * k2 - 7, yy - 11)
                    End If
                    ' Denominator characters step 15 px from kisuu+5, 23 px below the numerator.
                    ' "ß" and "á" draw a √ with an overline of 10 or 25 px starting inside the
                    ' next character cell. They also turn zen on, so following plain characters
                    ' sit 4 px lower, level with the root.
                    For i As Integer = 0 To bu.Length - 1
                        If bu.Substring(i, 1) >= "a" And bu.Substring(i, 1) <= "z" Then
                            g.DrawString(bu.Substring(i, 1), fonttype3, Brushes.Black, xx + kisuu + 5 + 15 * i, 23 + yy - 12 - 5 + 2)
                        ElseIf bu.Substring(i, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + kisuu + 5 + 15 * i, 23 + yy - 12 + 2)
                        ElseIf bu.Substring(i, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + kisuu + 5 + 15 * i, 23 + yy - 8)
                            zen = True
                            g.DrawLine(pen1b, xx + kisuu + 15 + 15 * (i + 1), 25 + yy - 9, xx + kisuu + 15 + 15 * (i + 1) + 10, 25 + yy - 9)
                        ElseIf bu.Substring(i, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + kisuu + 5 + 15 * i, 23 + yy - 8)
                            zen = True
                            g.DrawLine(pen1b, xx + kisuu + 15 + 15 * (i + 1), 25 + yy - 9, xx + kisuu + 15 + 15 * (i + 1) + 25, 25 + yy - 9)
                        Else
                            If zen = False Then
                                g.DrawString(bu.Substring(i, 1), fonttype1, Brushes.Black, xx + kisuu + 5 + 15 * i, 23 + yy - 12)
                            Else
                                g.DrawString(bu.Substring(i, 1), fonttype1, Brushes.Black, xx + kisuu + 5 + 15 * i, 23 + yy - 8)
                            End If
                        End If
                    Next

                    ' The bar length follows bu: 13 px per denominator character plus 5.
                    nsu = bu.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + kisuu + 5, 25 + yy - 12, xx + kisuu + nsu + 13, 25 + yy - 12)
                    kisuu = kisuu + nsu + 7 + 5
                    gousuu = gousuu + bu.ToString.Length + 1
                Else
                    ' The numerator is at least as long here, so the denominator is shifted by
                    ' csu, plus hnp2 = 2 when the numerator holds a √. Example "#12/5#": csu = 7
                    ' and nsu = 2*14+5 = 33, so the bar runs from kisuu+5 to kisuu+40. kisuu then
                    ' grows by 40 and gousuu by 3.
                    csu = (wa.ToString.Length - bu.ToString.Length) * 7
                    CSU2 = xx + kisuu + 5
                    hanu = 0
                    zx = 0
                    zx2 = 0
                    hnp2 = 0
                    hnp = 0
                    For i As Integer = 0 To wa.Length - 1 Step 1
                        If wa.Substring(i, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, CSU2, yy - 12)
                            zx = CSU2 + 15 + 5
                            CSU2 = CSU2 + 15 + 2
                            hanu = 6
                            hnp2 = 2
                        ElseIf wa.Substring(i, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, CSU2, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, CSU2, yy - 4)
                            CSU2 = CSU2 + 14
                        ElseIf wa.Substring(i, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, CSU2 + 4, yy - 12)
                            CSU2 = CSU2 + 10
                        Else
                            If wa.Substring(i, 1) >= "a" And wa.Substring(i, 1) <= "z" Then
                                g.DrawString(wa.Substring(i, 1), fonttype3, Brushes.Black, CSU2, yy - 12 - 5)
                            Else
                                g.DrawString(wa.Substring(i, 1), fonttype1, Brushes.Black, CSU2, yy - 12)
                            End If
                            CSU2 = CSU2 + 14
                        End If
                        If hanu = 6 Then
                            If wa.Substring(i, 1) = "+" Or wa.Substring(i, 1) = "-" Then
                                hnp = CSU2 + 5 - 14
                            End If
                        End If
                    Next
                    ' The overline runs from zx (just after the √) to zx2 (5 px past the
                    ' numerator), cut short at hnp when a sign follows the root. Example "√3+1"
                    ' starting at s: zx = s+20, "3" ends at s+31, "+" sets hnp = s+36 and zx2 =
                    ' s+64. The line therefore runs from s+20 to s+36 and covers only the 3.
                    If hanu = 6 Then
                        zx2 = CSU2 + 5
                        If zx2 > hnp And hnp > 0 Then
                            g.DrawLine(pen1b, zx, yy - 11, hnp, yy - 11)
                        Else
                            g.DrawLine(pen1b, zx, yy - 11, zx2, yy - 11)
                        End If
                    End If
                    For i As Integer = 0 To bu.Length - 1 Step 1
                        If bu.Substring(i, 1) >= "a" And bu.Substring(i, 1) <= "z" Then
                            g.DrawString(bu.Substring(i, 1), fonttype3, Brushes.Black, xx + kisuu + 5 + csu + hnp2 + 15 * i, 23 + yy - 12 - 5 + 2)
                        ElseIf bu.Substring(i, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + kisuu + 5 + csu + hnp2 + 15 * i, 23 + yy - 12 + 2)
                        ElseIf bu.Substring(i, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + kisuu + 5 + csu + hnp2 + 15 * i, 23 + yy - 8)
                            zen = True
                            g.DrawLine(pen1b, xx + kisuu + 15 + csu + hnp2 + 15 * (i + 1), 25 + yy - 9, xx + kisuu + 15 + csu + hnp2 + 15 * (i + 1) + 10, 25 + yy - 9)
                        ElseIf bu.Substring(i, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + kisuu + 5 + csu + hnp2 + 15 * i, 23 + yy - 8)
                            zen = True
                            g.DrawLine(pen1b, xx + kisuu + 15 + csu + hnp2 + 15 * (i + 1), 25 + yy - 9, xx + kisuu + 15 + csu + hnp2 + 15 * (i + 1) + 25, 25 + yy - 9)
                        Else
                            If zen = False Then
                                g.DrawString(bu.Substring(i, 1), fonttype1, Brushes.Black, xx + kisuu + 5 + csu + hnp2 + 15 * i, 23 + yy - 12)
                            Else
                                g.DrawString(bu.Substring(i, 1), fonttype1, Brushes.Black, xx + kisuu + 5 + csu + hnp2 + 15 * i, 23 + yy - 8)
                            End If
                        End If
                    Next
                    nsu = wa.ToString.Length * 14 + 5
                    ' With a √ in the numerator, hanu adds 6 px to both the bar and the advance.
                    g.DrawLine(pen1b, xx + kisuu + 5, 25 + yy - 12, xx + kisuu + nsu + 7 + hanu, 25 + yy - 12)
                    kisuu = kisuu + nsu + 7 + 5 + hanu - 5
                    gousuu = gousuu + wa.ToString.Length + 1
                End If
            Else
                ' Any other character is drawn as body text. When its Shift_JIS byte count equals
                ' its length it is half-width: 14 px and one unit. Otherwise it is full-width: 28
                ' px and two units, except "°", which is two bytes but only 12 px wide.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + kisuu, yy)
                If (Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1))) Then
                    kisuu = kisuu + 14
                    gousuu = gousuu + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        kisuu = kisuu + 12
                    Else
                        kisuu = kisuu + 28
                    End If
                    gousuu = gousuu + 2
                End If
            End If

            ' gousuu and kisuu are tested after each character. The current character is still at
            ' position 1, so Mid position 2 is the next one. If that is 。, ，, "," or ｡, it is
            ' drawn at the end of this line rather than starting the next. Removing the current
            ' character here, with a space appended so st keeps its length, lets the Remove below
            ' take the punctuation mark.
            If gousuu >= su * 2 Or kisuu > 27 * su Then '改行
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + kisuu, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                yy2 = kisuu
                gousuu = 0
                ' The next line starts 40 px lower at xx, with both counters reset to zero.
                yy = yy + kan
                kisuu = 0
            End If


            ' Consumes the character just handled. Token handlers have already cut their payload,
            ' so for them this takes the closing marker.
            st = st.Remove(0, 1)

        Next
        g2.Dispose()
        bmp.Dispose()
    End Sub

    ''' <summary>
    ''' Same markup and wrapping as gyou2, but the drawing goes to g3 (the 300x600 img3).
    ''' Its fraction denominator knows only
    ''' letters and plain characters, so "ß", "á" and zen are not used here.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' Uses the same counters and wrap rule as gyou2: kisuu in pixels, gousuu in half-width
        ' units, breaking at 2*su units or past 27*su px. img3 is only 300 px wide, so anything
        ' drawn beyond that is clipped.
        Dim gousuu, yy2, kan, kisuu, csu, CSU2, hnp, hanu, hnp2 As Integer
        Dim wa, bu As String
        Dim bmp As Bitmap
        Dim sho As Integer
        Dim jh, jsb As String
        bmp = New Bitmap(50, 100)
        Dim g2 As Graphics = Graphics.FromImage(bmp)
        Dim nsu As Integer
        Dim matu As String
        Dim zx, zx2 As Integer
        kan = 40
        yy = 12 + yy
        kisuu = 0
        gousuu = 0

        For iii As Integer = 1 To st.Length '文字数分繰り返し

            'english
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + kisuu, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    kisuu += 22
                Else
                    kisuu += 15
                End If
                gousuu = gousuu + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                sho = st.IndexOf("$")
                jh = Microsoft.VisualBasic.Left(st, sho)
                jsb = ""
                For i As Integer = 1 To jh.Length + 2 Step 1
                    jsb = jsb + " "
                Next
                st = st.Remove(0, sho) + jsb
                g3.DrawString(jh, fnti, Brushes.Black, xx + kisuu + 3, yy)
                kisuu = kisuu + jh.Length * 32
                gousuu = gousuu + jh.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + kisuu + 3, yy - 12)
                kisuu = kisuu + 12
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + kisuu + 3, yy - 12)
                kisuu = kisuu + 12
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + kisuu + 3, yy)
                kisuu = kisuu + 12
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + kisuu + 3, yy)
                kisuu = kisuu + 12
                gousuu += 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(bmp, xx + kisuu + 5, yy - 12, 50, 200)
                kisuu = kisuu + 11
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(bmp, xx + kisuu + 3, yy - 12, 50, 200)
                kisuu = kisuu + 14 - 5 + 3
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(bmp, xx + kisuu + 5, yy - 12, 50, 200)
                kisuu = kisuu + 11
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(bmp, xx + kisuu + 3, yy - 12, 50, 200)
                kisuu = kisuu + 14 - 5 + 3
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then

                st = st.Remove(0, 1) + "   "
                sho = st.IndexOf("&")
                jh = Microsoft.VisualBasic.Left(st, sho)
                jsb = ""
                For i As Integer = 1 To jh.Length + 2 Step 1
                    jsb = jsb + " "
                Next
                st = st.Remove(0, sho) + jsb
                ' The radicand here uses fntcc for letters and fnt for other characters rather
                ' than fonttype3 and fonttype1. The bold choice made in Form27_Load therefore does
                ' not reach it; the widths match gyou2.
                g3.DrawString("√", fnt, Brushes.Black, xx + kisuu + 3, yy)
                kisuu = kisuu + 19
                gousuu += 1
                matu = jh
                For iii2 As Integer = 1 To jh.Length Step 1
                    If Microsoft.VisualBasic.Left(matu, 1) >= "a" And Microsoft.VisualBasic.Left(matu, iii) < "{" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(matu, 1), fntcc, Brushes.Black, xx + kisuu, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(matu, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            kisuu += 18
                        Else
                            kisuu += 18
                        End If
                        gousuu += 1
                    ElseIf Microsoft.VisualBasic.Left(matu, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + kisuu, yy)
                        kisuu = kisuu + 10
                        gousuu += 1
                    ElseIf Microsoft.VisualBasic.Left(matu, 1) >= "'" And Microsoft.VisualBasic.Left(matu, 1) < ":" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(matu, 1), fnt, Brushes.Black, xx + kisuu, yy - 6 + 7)
                        kisuu += 15
                        gousuu += 1
                    Else
                        g3.DrawString(Microsoft.VisualBasic.Left(matu, 1), fnt, Brushes.Black, xx + kisuu, yy - 6 + 7)
                        kisuu += 23
                        gousuu += 1
                    End If

                    matu = matu.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + kisuu - jh.Length * 16 + 10, yy + 1, xx + kisuu + 5, yy + 1)

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then

                st = st.Remove(0, 1) + "   "
                sho = st.IndexOf("@")
                jh = Microsoft.VisualBasic.Left(st, sho)
                jsb = ""
                For i As Integer = 1 To jh.Length + 2 Step 1
                    jsb = jsb + " "
                Next
                st = st.Remove(0, sho) + jsb
                g3.DrawString(jh, fonttype1, Brushes.Black, xx + kisuu + 3, yy)
                kisuu = kisuu + jh.Length * 16
                gousuu = gousuu + jh.Length

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then

                st = st.Remove(0, 1) + "   "
                sho = st.IndexOf("¢")
                jh = Microsoft.VisualBasic.Left(st, sho)
                jsb = ""
                For i As Integer = 1 To jh.Length + 2 Step 1
                    jsb = jsb + " "
                Next
                st = st.Remove(0, sho) + jsb
                g3.DrawString(jh, fonttype1, Brushes.Black, xx + kisuu + 3, yy)
                If jh.Length = 2 Then
                    g3.DrawArc(pen1b, xx + kisuu + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + kisuu + 8, yy - 2, 36, 10, 185, 170)
                End If

                kisuu = kisuu + jh.Length * 16
                gousuu = gousuu + jh.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + kisuu + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + kisuu + 3, yy + 8)
                kisuu += 17
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + kisuu + 3, yy)
                kisuu = kisuu + 12
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + kisuu + 3, yy - 12)
                kisuu = kisuu + 12
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + kisuu + 3, yy - 12)
                kisuu = kisuu + 12
                gousuu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                sho = st.IndexOf("/")
                wa = Microsoft.VisualBasic.Left(st, sho)
                st = st.Remove(0, sho + 1) + "                   　  "
                sho = st.IndexOf("#")
                bu = Microsoft.VisualBasic.Left(st, sho)
                st = st.Remove(0, sho) + "                    　 "
                kisuu = kisuu + 2
                ' The fraction parsing, the 0 and 1 shortcuts and the centring by csu work as in
                ' gyou2.
                If wa = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + kisuu, yy)
                    kisuu = kisuu + 15
                    gousuu += 1
                ElseIf bu = "1" Then
                    g3.DrawString(wa, fonttype1, Brushes.Black, xx + kisuu, yy)
                    kisuu = kisuu + wa.Length * 15
                    gousuu = gousuu + wa.ToString.Length
                ElseIf wa.ToString.Length < bu.ToString.Length Then
                    csu = (bu.ToString.Length - wa.ToString.Length) * 7
                    CSU2 = xx + kisuu + 5
                    hanu = 0
                    zx = 0
                    zx2 = 0
                    hnp2 = 0
                    hnp = 0
                    For i As Integer = 0 To wa.Length - 1 Step 1
                        If wa.Substring(i, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, CSU2 + csu, yy - 12)
                            zx = CSU2 + 15 + 5
                            CSU2 = CSU2 + 15 + 2
                            hanu = 6
                            hnp2 = 2
                        ElseIf wa.Substring(i, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, CSU2 + csu, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, CSU2 + csu, yy - 4)
                            CSU2 = CSU2 + 14
                        ElseIf wa.Substring(i, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, CSU2 + csu + 4, yy - 12)
                            CSU2 = CSU2 + 10
                        ElseIf wa.Substring(i, 1) >= "a" And wa.Substring(i, 1) <= "z" Then
                            g3.DrawString(wa.Substring(i, 1), fonttype3, Brushes.Black, CSU2 + csu, yy - 12 - 5 + 2)
                            CSU2 = CSU2 + 14
                        Else
                            g3.DrawString(wa.Substring(i, 1), fonttype1, Brushes.Black, CSU2 + csu, yy - 12)
                            CSU2 = CSU2 + 14
                        End If
                        If hanu = 6 Then
                            If wa.Substring(i, 1) = "+" Or wa.Substring(i, 1) = "-" Then
                                hnp = CSU2 + 5 - 14
                            End If
                        End If
                    Next
                    ' The overline starts 3 px before zx, shifted by csu, and spans 15 px for each
                    ' character from the √ to the end of wa, less 7.
                    If wa.IndexOf("√") >= 0 Then
                        g3.DrawLine(pen1b, zx - 3 + csu, yy - 11, zx - 3 + csu + 15 * (wa.Length - wa.IndexOf("√")) - 7, yy - 11)
                    End If
                    ' The denominator here has only a letter case and a plain case, each 15 px
                    ' wide.
                    For i As Integer = 0 To bu.Length - 1
                        If bu.Substring(i, 1) >= "a" And bu.Substring(i, 1) <= "z" Then
                            g3.DrawString(bu.Substring(i, 1), fonttype3, Brushes.Black, xx + kisuu + 5 + 15 * i, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(bu.Substring(i, 1), fonttype1, Brushes.Black, xx + kisuu + 5 + 15 * i, 23 + yy - 12)
                        End If
                    Next

                    nsu = bu.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + kisuu + 5, 25 + yy - 12, xx + kisuu + nsu + 13, 25 + yy - 12)
                    kisuu = kisuu + nsu + 7 + 5
                    gousuu = gousuu + bu.ToString.Length + 1
                Else
                    csu = (wa.ToString.Length - bu.ToString.Length) * 7
                    CSU2 = xx + kisuu + 5
                    hanu = 0
                    zx = 0
                    zx2 = 0
                    hnp2 = 0
                    hnp = 0
                    For i As Integer = 0 To wa.Length - 1 Step 1
                        If wa.Substring(i, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, CSU2, yy - 12)
                            zx = CSU2 + 15 + 5
                            CSU2 = CSU2 + 15 + 2
                            hanu = 6
                            hnp2 = 2
                        ElseIf wa.Substring(i, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, CSU2, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, CSU2, yy - 4)
                            CSU2 = CSU2 + 14
                        ElseIf wa.Substring(i, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, CSU2 + 4, yy - 12)
                            CSU2 = CSU2 + 10
                        Else
                            If wa.Substring(i, 1) >= "a" And wa.Substring(i, 1) <= "z" Then
                                g3.DrawString(wa.Substring(i, 1), fonttype3, Brushes.Black, CSU2, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(wa.Substring(i, 1), fonttype1, Brushes.Black, CSU2, yy - 12)
                            End If
                            CSU2 = CSU2 + 14
                        End If
                        If hanu = 6 Then
                            If wa.Substring(i, 1) = "+" Or wa.Substring(i, 1) = "-" Then
                                hnp = CSU2 + 5 - 14
                            End If
                        End If
                    Next
                    If hanu = 6 Then
                        zx2 = CSU2 + 5
                        If zx2 > hnp And hnp > 0 Then
                            g3.DrawLine(pen1b, zx, yy - 11, hnp, yy - 11)
                        Else
                            g3.DrawLine(pen1b, zx, yy - 11, zx2, yy - 11)
                        End If
                    End If
                    For i As Integer = 0 To bu.Length - 1 Step 1
                        If bu.Substring(i, 1) >= "a" And bu.Substring(i, 1) <= "z" Then
                            g3.DrawString(bu.Substring(i, 1), fonttype3, Brushes.Black, xx + kisuu + 5 + csu + hnp2 + 15 * i, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(bu.Substring(i, 1), fonttype1, Brushes.Black, xx + kisuu + 5 + csu + hnp2 + 15 * i, 23 + yy - 12)
                        End If
                    Next
                    nsu = wa.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + kisuu + 5, 25 + yy - 12, xx + kisuu + nsu + 7 + hanu, 25 + yy - 12)
                    kisuu = kisuu + nsu + 7 + 5 + hanu - 5
                    gousuu = gousuu + wa.ToString.Length + 1

                End If
            Else
                ' Default character widths match gyou2: 14 px for one Shift_JIS byte, 28 px for
                ' two, and 12 px for "°".
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + kisuu, yy)
                If (Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1))) Then
                    kisuu = kisuu + 14
                    gousuu = gousuu + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        kisuu = kisuu + 12
                    Else
                        kisuu = kisuu + 28
                    End If
                    gousuu = gousuu + 2
                End If
            End If

            ' Same wrap rule and punctuation carry-over as gyou2, drawing on g3.
            If gousuu >= su * 2 Or kisuu > 27 * su Then '改行
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + kisuu, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                yy2 = kisuu
                gousuu = 0
                yy = yy + kan
                kisuu = 0
            End If


            ' Consumes the handled character, or a token's closing marker.
            st = st.Remove(0, 1)

        Next
        g2.Dispose()
        bmp.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the sheet: picks the font set, copies Form21's data, reads four question numbers,
    ''' paints titles and name boxes on both halves, lays out questions by moniti(1), and finally
    ''' gives img to PictureBox1. moniti(1) of 1, or 2 folded into 1, gives text questions, and 4
    ''' gives three-part fraction questions. Other values leave only the titles and boxes.
    ''' </summary>
    Private Sub Form27_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim i, sonata, sonota, sho, haba As Integer
        Dim wa, bu, kakas, tttt As String
        Dim ouhu(4) As Integer


        ' A checked RadioButton1 selects the bold font set.
        If Form21.RadioButton1.Checked = True Then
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
        ' Only indices 0 to 100 are copied.
        For iii As Integer = 0 To 100
            mondai(iii) = Form21.mondai(iii)
            moniti(iii) = Form21.moniti(iii)
            monstkota(iii) = Form21.monstkota(iii)
            monkotas(iii) = Form21.monkotas(iii)
        Next
        ' CInt throws InvalidCastException on text that is not a number. The four values index
        ' mondai and monstkota, and mode 1 reads monstkota at +10 and +20. With 101 slots, each
        ' value must lie between 0 and 80 for that mode.
        ouhu(1) = CInt(Form21.TextBox3.Text)
        ouhu(2) = CInt(Form21.TextBox4.Text)
        ouhu(3) = CInt(Form21.TextBox5.Text)
        ouhu(4) = CInt(Form21.TextBox6.Text)

        ' Mode 2 is drawn exactly as mode 1.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If

        ' White fill first, because a new bitmap's pixels are transparent and would otherwise
        ' print or paste with no background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' Title: with RadioButton40 checked it is "小テスト" followed by TextBox1 at x 190, otherwise
        ' TextBox2 at x 100. The answer half repeats it with "解答" appended.
        If Form21.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form21.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form21.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' Draws a 550x60 name box at the top right when RadioButton3 is checked.
        If Form21.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        ' sonata is the vertical offset of the answer half, 1040 px on the 1940 px page. sonota is
        ' the indent of the answer lines.
        sonata = 1040
        sonota = 70

        If Form21.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form21.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + sonata)
        Else
            g.DrawString(Form21.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + sonata)
        End If
        If Form21.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + sonata)
            g.DrawRectangle(pen1b, 740, 30 + sonata, 550, 60)
        End If

        ' Mode 1: mondai(0) is the instruction, wrapped at su 20, followed by questions ouhu(1) to
        ' ouhu(4), two per row, odd ones at x 0 and even ones at x 650. y is 190*i+190-200 for odd
        ' i and 190*i-200 for even i, so questions 1 and 2 land at y 180 and 3 and 4 at y 560.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 4
                If i Mod 2 = 0 Then
                    ' StrConv Wide makes the digit full-width, giving labels such as "(１)". gyou2
                    ' counts that digit as two units.
                    gyou2(650, 190 * i - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " & mondai(ouhu(i)), 30)
                Else
                    gyou2(0, 190 * i + 190 - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " & mondai(ouhu(i)), 30)
                End If
            Next
        End If
        ' The answer half repeats the questions wrapped at su 35. It adds up to three "=" lines
        ' from monstkota at ouhu(i), ouhu(i)+10 and ouhu(i)+20, placed 50, 100 and 150 px below
        ' the question and indented 70 px; empty entries are skipped.
        If moniti(1) = 1 Then
            gyou2(0, 90 + sonata, mondai(0), 20)
            For i = 1 To 4
                If i Mod 2 = 0 Then
                    gyou2(650, 190 * i + sonata - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " & mondai(ouhu(i)), 35)
                    If monstkota(ouhu(i)) <> "" Then
                        gyou2(sonota + 650, 190 * i + sonata - 200 + 50, "=" & monstkota(ouhu(i)), 35)
                    End If
                    If monstkota(ouhu(i) + 10) <> "" Then
                        gyou2(sonota + 650, 190 * i + sonata + 50 - 200 + 50, "=" & monstkota(ouhu(i) + 10), 35)
                    End If
                    If monstkota(ouhu(i) + 20) <> "" Then
                        gyou2(sonota + 650, 190 * i + sonata + 100 - 200 + 50, "=" & monstkota(ouhu(i) + 20), 35)
                    End If
                Else
                    gyou2(0, 190 * i + 190 + sonata - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " & mondai(ouhu(i)), 35)
                    If monstkota(ouhu(i)) <> "" Then
                        gyou2(sonota, 190 * i + 190 + sonata - 200 + 50, "=" & monstkota(ouhu(i)), 35)
                    End If
                    If monstkota(ouhu(i) + 10) <> "" Then
                        gyou2(sonota, 190 * i + 190 + sonata + 50 - 200 + 50, "=" & monstkota(ouhu(i) + 10), 35)
                    End If
                    If monstkota(ouhu(i) + 20) <> "" Then
                        gyou2(sonota, 190 * i + 190 + sonata + 100 - 200 + 50, "=" & monstkota(ouhu(i) + 20), 35)
                    End If
                End If

            Next
        End If
        ' Mode 4 draws its question half with no offset and no indent.
        sonata = 0
        sonota = 0
        ' A moniti(10) of 3 lengthens the drawn rules by 30 px.
        If moniti(10) = 3 Then
            haba = 30
        Else
            haba = 0
        End If
        ' In mode 4, each mondai entry holds three parts split at its first two backslashes, so
        ' "a\b\c" gives wa "a", bu "b" and kakas "c". An entry with fewer than two backslashes
        ' makes Substring throw.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 4
                wa = ""
                bu = ""
                kakas = ""
                tttt = mondai(ouhu(i))
                sho = tttt.IndexOf("\")
                wa = tttt.Substring(0, sho)
                tttt = tttt.Substring(sho + 1)
                sho = tttt.IndexOf("\")
                bu = tttt.Substring(0, sho)
                kakas = tttt.Substring(sho + 1)
                ' Layout per question: the label at the cell's origin, bu 100 px right and 30 px
                ' down, wa 40 px further right on the top row, and kakas beside bu below. A rule
                ' 72 px down spans 180 px plus haba from bu's x.
                If i Mod 2 = 0 Then
                    gyou2(650 + sonota, 190 * i + sonata - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(650 + sonota + 100, 190 * i + sonata - 200 + 30, bu, 15)
                    gyou2(650 + sonota + 100 + 40, 190 * i + sonata - 200, wa, 15)
                    gyou2(650 + sonota + 100 + 40, 190 * i + sonata - 200 + 30, kakas, 15)
                    g.DrawLine(pen1b, 650 + sonota + 100, 190 * i + sonata - 200 + 72, 650 + sonota + 100 + 180 + haba, 190 * i + sonata - 200 + 72)
                Else
                    gyou2(0 + sonota, 190 * i + 190 + sonata - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(100 + sonota, 190 * i + 190 - 200 + sonata + 30, bu, 15)
                    gyou2(100 + sonota + 40, 190 * i + 190 - 200 + sonata, wa, 15)
                    gyou2(100 + sonota + 40, 190 * i + 190 - 200 + sonata + 30, kakas, 15)
                    g.DrawLine(pen1b, 100 + sonota, 190 * i + sonata + 190 - 200 + 72, 100 + sonota + 180 + haba, 190 * i + sonata + 190 - 200 + 72)
                End If

            Next
        End If

        ' Same layout on the answer half, 1040 px down.
        sonata = 1040
        sonota = 0

        If moniti(1) = 4 Then
            gyou2(0, 90 + sonata, mondai(0), 20)
            For i = 1 To 4
                wa = ""
                bu = ""
                kakas = ""
                tttt = mondai(ouhu(i))
                sho = tttt.IndexOf("\")
                wa = tttt.Substring(0, sho)
                tttt = tttt.Substring(sho + 1)
                sho = tttt.IndexOf("\")
                bu = tttt.Substring(0, sho)
                kakas = tttt.Substring(sho + 1)
                If i Mod 2 = 0 Then
                    gyou2(650 + sonota, 190 * i + sonata - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(650 + sonota + 100, 190 * i + sonata - 200 + 30, bu, 15)
                    gyou2(650 + sonota + 100 + 40, 190 * i + sonata - 200, wa, 15)
                    gyou2(650 + sonota + 100 + 40, 190 * i + sonata - 200 + 30, kakas, 15)
                    g.DrawLine(pen1b, 650 + sonota + 100, 190 * i + sonata - 200 + 72, 650 + sonota + 100 + 180 + haba, 190 * i + sonata - 200 + 72)
                    ' The answer half adds monkotas for the question. Passed as y+60, it is drawn
                    ' from y+72 after gyou2's 12 px shift, level with the rule.
                    gyou2(650 + sonota + 100 + 40, 190 * i + sonata - 200 + 60, monkotas(ouhu(i)), 15)
                Else
                    gyou2(0 + sonota, 190 * i + 190 + sonata - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(100 + sonota, 190 * i + 190 - 200 + sonata + 30, bu, 15)
                    gyou2(100 + sonota + 40, 190 * i + 190 - 200 + sonata, wa, 15)
                    gyou2(100 + sonota + 40, 190 * i + 190 - 200 + sonata + 30, kakas, 15)
                    g.DrawLine(pen1b, 100 + sonota, 190 * i + sonata + 190 - 200 + 72, 100 + sonota + 180 + haba, 190 * i + sonata + 190 - 200 + 72)
                    gyou2(100 + sonota + 40, 190 * i + sonata + 190 - 200 + 60, monkotas(ouhu(i)), 15)
                End If

            Next
        End If

        ' Assigns img itself to the picture box; printing and the clipboard copy read it from
        ' there.
        PictureBox1.Image = img


    End Sub
    ''' <summary>
    ''' Asks Yes or No. On Yes the image is put on the clipboard with copy set to True, which keeps
    ''' it available after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        Dim ret As DialogResult
        'メッセージボックスを表示する
        ret = MessageBox.Show("クリックボードにコピーしますか？",
            "",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Information)
        If ret = System.Windows.Forms.DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    'PictureBox1のイメージをクリップボードに設定する
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
