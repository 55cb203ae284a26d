Imports System.Text
''' <summary>
''' Builds an image of a simultaneous-equations worksheet with its answer key, and lets the user
''' print it or copy it to the clipboard. On load the form copies problem, answer and step strings
''' from Form105 and copies a regular or bold font set into the fonttype fields. It then draws onto
''' the 1310×1940 img bitmap through g: titles and name boxes, then each problem's label, brace and
''' two equations in the upper half, and the same problems with worked steps 1040 px lower. gyou2
''' turns each marked-up string into glyphs with its own wrapping, gkakko adds the braces, and
''' GyouIti repeats gyou2's spacing without drawing to find where "=" falls, so steps can be
''' aligned. The finished bitmap becomes PictureBox1's image, which the print handler scales onto
''' one page and the click handler puts on the clipboard; the font fields must be set before any
''' drawing routine runs, which Load does first.
''' </summary>
Public Class Form107

    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The sheet bitmap is the same size as PictureBox1, so drawing coordinates map 1:1 onto the
    ''' screen.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    ''' <summary>
    ''' gyou2, gkakko and Load all draw through this Graphics. It stays open for the form's lifetime
    ''' and writes straight into img, the bitmap that is later shown, printed and copied.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' kakko and gyou23 draw onto this 300×600 bitmap through g3 instead of onto the sheet;
    ''' anything placed beyond 300 px across or 600 px down falls outside it and is clipped.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Two font sets are declared here: fntb, fnttb, fntccb and fntTaitol2 form the bold set, and
    ''' fnt, fntt, fntcc and fntTaitol1 the regular one. Load copies one set into the fonttype
    ''' fields. fnti, fntt and fnt are also used directly by some tokens, whichever set is chosen.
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
    ''' Every rule, fraction bar, overline, arc and name box drawn in this class uses this 1 px
    ''' black pen.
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
    ''' Filled from Form105 in Load for slots 0 to 100. moniti picks the answer layout for each
    ''' problem, and only 5 to 9 draw anything. monkotas holds the answer pair as two fields split
    ''' on "\".
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    ''' <summary>
    ''' mondai holds each problem as two equations separated by "\". The monstkota arrays hold the
    ''' worked steps, and how many "\"-separated fields each needs depends on the layout chosen in
    ''' moniti.
    ''' </summary>
    Public mondai(120) As String
    Public monstkota0(120) As String
    Public monstkota1(120) As String
    Public monstkota2(120) As String
    Public monnum As Integer
    ''' <summary>
    ''' These stay Nothing until Load runs. gyou2, gyou23 and GyouIti read them for every glyph or
    ''' bracket, so none of those routines may be called before the font set is chosen.
    ''' </summary>
    Private fonttype1 As Font
    Private fonttype2 As Font
    Private fonttype3 As Font
    Private fonttype4 As Font

    ''' <summary>
    ''' Returns the Shift_JIS byte count: 1 for a half-width character and 2 for a full-width one.
    ''' gyou2 uses it to tell narrow from wide glyphs. A null string throws.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' An empty string gives 0. The callers in this class pass one character at a time, so for
        ' ordinary text the result is 1 or 2 and is compared with that character's length of 1.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    '指定した文字数の右から文字列を返す
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' A length of 0 returns an empty string, and a length longer than the string returns it
        ' unchanged. A negative length passes this test, and Substring then throws because the
        ' start index lies past the end.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    '指定した文字数の左から文字列を返す
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' A length of 0 returns an empty string, and a length longer than the string returns it
        ' unchanged. A negative length passes this test, and Substring then throws on the negative
        ' count.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' The PrintPage handler is attached before Print is called. It reads PictureBox1.Image, so
        ' printing relies on Load having already set that image.
        Dim pd As New System.Drawing.Printing.PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        'PrintDialogオブジェクトの作成
        Dim ps As New PrintDialog()
        'ダイアログで印刷する文書Documentを指定する
        ps.Document = pd

        '印刷する文書を設定する
        Dim psd As New PageSetupDialog()

        ' Once Document is assigned, psd.PageSettings is the document's DefaultPageSettings. The
        ' margins written below therefore go onto pd and reach the PrintPage handler as
        ' e.MarginBounds.
        psd.Document = pd
        ' Margins are in hundredths of an inch, so 150 means 1.5 in on each side. They are set
        ' before the page setup dialog opens so they show as its defaults.
        psd.PageSettings.Margins.Top = 150 'Y
        psd.PageSettings.Margins.Bottom = 150
        psd.PageSettings.Margins.Right = 150
        psd.PageSettings.Margins.Left = 150

        ' The printer dialog comes first, then page setup. Cancelling either one prints nothing.
        If ps.ShowDialog() = DialogResult.OK Then
            ' The page setup dialog opens only after the printer dialog returns OK, so both
            ' dialogs' choices are stored on pd before Print runs.
            If psd.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        End If

    End Sub

    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' The whole 1310×1940 sheet is scaled to fit the margin rectangle, keeping its aspect
        ' ratio. HasMorePages is False, so this always prints one page.
        Dim rect As Rectangle = e.MarginBounds
        Dim pimg As Image = Me.PictureBox1.Image
        ' In VB, / gives a Double even for two Integers, so neither ratio is truncated to 0. With
        ' a 550×800 margin rectangle, scale = Min(550 / 1310, 800 / 1940) ≈ 0.412, and the height
        ' ratio decides.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        ' With that scale the sheet is drawn about 540×800. CInt rounds to the nearest integer,
        ' and the top-left corner stays at the margin corner, so any spare width or height is left
        ' at the right or bottom.
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        '用紙の印刷可能領域に画像を描画する
        e.Graphics.DrawImage(Me.PictureBox1.Image, rect)
        'ページを続行するかフラグを立てる
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Renders "{" into a 30×60 scratch bitmap and stretches it to bai px tall, so one brace spans
    ''' both equations. The -10 and -13 offsets take up the glyph's padding.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        ' A fresh 30×60 scratch bitmap is made for each brace and disposed at the end of the call.
        Dim imgsita As New Bitmap(30, 60)
        Dim gsita As Graphics = Graphics.FromImage(imgsita)
        ' A new Bitmap starts transparent, so the white fill makes the stretched glyph opaque. It
        ' paints a 30 px wide white block, as tall as bai, over whatever is already on g3 behind
        ' the brace.
        gsita.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gsita.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Only the height is stretched: the 60 px source becomes bai px tall at the same 30 px
        ' width, so bai = 150 stretches it 2.5 times vertically.
        g3.DrawImage(imgsita, xx - 10, yy - 13, 30, bai)
        gsita.Dispose()
        imgsita.Dispose()
    End Sub

    ''' <summary>
    ''' Same as kakko, but draws onto the sheet bitmap.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim imgsita As New Bitmap(30, 60)
        Dim gsita As Graphics = Graphics.FromImage(imgsita)
        gsita.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gsita.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' In Load, yy is the problem's row plus 10, so the brace starts 3 px above that row and,
        ' at bai = 150, ends 147 px below it. That covers both equation rows, which gyou2 places
        ' 12 and 67 px below the row.
        g.DrawImage(imgsita, xx - 10, yy - 13, 30, bai)
        gsita.Dispose()
        imgsita.Dispose()
    End Sub

    ''' <summary>
    ''' Draws st onto the sheet at (xx, yy) using inline markup characters. su is the line width in
    ''' wide characters. Each pass handles and then removes the first character of st.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' i is the pen's pixel offset from xx on the current line and j that line's width in
        ' units. Both return to 0 on each wrap while yy moves down. kaikomi, i2, ss1 and ss2 are
        ' scratch values for a single fraction.
        Dim i, j, line, ii, jj, kk, kaikomi, i2, sqrtX As Integer
        Dim s1, s2, ss1, ss2, st1 As String
        ' One 50×100 scratch bitmap serves every bracket token in this call. Each bracket clears
        ' it before drawing its glyph, and the result is then stretched onto the sheet.
        Dim imgsita2 As New Bitmap(50, 100)
        Dim gsita2 As Graphics = Graphics.FromImage(imgsita2)
        Dim lineflag As Boolean = False
        line = 40
        ' All token offsets below are relative to this shifted baseline.
        yy = 12 + yy
        i = 0
        j = 0

        ' An empty st runs no passes and draws nothing. Each pass looks only at the current head
        ' of st, and the branches below are tried in order, so the first match decides how a
        ' character is handled.
        For k = 1 To st.Length
            ' The "Þ" and "Ý" markers draw nothing and advance neither i nor j. They only switch
            ' whether later plain denominator characters are lowered.
            If Strings.Left(st, 1) = "Þ" Then
                lineflag = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                lineflag = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, k) < "{" Then
                ' Lowercase letters are drawn in the italic fonttype3. "m" and "w" advance 22 px,
                ' other letters 15 px.
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + i, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i = i + 22
                Else
                    i = i + 15
                End If
                j = j + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' Tokens that span several characters use up their whole run in one pass, but the
                ' For bound was fixed from the starting length. Padding the tail with spaces keeps
                ' st long enough that every later pass still has a first character to remove.
                ' Those trailing spaces go through the plain-character branch and draw as blanks.
                st = st.Remove(0, 1) & "   "
                ' s1 is the text between the opening and closing "$". The closing "$" is left at
                ' the head, so the Remove at the bottom of the loop discards it. For example,
                ' "$ab$c" gives s1 = "ab" and leaves st starting with "$c". Without a closing "$",
                ' IndexOf returns -1 and Strings.Left throws.
                ii = st.IndexOf("$")
                s1 = Strings.Left(st, ii)
                s2 = ""
                ' s2 is s1.Length + 2 spaces. The next line removes the s1.Length characters of
                ' the run and appends s2, so st grows by two more and never runs short before the
                ' final pass.
                For sp = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, ii) & s2
                g.DrawString(s1, fnti, Brushes.Black, xx + i + 3, yy)
                ' A "$" run is drawn in fnti whatever font set is chosen, at 32 px per character.
                i = i + s1.Length * 32
                ' j rises by one unit per character of the run although each takes 32 px. At su =
                ' 20, a single 17-character run already passes the 540 px limit while j is only
                ' 17.
                j = j + s1.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' "Ò" and "Ó" draw a raised 2 or 3 (12 px up) as an exponent. "~" and "¡" draw a
                ' small 3 or 4 on the baseline.
                g.DrawString("2", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' The scratch bitmap still holds the previous bracket glyph, so it is cleared to
                ' white before each new one is drawn.
                gsita2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gsita2.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                ' The 50×100 scratch glyph is drawn at 50×200, doubling its height so the bracket
                ' spans a stacked fraction.
                g.DrawImage(imgsita2, xx + i + 5, yy - 12, 50, 200)
                i = i + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gsita2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gsita2.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(imgsita2, xx + i + 3, yy - 12, 50, 200)
                ' The closing forms advance 12 px (14 - 5 + 3) against 11 px for the opening ones,
                ' and they are placed 2 px further left in their cell.
                i = i + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gsita2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gsita2.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(imgsita2, xx + i + 5, yy - 12, 50, 200)
                i = i + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gsita2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gsita2.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(imgsita2, xx + i + 3, yy - 12, 50, 200)
                i = i + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' An "&…&" radical is cut out with the same padding scheme as "$". Its closing "&"
                ' is left at the head for the loop's final Remove.
                st = st.Remove(0, 1) & "   "
                ii = st.IndexOf("&")
                s1 = Strings.Left(st, ii)
                s2 = ""
                For sp = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, ii) & s2
                ' The radical sign uses fnt, the regular 20 pt font, even when the bold set is
                ' chosen. It takes 19 px and one width unit before its contents.
                g.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)
                i = i + 19
                j = j + 1
                ' ss1 is a working copy of the radical's contents. For "&12&", i advances 19 for
                ' the sign and 15 for each digit, and the overline then runs from 22 px left of
                ' the final pen position to 5 px right of it.
                ss1 = s1
                ' "&…&" draws a radical and then its contents inline, scaled down less than a
                ' fraction would be.
                For cn = 1 To s1.Length
                    If Strings.Left(ss1, 1) >= "a" And Strings.Left(ss1, k) < "{" Then
                        g.DrawString(Strings.Left(ss1, 1), fonttype3, Brushes.Black, xx + i, yy - 6 + 3)
                        If Strings.Left(ss1, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            i = i + 18
                        Else
                            i = i + 18
                        End If
                        j = j + 1
                    ElseIf Strings.Left(ss1, 1) = "^" Then
                        ' Inside a radical, "^" draws a small 2 in fntt on the baseline and takes
                        ' only 10 px.
                        g.DrawString("2", fntt, Brushes.Black, xx + i, yy)
                        i = i + 10
                        j = j + 1
                    ElseIf Strings.Left(ss1, 1) >= "'" And Strings.Left(ss1, 1) < ":" Then
                        g.DrawString(Strings.Left(ss1, 1), fonttype1, Brushes.Black, xx + i, yy - 6 + 7)
                        i = i + 15
                        j = j + 1
                    Else
                        g.DrawString(Strings.Left(ss1, 1), fonttype1, Brushes.Black, xx + i, yy - 6 + 7)
                        i = i + 23
                        j = j + 1
                    End If
                    ' Each inner pass drops the head of ss1 and leaves st untouched. st's own
                    ' closing "&" is removed by the outer loop's bottom Remove.
                    ss1 = ss1.Remove(0, 1)
                Next
                ' The overline length is estimated at 16 px per character of the radical's
                ' contents.
                g.DrawLine(pen1b, xx + i - s1.Length * 16 + 10, yy + 1, xx + i + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                jj = st.IndexOf("@")
                s1 = Strings.Left(st, jj)
                s2 = ""
                For sp = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, jj) & s2
                ' An "@" run is drawn with one DrawString call in the body font and advanced 16 px
                ' per character whatever the glyphs' real widths, so "@ab@" advances 32 px and 2
                ' units.
                g.DrawString(s1, fonttype1, Brushes.Black, xx + i + 3, yy)
                i = i + s1.Length * 16
                j = j + s1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                jj = st.IndexOf("¢")
                s1 = Strings.Left(st, jj)
                s2 = ""
                For sp = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, jj) & s2
                ' The arc starts 8 px right of the run's start. With a start angle of 185° and a
                ' sweep of 170°, it draws the upper part of a 10 px tall ellipse over the text.
                g.DrawString(s1, fonttype1, Brushes.Black, xx + i + 3, yy)
                If s1.Length = 2 Then
                    ' The arc over the run is 24 px wide for two characters and 36 px otherwise.
                    g.DrawArc(pen1b, xx + i + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + i + 8, yy - 2, 36, 10, 185, 170)
                End If

                i = i + s1.Length * 16
                j = j + s1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' "+" stacked over "-" fills one 17 px cell.
                g.DrawString("+", fonttype1, Brushes.Black, xx + i + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + i + 3, yy + 8)
                i = i + 17
                j = j + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12

                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' "#numerator/denominator#" is a fraction token. For "#3/14#", ss1 = "3" and ss2 =
                ' "14". The numerator must be followed by "/" and the denominator by "#";
                ' otherwise IndexOf returns -1 and Strings.Left throws. Both Remove calls pad st
                ' so the loop keeps enough characters.
                st = st.Remove(0, 1) & "  "
                ii = st.IndexOf("/")
                ss1 = Strings.Left(st, ii)
                st = st.Remove(0, ii + 1) & "                   　  "
                ii = st.IndexOf("#")
                ss2 = Strings.Left(st, ii)
                st = st.Remove(0, ii) & "                    　 "

                ' A 2 px gap precedes every fraction, including the "0" and denominator-1
                ' shortcuts below.
                i = i + 2
                ' A numerator of "0" prints just "0", and a denominator of "1" prints the
                ' numerator inline. Neither case draws a fraction bar.
                If ss1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + i, yy)
                    i = i + 15
                    j = j + 1
                ElseIf ss2 = "1" Then
                    g.DrawString(ss1, fonttype1, Brushes.Black, xx + i, yy)
                    ' With a denominator of 1, the numerator is drawn as plain text at 15 px per
                    ' character, so "#12/1#" shows as 12 and advances 30 px and 2 units.
                    i = i + ss1.Length * 15
                    j = j + ss1.ToString.Length
                ElseIf ss1.ToString.Length < ss2.ToString.Length Then
                    ' The shorter numerator is centred over the denominator by shifting it 7 px
                    ' for each character of difference. For "3" over "14", kaikomi = (2 - 1) * 7 =
                    ' 7.
                    kaikomi = (ss2.ToString.Length - ss1.ToString.Length) * 7
                    ' x1 is a separate pen for the numerator, starting 5 px into the fraction. i
                    ' is not moved until the whole fraction has been drawn.
                    Dim x1 As Integer = xx + i + 5
                    Dim y2 As Integer = 0
                    Dim x2n As Integer = 0
                    Dim x3 As Integer = 0
                    Dim kaikomi2 As Integer = 0
                    Dim x2 As Integer = 0
                    Dim i1 As Integer

                    For i1 = 0 To ss1.Length - 1
                        If ss1.Substring(i1, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, x1 + kaikomi, yy - 12)
                            ' x2n marks where an overline would begin, 20 px past the sign's left
                            ' edge. sqrtX keeps the pen 17 px past it, which is where the overline
                            ' drawn below actually starts.
                            x2n = x1 + 15 + 5
                            x1 = x1 + 15 + 2
                            y2 = 6
                            kaikomi2 = 2
                            sqrtX = x1
                            kk = ss1.Length - ss1.IndexOf("√")
                        ElseIf ss1.Substring(i1, 1) = "Æ" Then
                            ' In a numerator, "Æ" stacks "+" at yy - 14 over "-" at yy - 4 in a 14
                            ' px cell. That is 12 px higher and 3 px narrower than the inline "Æ".
                            g.DrawString("+", fonttype1, Brushes.Black, x1 + kaikomi, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, x1 + kaikomi, yy - 4)
                            x1 = x1 + 14
                        ElseIf ss1.Substring(i1, 1) = "^" Then
                            ' In the numerator, "^" and "~" draw a small 2 or 3 at the numerator's
                            ' own top, 4 px into the cell, and take 10 px instead of 14.
                            g.DrawString("2", fonttype2, Brushes.Black, x1 + kaikomi + 4, yy - 12)
                            x1 = x1 + 10
                        ElseIf ss1.Substring(i1, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, x1 + kaikomi + 4, yy - 12)

                            x1 = x1 + 10
                        ElseIf ss1.Substring(i1, 1) >= "a" And ss1.Substring(i1, 1) <= "z" Then
                            ' Numerator letters use the italic font and sit 3 px above numerator
                            ' digits.
                            g.DrawString(ss1.Substring(i1, 1), fonttype3, Brushes.Black, x1 + kaikomi, yy - 12 - 5 + 2)
                            x1 = x1 + 14
                        Else
                            g.DrawString(ss1.Substring(i1, 1), fonttype1, Brushes.Black, x1 + kaikomi, yy - 12)
                            x1 = x1 + 14
                        End If
                        ' Once a radical has been seen in the numerator, the position of a later
                        ' "+" or "-" is kept in x3. This lets the radical's overline stop at that
                        ' sign instead of running to the end of the numerator.
                        If y2 = 6 Then
                            If ss1.Substring(i1, 1) = "+" Or ss1.Substring(i1, 1) = "-" Then
                                ' x1 has already moved 14 px past the sign, so x3 lands 5 px into
                                ' the sign's cell. A later sign overwrites x3, so the last sign
                                ' after the radical decides where the overline ends.
                                x3 = x1 + 5 - 14
                            End If
                        End If
                    Next

                    If ss1.IndexOf("√") >= 0 Then
                        ' The overline runs from just after the radical over kk characters at 15
                        ' px each, or to x3 when a sign follows the root. kk counts the numerator
                        ' characters from the "√" to the end.
                        g.DrawLine(pen1b, sqrtX + kaikomi, yy - 11, If(x3 > 0, x3 + kaikomi, sqrtX + kaikomi + 15 * kk - 7), yy - 11)
                    End If

                    ' Here the numerator is the shorter part, so kaikomi moved the numerator. The
                    ' denominator starts unshifted at xx + i + 5, and each character is placed by
                    ' its index at 15 px rather than by a running pen.
                    For i1 = 0 To ss2.Length - 1
                        If ss2.Substring(i1, 1) >= "a" And ss2.Substring(i1, 1) <= "z" Then
                            ' Denominator glyphs sit 23 px below the numerator row (yy - 12 + 23 =
                            ' yy + 11) at a fixed 15 px pitch. The fraction bar between the two
                            ' rows is drawn at yy + 13.
                            g.DrawString(ss2.Substring(i1, 1), fonttype3, Brushes.Black, xx + i + 5 + 15 * i1, 23 + yy - 12 - 5 + 2)
                        ElseIf ss2.Substring(i1, 1) = "^" Then
                            ' A "^" or "~" in the denominator draws a small 2 or 3 5 px into its
                            ' cell and 2 px lower than denominator digits.
                            g.DrawString("2", fonttype2, Brushes.Black, xx + i + 5 + 5 + 15 * i1, 23 + yy - 12 + 2)
                        ElseIf ss2.Substring(i1, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + i + 5 + 5 + 15 * i1, 23 + yy - 12 + 2)
                        ElseIf ss2.Substring(i1, 1) = "ß" Then
                            ' "ß" and "á" draw a radical in the denominator with a 10 px or a 25
                            ' px overline.
                            g.DrawString("√", fonttype1, Brushes.Black, xx + i + 5 + 15 * i1, 23 + yy - 8)
                            lineflag = True
                            ' The overline starts 25 px right of where the sign was drawn, at yy +
                            ' 16, just above the lowered characters that lineflag now produces.
                            g.DrawLine(pen1b, xx + i + 15 + 15 * (i1 + 1), 25 + yy - 9, xx + i + 15 + 15 * (i1 + 1) + 10, 25 + yy - 9)
                        ElseIf ss2.Substring(i1, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + i + 5 + 15 * i1, 23 + yy - 8)
                            lineflag = True
                            g.DrawLine(pen1b, xx + i + 15 + 15 * (i1 + 1), 25 + yy - 9, xx + i + 15 + 15 * (i1 + 1) + 25, 25 + yy - 9)
                        Else
                            ' lineflag drops the remaining denominator characters 4 px so they
                            ' clear a radical's overline. "Þ" or a radical in the denominator sets
                            ' it, and "Ý" clears it. It stays set for the rest of this call.
                            If lineflag = False Then
                                g.DrawString(ss2.Substring(i1, 1), fonttype1, Brushes.Black, xx + i + 5 + 15 * i1, 23 + yy - 12)
                            Else
                                g.DrawString(ss2.Substring(i1, 1), fonttype1, Brushes.Black, xx + i + 5 + 15 * i1, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' The bar length follows the denominator: 13 px per character plus 5. For
                    ' "14", i2 = 31, so the bar runs from xx + i + 5 to xx + i + 44.
                    i2 = ss2.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + i2 + 13, 25 + yy - 12)
                    ' i moves past the whole fraction by i2 + 12. For "#3/14#" that is 43 px, on
                    ' top of the 2 px gap added earlier.
                    i = i + i2 + 7 + 5
                    ' The fraction counts as its denominator length plus one unit, so "3/14" adds
                    ' 3, whatever the numerator's length.
                    j = j + ss2.ToString.Length + 1
                Else
                    ' When the numerator is at least as long as the denominator, the denominator
                    ' is the part shifted right by kaikomi. kaikomi2 adds 2 px more after a
                    ' radical in the numerator.
                    kaikomi = (ss1.ToString.Length - ss2.ToString.Length) * 7
                    Dim x1 As Integer = xx + i + 5
                    Dim y2 As Integer = 0
                    Dim x2n As Integer = 0
                    Dim x3 As Integer = 0
                    Dim kaikomi2 As Integer = 0
                    Dim x2 As Integer = 0
                    Dim i1 As Integer
                    For i1 = 0 To ss1.Length - 1

                        If ss1.Substring(i1, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, x1, yy - 12)
                            x2n = x1 + 15 + 5
                            x1 = x1 + 15 + 2

                            y2 = 6
                            kaikomi2 = 2
                        ElseIf ss1.Substring(i1, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, x1, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, x1, yy - 4)
                            x1 = x1 + 14
                        ElseIf ss1.Substring(i1, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, x1 + 4, yy - 12)
                            x1 = x1 + 10
                        ElseIf ss1.Substring(i1, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, x1 + 4, yy - 12)
                            x1 = x1 + 10
                        ElseIf ss1.Substring(i1, 1) >= "a" And ss1.Substring(i1, 1) <= "z" Then
                            g.DrawString(ss1.Substring(i1, 1), fonttype3, Brushes.Black, x1, yy - 12 - 5)
                            x1 = x1 + 14
                        Else
                            g.DrawString(ss1.Substring(i1, 1), fonttype1, Brushes.Black, x1, yy - 12)
                            x1 = x1 + 14
                        End If
                        If y2 = 6 Then
                            If ss1.Substring(i1, 1) = "+" Or ss1.Substring(i1, 1) = "-" Then
                                x3 = x1 + 5 - 14

                            End If
                        End If

                    Next
                    ' y2 = 6 marks a radical in the numerator. Its overline ends at x3 if a sign
                    ' followed the radical, otherwise at the end of the numerator (x2). y2 also
                    ' widens the fraction bar by 6 px.
                    If y2 = 6 Then
                        x2 = x1 + 5
                        ' When x3 is set it lies at least 14 px left of x2, so the choice comes
                        ' down to whether a sign followed the radical.
                        If x2 > x3 And x3 > 0 Then
                            g.DrawLine(pen1b, x2n, yy - 11, x3, yy - 11)
                        Else
                            g.DrawLine(pen1b, x2n, yy - 11, x2, yy - 11)
                        End If

                    End If

                    ' Example: for "#12/3#", kaikomi = (2 - 1) * 7 = 7, so with no radical the 3
                    ' is drawn at xx + i + 12, under the middle of the two-digit numerator.
                    For i1 = 0 To ss2.Length - 1
                        If ss2.Substring(i1, 1) >= "a" And ss2.Substring(i1, 1) <= "z" Then
                            g.DrawString(ss2.Substring(i1, 1), fonttype3, Brushes.Black, xx + i + 5 + kaikomi + kaikomi2 + 15 * i1, 23 + yy - 12 - 5 + 2)
                        ElseIf ss2.Substring(i1, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + i + 5 + 5 + kaikomi + kaikomi2 + 15 * i1, 23 + yy - 12 + 2)
                        ElseIf ss2.Substring(i1, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + i + 5 + 5 + kaikomi + kaikomi2 + 15 * i1, 23 + yy - 12 + 2)
                        ElseIf ss2.Substring(i1, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + i + 5 + kaikomi + kaikomi2 + 15 * i1, 23 + yy - 8)
                            lineflag = True
                            g.DrawLine(pen1b, xx + i + 15 + kaikomi + kaikomi2 + 15 * (i1 + 1), 25 + yy - 9, xx + i + 15 + kaikomi + kaikomi2 + 15 * (i1 + 1) + 10, 25 + yy - 9)
                        ElseIf ss2.Substring(i1, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + i + 5 + kaikomi + kaikomi2 + 15 * i1, 23 + yy - 8)
                            lineflag = True
                            g.DrawLine(pen1b, xx + i + 15 + kaikomi + kaikomi2 + 15 * (i1 + 1), 25 + yy - 9, xx + i + 15 + kaikomi + kaikomi2 + 15 * (i1 + 1) + 25, 25 + yy - 9)
                        Else
                            If lineflag = False Then
                                g.DrawString(ss2.Substring(i1, 1), fonttype1, Brushes.Black, xx + i + 5 + kaikomi + kaikomi2 + 15 * i1, 23 + yy - 12)
                            Else
                                g.DrawString(ss2.Substring(i1, 1), fonttype1, Brushes.Black, xx + i + 5 + kaikomi + kaikomi2 + 15 * i1, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' The bar length follows the numerator here: 14 px per character plus 5. For
                    ' "12/3", i2 = 33, and the bar runs from xx + i + 5 to xx + i + 40, or to xx +
                    ' i + 46 with a radical.
                    i2 = ss1.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + i2 + 7 + y2, 25 + yy - 12)
                    ' This simplifies to i2 + 7 + y2, which is 40 px for "12/3", or 46 with a
                    ' radical in the numerator.
                    i = i + i2 + 7 + 5 + y2 - 5
                    ' The fraction counts as its numerator length plus one unit.
                    j = j + ss1.ToString.Length + 1
                End If
            Else
                ' Anything not matched above, including digits, signs, kana and spaces, is drawn
                ' as itself in the body font at the current pen position.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + i, yy)
                ' LenB counts Shift_JIS bytes, so a one-byte character advances 14 px and 1 unit,
                ' and a two-byte character 28 px and 2 units. "°" takes the two-byte branch but
                ' advances only 12 px.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    i = i + 14
                    j = j + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        i = i + 12
                    Else
                        i = i + 28
                    End If
                    j = j + 2
                End If

            End If

            ' This is the wrap rule. j counts width units (narrow = 1, wide = 2) and i counts
            ' pixels; the line wraps when j reaches su * 2 or i passes 27 * su. With su = 20, that
            ' is 40 units or more than 540 px. Each new line is 40 px lower.
            If j >= (su * 2) Or i > 27 * su Then

                ' The current character is removed only at the loop bottom, so Mid(st, 2, 1) is
                ' the next character. A following comma or full stop is drawn at the end of the
                ' ending line, so a line never starts with punctuation. The appended space keeps
                ' st long enough for the remaining passes.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + i, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                kk = i
                j = 0
                yy = yy + line
                i = 0
            End If
            ' This Remove is what advances the scan. Multi-character tokens above leave their last
            ' consumed character, such as the closing marker, at the head for it to drop.
            st = st.Remove(0, 1)
        Next
        ' The scratch bitmap and its Graphics were created for this call and are released here.
        gsita2.Dispose()
        imgsita2.Dispose()

    End Sub

    ''' <summary>
    ''' Uses the same markup and wrapping rules as gyou2, drawing onto g3.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' Differs from gyou2 in some tokens: it has no "Þ" or "Ý" markers and no lineflag, and it
        ' tests lowercase letters as the range a to z. Its fraction branches handle fewer special
        ' characters.
        Dim i, j, line, ii, jj, kk, kaikomi, i2 As Integer
        Dim s1, s2, ss1, ss2, st1 As String
        Dim imgsita2 As New Bitmap(50, 100)
        Dim gsita2 As Graphics = Graphics.FromImage(imgsita2)
        line = 40
        yy = 12 + yy
        i = 0
        j = 0

        For k = 1 To st.Length

            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + i, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i = i + 22
                Else
                    i = i + 15
                End If
                j = j + 1

            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                ii = st.IndexOf("$")
                s1 = Strings.Left(st, ii)
                s2 = ""
                For sp = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, ii) & s2
                g3.DrawString(s1, fnti, Brushes.Black, xx + i + 3, yy)
                i = i + s1.Length * 32
                j = j + s1.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                gsita2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gsita2.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(imgsita2, xx + i + 5, yy - 12, 50, 200)
                i = i + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gsita2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gsita2.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(imgsita2, xx + i + 3, yy - 12, 50, 200)
                i = i + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gsita2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gsita2.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(imgsita2, xx + i + 5, yy - 12, 50, 200)
                i = i + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gsita2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gsita2.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(imgsita2, xx + i + 3, yy - 12, 50, 200)
                i = i + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                ii = st.IndexOf("&")
                s1 = Strings.Left(st, ii)
                s2 = ""
                For sp = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, ii) & s2
                g3.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)
                i = i + 19
                j = j + 1
                ss1 = s1
                For cn = 1 To s1.Length
                    If Strings.Left(ss1, 1) >= "a" And Strings.Left(ss1, k) < "{" Then
                        ' Inside a radical, letters use fntcc and other characters use fnt,
                        ' whichever font set was chosen, where gyou2 uses fonttype3 and fonttype1.
                        g3.DrawString(Strings.Left(ss1, 1), fntcc, Brushes.Black, xx + i, yy - 6 + 3)
                        If Strings.Left(ss1, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            i = i + 18
                        Else
                            i = i + 18
                        End If
                        j = j + 1
                    ElseIf Strings.Left(ss1, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + i, yy)
                        i = i + 10
                        j = j + 1
                    ElseIf Strings.Left(ss1, 1) >= "'" And Strings.Left(ss1, 1) < ":" Then
                        g3.DrawString(Strings.Left(ss1, 1), fnt, Brushes.Black, xx + i, yy - 6 + 7)
                        i = i + 15
                        j = j + 1
                    Else
                        g3.DrawString(Strings.Left(ss1, 1), fnt, Brushes.Black, xx + i, yy - 6 + 7)
                        i = i + 23
                        j = j + 1
                    End If
                    ss1 = ss1.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + i - s1.Length * 16 + 10, yy + 1, xx + i + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                jj = st.IndexOf("@")
                s1 = Strings.Left(st, jj)
                s2 = ""
                For sp = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, jj) & s2
                g3.DrawString(s1, fonttype1, Brushes.Black, xx + i + 3, yy)
                i = i + s1.Length * 16
                j = j + s1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                jj = st.IndexOf("¢")
                s1 = Strings.Left(st, jj)
                s2 = ""
                For sp = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, jj) & s2
                g3.DrawString(s1, fonttype1, Brushes.Black, xx + i + 3, yy)
                If s1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + i + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + i + 8, yy - 2, 36, 10, 185, 170)
                End If

                i = i + s1.Length * 16
                j = j + s1.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + i + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + i + 3, yy + 8)
                i = i + 17
                j = j + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                j = j + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                j = j + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "
                ii = st.IndexOf("/")
                ss1 = Strings.Left(st, ii)
                st = st.Remove(0, ii + 1) & "                   　  "
                ii = st.IndexOf("#")
                ss2 = Strings.Left(st, ii)
                st = st.Remove(0, ii) & "                    　 "

                i = i + 2
                If ss1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + i, yy)
                    i = i + 15
                    j = j + 1
                ElseIf ss2 = "1" Then
                    g3.DrawString(ss1, fonttype1, Brushes.Black, xx + i, yy)
                    i = i + ss1.Length * 15
                    j = j + ss1.ToString.Length
                ElseIf ss1.ToString.Length < ss2.ToString.Length Then
                    kaikomi = (ss2.ToString.Length - ss1.ToString.Length) * 7
                    Dim x1 As Integer = xx + i + 5
                    Dim y2 As Integer = 0
                    Dim x2n As Integer = 0
                    Dim x3 As Integer = 0
                    Dim kaikomi2 As Integer = 0
                    Dim x2 As Integer = 0
                    Dim i1 As Integer

                    For i1 = 0 To ss1.Length - 1
                        If ss1.Substring(i1, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, x1 + kaikomi, yy - 12)
                            x2n = x1 + 15 + 5
                            x1 = x1 + 15 + 2

                            y2 = 6
                            kaikomi2 = 2
                        ElseIf ss1.Substring(i1, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, x1 + kaikomi, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, x1 + kaikomi, yy - 4)
                            x1 = x1 + 14
                        ElseIf ss1.Substring(i1, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, x1 + kaikomi + 4, yy - 12)
                            x1 = x1 + 10
                        ElseIf ss1.Substring(i1, 1) >= "a" And ss1.Substring(i1, 1) <= "z" Then
                            g3.DrawString(ss1.Substring(i1, 1), fonttype3, Brushes.Black, x1 + kaikomi, yy - 12 - 5 + 2)
                            x1 = x1 + 14
                        Else
                            g3.DrawString(ss1.Substring(i1, 1), fonttype1, Brushes.Black, x1 + kaikomi, yy - 12)
                            x1 = x1 + 14
                        End If
                        If y2 = 6 Then
                            If ss1.Substring(i1, 1) = "+" Or ss1.Substring(i1, 1) = "-" Then
                                x3 = x1 + 5 - 14
                            End If
                        End If
                    Next
                    ' The overline runs from x2n to x3, or to the numerator end x1 + 5 when no
                    ' sign followed the radical, with both ends shifted by kaikomi.
                    If y2 = 6 Then g3.DrawLine(pen1b, x2n + kaikomi, yy - 11, If(x3 > 0, x3, x1 + 5) + kaikomi, yy - 11)

                    ' Only letters get special handling in this denominator. "^", "~", "ß" and "á"
                    ' fall to the else branch and are drawn as themselves in fonttype1.
                    For i1 = 0 To ss2.Length - 1
                        If ss2.Substring(i1, 1) >= "a" And ss2.Substring(i1, 1) <= "z" Then
                            g3.DrawString(ss2.Substring(i1, 1), fonttype3, Brushes.Black, xx + i + 5 + 15 * i1, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(ss2.Substring(i1, 1), fonttype1, Brushes.Black, xx + i + 5 + 15 * i1, 23 + yy - 12)
                        End If
                    Next
                    i2 = ss2.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + i2 + 13, 25 + yy - 12)
                    i = i + i2 + 7 + 5
                    j = j + ss2.ToString.Length + 1
                Else
                    kaikomi = (ss1.ToString.Length - ss2.ToString.Length) * 7
                    Dim x1 As Integer = xx + i + 5
                    Dim y2 As Integer = 0
                    Dim x2n As Integer = 0
                    Dim x3 As Integer = 0
                    Dim kaikomi2 As Integer = 0
                    Dim x2 As Integer = 0
                    Dim i1 As Integer
                    For i1 = 0 To ss1.Length - 1

                        If ss1.Substring(i1, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, x1, yy - 12)
                            x2n = x1 + 15 + 5
                            x1 = x1 + 15 + 2

                            y2 = 6
                            kaikomi2 = 2
                        ElseIf ss1.Substring(i1, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, x1, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, x1, yy - 4)
                            x1 = x1 + 14
                        ElseIf ss1.Substring(i1, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, x1 + 4, yy - 12)
                            x1 = x1 + 10
                        ElseIf ss1.Substring(i1, 1) >= "a" And ss1.Substring(i1, 1) <= "z" Then
                            g3.DrawString(ss1.Substring(i1, 1), fonttype3, Brushes.Black, x1, yy - 12 - 5 + 2)
                            x1 = x1 + 14
                        Else
                            g3.DrawString(ss1.Substring(i1, 1), fonttype1, Brushes.Black, x1, yy - 12)
                            x1 = x1 + 14
                        End If
                        If y2 = 6 Then
                            If ss1.Substring(i1, 1) = "+" Or ss1.Substring(i1, 1) = "-" Then
                                x3 = x1 + 5 - 14
                            End If
                        End If

                    Next
                    If y2 = 6 Then
                        x2 = x1 + 5
                        If x2 > x3 And x3 > 0 Then
                            g3.DrawLine(pen1b, x2n, yy - 11, x3, yy - 11)
                        Else
                            g3.DrawLine(pen1b, x2n, yy - 11, x2, yy - 11)
                        End If

                    End If

                    For i1 = 0 To ss2.Length - 1
                        If ss2.Substring(i1, 1) >= "a" And ss2.Substring(i1, 1) <= "z" Then
                            g3.DrawString(ss2.Substring(i1, 1), fonttype3, Brushes.Black, xx + i + 5 + kaikomi + kaikomi2 + 15 * i1, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(ss2.Substring(i1, 1), fonttype1, Brushes.Black, xx + i + 5 + kaikomi + kaikomi2 + 15 * i1, 23 + yy - 12)
                        End If
                    Next
                    i2 = ss1.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + i2 + 7 + y2, 25 + yy - 12)
                    i = i + i2 + 7 + 5 + y2 - 5
                    j = j + ss1.ToString.Length + 1
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + i, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    i = i + 14
                    j = j + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        i = i + 12
                    Else
                        i = i + 28
                    End If
                    j = j + 2
                End If

            End If

            If j >= (su * 2) Or i > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + i, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                kk = i
                j = 0
                yy = yy + line
                i = 0
            End If
            st = st.Remove(0, 1)
        Next

        gsita2.Dispose()
        imgsita2.Dispose()
    End Sub

    ''' <summary>
    ''' This walks the string with gyou2's advance rules without drawing on the sheet. It returns
    ''' the pixel offset of the last "=" from the start of its line, or 0 if there is none. xx and
    ''' yy do not affect the result; only st and su do. Its per-token advances must stay in step
    ''' with gyou2, or aligned answer lines drift apart.
    ''' </summary>
    Function GyouIti(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) As Integer
        Dim i, j, line, ii, jj, kk, kaikomi, ww, i2, sqrtX As Integer
        Dim s1, s2, ss1, ss2, st1 As String
        Dim imgsita2 As New Bitmap(50, 100)
        Dim gsita2 As Graphics = Graphics.FromImage(imgsita2)
        Dim lineflag As Boolean = False
        line = 40
        yy = 12 + yy
        i = 0
        j = 0

        ' Its advances and wrap test repeat gyou2's. Only "=" gets a branch of its own, which
        ' records the offset and then advances 14 px and one unit, the same as gyou2's plain
        ' branch does for "=".
        For k = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                lineflag = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                lineflag = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, k) < "{" Then
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i = i + 22
                Else
                    i = i + 15
                End If
                j = j + 1
            ElseIf Strings.Left(st, 1) = "=" Then
                ' The offset to the "=" left edge is kept, and the "=" then advances 14 px as in
                ' gyou2. A wrap resets i, so an "=" on a wrapped line is measured from that
                ' line's start.
                ww = i
                i = i + 14
                j = j + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                ii = st.IndexOf("$")
                s1 = Strings.Left(st, ii)
                s2 = ""
                For sp = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, ii) & s2
                i = i + s1.Length * 32
                j = j + s1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                gsita2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gsita2.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                i = i + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gsita2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gsita2.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                i = i + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gsita2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gsita2.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                i = i + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gsita2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gsita2.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                i = i + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                ii = st.IndexOf("&")
                s1 = Strings.Left(st, ii)
                s2 = ""
                For sp = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, ii) & s2
                i = i + 19
                j = j + 1
                ss1 = s1
                For cn = 1 To s1.Length
                    If Strings.Left(ss1, 1) >= "a" And Strings.Left(ss1, k) < "{" Then
                        If Strings.Left(ss1, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            i = i + 18
                        Else
                            i = i + 18
                        End If
                        j = j + 1
                    ElseIf Strings.Left(ss1, 1) = "^" Then
                        i = i + 10
                        j = j + 1
                    ElseIf Strings.Left(ss1, 1) >= "'" And Strings.Left(ss1, 1) < ":" Then
                        i = i + 15
                        j = j + 1
                    Else
                        i = i + 23
                        j = j + 1
                    End If
                    ss1 = ss1.Remove(0, 1)
                Next
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                jj = st.IndexOf("@")
                s1 = Strings.Left(st, jj)
                s2 = ""
                For sp = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, jj) & s2
                i = i + s1.Length * 16
                j = j + s1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                jj = st.IndexOf("¢")
                s1 = Strings.Left(st, jj)
                s2 = ""
                For sp = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, jj) & s2
                If s1.Length = 2 Then
                Else
                End If
                i = i + s1.Length * 16
                j = j + s1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                i = i + 17
                j = j + 1

            ElseIf Strings.Left(st, 1) = "^" Then
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                i = i + 12

                j = j + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "
                ii = st.IndexOf("/")
                ss1 = Strings.Left(st, ii)
                st = st.Remove(0, ii + 1) & "                   　  "
                ii = st.IndexOf("#")
                ss2 = Strings.Left(st, ii)
                st = st.Remove(0, ii) & "                    　 "
                ' A fraction costs the same width here as in gyou2: a 2 px gap, then one of the
                ' four size rules below.
                i = i + 2

                If ss1 = "0" Then
                    i = i + 15
                    j = j + 1
                ElseIf ss2 = "1" Then
                    i = i + ss1.Length * 15
                    j = j + ss1.ToString.Length
                ElseIf ss1.ToString.Length < ss2.ToString.Length Then
                    kaikomi = (ss2.ToString.Length - ss1.ToString.Length) * 7
                    Dim x1 As Integer = xx + i + 5
                    Dim y2 As Integer = 0
                    Dim x2n As Integer = 0
                    Dim x3 As Integer = 0
                    Dim kaikomi2 As Integer = 0
                    Dim x2 As Integer = 0
                    Dim i1 As Integer

                    ' The numerator walk only updates locals. The width added to i comes from i2
                    ' below, so these x1 values do not change the returned offset.
                    For i1 = 0 To ss1.Length - 1
                        If ss1.Substring(i1, 1) = "√" Then
                            x2n = x1 + 15 + 5
                            x1 = x1 + 15 + 2
                            y2 = 6
                            kaikomi2 = 2
                            sqrtX = x1
                            kk = ss1.Length - ss1.IndexOf("√")
                        ElseIf ss1.Substring(i1, 1) = "Æ" Then
                            x1 = x1 + 14

                        ElseIf ss1.Substring(i1, 1) = "^" Then
                            x1 = x1 + 10
                        ElseIf ss1.Substring(i1, 1) >= "a" And ss1.Substring(i1, 1) <= "z" Then
                            x1 = x1 + 14
                        Else
                            x1 = x1 + 14
                        End If
                        If y2 = 6 Then
                            If ss1.Substring(i1, 1) = "+" Or ss1.Substring(i1, 1) = "-" Then
                                x3 = x1 + 5 - 14
                            End If
                        End If
                    Next

                    If ss1.IndexOf("√") > 0 Then
                    End If

                    For i1 = 0 To ss2.Length - 1
                        If ss2.Substring(i1, 1) >= "a" And ss2.Substring(i1, 1) <= "z" Then
                        ElseIf ss2.Substring(i1, 1) = "^" Then
                        ElseIf ss2.Substring(i1, 1) = "ß" Then
                            lineflag = True
                        ElseIf ss2.Substring(i1, 1) = "á" Then
                            lineflag = True
                        Else
                            If lineflag = False Then
                            Else
                            End If
                        End If
                    Next
                    ' For a longer denominator the fraction adds i2 + 12, as in gyou2.
                    i2 = ss2.ToString.Length * 13 + 5
                    i = i + i2 + 7 + 5
                    j = j + ss2.ToString.Length + 1
                Else
                    kaikomi = (ss1.ToString.Length - ss2.ToString.Length) * 7
                    Dim x1 As Integer = xx + i + 5
                    Dim y2 As Integer = 0
                    Dim x2n As Integer = 0
                    Dim x3 As Integer = 0
                    Dim kaikomi2 As Integer = 0
                    Dim x2 As Integer = 0
                    Dim i1 As Integer
                    For i1 = 0 To ss1.Length - 1

                        If ss1.Substring(i1, 1) = "√" Then

                            x2n = x1 + 15 + 5
                            x1 = x1 + 15 + 2

                            y2 = 6
                            kaikomi2 = 2
                        ElseIf ss1.Substring(i1, 1) = "Æ" Then
                            x1 = x1 + 14
                        ElseIf ss1.Substring(i1, 1) = "^" Then
                            x1 = x1 + 10
                        ElseIf ss1.Substring(i1, 1) >= "a" And ss1.Substring(i1, 1) <= "z" Then
                            x1 = x1 + 14
                        Else
                            x1 = x1 + 14
                        End If
                        If y2 = 6 Then
                            If ss1.Substring(i1, 1) = "+" Or ss1.Substring(i1, 1) = "-" Then
                                x3 = x1 + 5 - 14
                            End If
                        End If
                    Next
                    If y2 = 6 Then
                        x2 = x1 + 5
                        If x2 > x3 And x3 > 0 Then
                        Else
                        End If
                    End If

                    For i1 = 0 To ss2.Length - 1
                        If ss2.Substring(i1, 1) >= "a" And ss2.Substring(i1, 1) <= "z" Then
                        ElseIf ss2.Substring(i1, 1) = "^" Then
                        ElseIf ss2.Substring(i1, 1) = "ß" Then
                            lineflag = True
                        ElseIf ss2.Substring(i1, 1) = "á" Then
                            lineflag = True
                        Else
                            If lineflag = False Then
                            Else
                            End If
                        End If
                    Next
                    i2 = ss1.ToString.Length * 14 + 5
                    ' For a numerator at least as long as the denominator, this adds i2 + 7 + y2,
                    ' so a radical in the numerator widens the fraction by 6 px here too.
                    i = i + i2 + 7 + 5 + y2 - 5
                    j = j + ss1.ToString.Length + 1
                End If
            Else
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    i = i + 14
                    j = j + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        i = i + 12
                    Else
                        i = i + 28
                    End If
                    j = j + 2
                End If

            End If

            ' Because the wrap rule matches gyou2's, an "=" that gyou2 would push onto a later
            ' line is measured from that later line's start here as well.
            If j >= (su * 2) Or i > 27 * su Then

                ' Punctuation carried to the end of a line is consumed without advancing i, as in
                ' gyou2, so it does not change any offset already recorded.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                kk = i
                j = 0
                yy = yy + line
                i = 0
            End If
            st = st.Remove(0, 1)
        Next
        gsita2.Dispose()
        imgsita2.Dispose()
        ' ww is 0 when st has no "=", and also when "=" is its first character. Callers compute x1
        ' - x2 from these values, so a step with no "=" is shifted by name1's whole offset.
        Return ww
    End Function

    ''' <summary>
    ''' RadioButton1 picks the bold font set. fonttype1 is body text, fonttype2 small digits,
    ''' fonttype3 italic letters, and fonttype4 the title.
    ''' </summary>
    Private Sub Form107_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The fonttype fields are assigned before any drawing call, because gyou2 and GyouIti read
        ' them on every pass.
        If Form105.RadioButton1.Checked = True Then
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

        Dim i, j, x, xx, n, su, yy As Integer
        Dim ii As Integer
        Dim s1 As String

        ' Slots 0 to 100 are copied from Form105. Slots 101 to 120 of the larger arrays stay
        ' Nothing.
        For ii = 0 To 100
            ' This is a snapshot: later reassignments of Form105's arrays are not seen by this
            ' form, whose drawing is done once here in Load.
            mondai(ii) = Form105.mondai(ii)
            moniti(ii) = Form105.moniti(ii)
            monstkota0(ii) = Form105.monstkota0(ii)
            monstkota1(ii) = Form105.monstkota1(ii)
            monstkota2(ii) = Form105.monstkota2(ii)
            monkotas(ii) = Form105.monkotas(ii)
        Next

        ' These defaults equal RadioButton5's values, so six problems are laid out unless another
        ' count is chosen.
        Dim num As Integer = 6
        Dim ys As Integer = 125
        Dim offset As Integer = 100

        ' These choose how many problems to draw and the row spacing. With 4 problems (ys = 190,
        ' offset = 200), (1) and (2) sit at y 180 and (3) and (4) at y 560. If none of these
        ' buttons is checked, the defaults above (6 problems) stay.
        If Form105.RadioButton5.Checked = True Then
            num = 6
            ys = 125
            offset = 100
        End If
        ' Each later If overwrites the earlier one's values, so if more than one of these were
        ' checked, the last one tested would win.
        If Form105.RadioButton7.Checked = True Then
            num = 4
            ys = 190
            offset = 200
        End If
        If Form105.RadioButton6.Checked = True Then
            num = 2
            ys = 125
            offset = 100
        End If

        Dim moji As String
        Dim n1, n2, n3, n4, n5, n6, l1, l2, l3, l4, l5, l6, l7, l8 As String
        Dim moniti1, moniti2, moniti3, moniti4, moniti5, moniti6, moniti7 As String
        Dim name1, name2, name3, name4, name5, name6, name7, name8, name9, name10, name11, name12, name13 As String
        Dim monnum1 As Integer
        Dim s2 As String
        Dim x1, x2 As Integer

        ' A new Bitmap starts transparent, so it is filled white first; otherwise printing and the
        ' clipboard would get a transparent background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' RadioButton40 chooses between a fixed prefix followed by TextBox8's text, starting at x
        ' 190, and TextBox7's text alone, starting at x 100.
        If Form105.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form105.TextBox8.Text, fonttype4, Brushes.Black, 190, 10)

        Else
            g.DrawString(Form105.TextBox7.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        ' This draws the class, number and name box at the top right of the questions. It is
        ' repeated for the answer key at 1274.
        If Form105.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            ' The 550×60 box spans x 740 to 1290 and y 30 to 90, and the label drawn at (800, 50)
            ' sits inside it.
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        '解答
        x = 1040
        yy = 70
        ' The answer-key header repeats the question header 1040 px lower, with a fixed suffix
        ' appended to the title.
        If Form105.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form105.TextBox8.Text & "解答", fonttype4, Brushes.Black, 190, 10 + x)
        Else
            g.DrawString(Form105.TextBox7.Text & "解答", fonttype4, Brushes.Black, 100, 10 + x)
        End If

        If Form105.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + x)
            g.DrawRectangle(pen1b, 740, 30 + x, 550, 60)
        End If

        ' Slot 0 is overwritten with the instruction line, which is drawn once, in the answer
        ' section at y 90 + 1040.
        mondai(0) = "連立方程式を解きなさい。"
        ' With su = 25, this line would wrap at 50 units or past 675 px.
        gyou2(0, 90 + x, mondai(0), 25)

        For ii = 1 To num
            ' x is reused as a vertical offset, 0 for the question and 1040 for the answer, and yy
            ' stays 0, so 86 + yy is a fixed 86 px indent.
            x = 0
            yy = 0
            s1 = mondai(ii)
            ' Each mondai entry holds two equations separated by "\". Without the separator,
            ' IndexOf returns -1 and Substring throws.
            n = s1.IndexOf("\")
            n1 = s1.Substring(0, n)
            n2 = s1.Substring(n + 1)
            ' Problems are laid out in pairs. Even numbers go in the right column at x 650, odd
            ' numbers in the left column at x 0. Odd ones are pushed down by ys so each shares a
            ' row with the next even one. With ys = 125 and offset = 100, (1) and (2) sit at y 150
            ' and (3) and (4) at y 400.
            If ii Mod 2 = 0 Then
                x = 0
                ' StrConv with Wide turns only the number into full-width digits. For problem 1
                ' the label is a narrow "(", a wide 1 and a narrow ")", which gyou2 advances 14 +
                ' 28 + 14 = 56 px, clear of the brace at +70.
                gyou2(650, ys * ii + x - offset, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)

                ' A 150 px brace covers both equations of the problem, the second being 55 px
                ' lower.
                gkakko(650 + 70, ys * ii + x - offset + 10, 150)
                ' Equations start 86 px into the column, past the label and the brace at +70. They
                ' wrap at 40 units or past 540 px.
                gyou2(86 + yy + 650, ys * ii + x - offset, n1, 20)
                gyou2(86 + yy + 650, ys * ii + x - offset + 20 + 35, n2, 20)
            Else


                ' ys * ii + ys equals ys * (ii + 1), the row of the next even problem, so each odd
                ' problem lines up with its right-hand partner.
                gyou2(0, ys * ii + ys + x - offset, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                gkakko(70, ys * ii + ys + x - offset + 10, 150)
                gyou2(86 + yy, ys * ii + ys + x - offset, n1, 20)
                gyou2(86 + yy, ys * ii + ys + x - offset + 20 + 35, n2, 20)

            End If
            ' The answer key is 1040 px lower than the questions. Each answer reuses its
            ' question's ys * ii position plus 1040, so it mirrors the question's place in the
            ' upper half of the 1940 px sheet.
            x = 1040
            ' moniti selects the worked-solution layout. Values other than 5 to 9 draw no answer
            ' for that problem in the key.
            Select Case moniti(ii)
                Case 5
                    s1 = mondai(ii)
                    n = s1.IndexOf("\")
                    n1 = s1.Substring(0, n)
                    n2 = s1.Substring(n + 1)
                    ' Each answer case splits mondai again for its own copy of the equations.
                    ' monkotas must also contain "\"; otherwise n is -1 and Substring throws.
                    s1 = monkotas(ii)
                    n = s1.IndexOf("\")
                    moniti1 = s1.Substring(0, n)
                    moniti2 = s1.Substring(n + 1)
                    s1 = monstkota0(ii)
                    n = s1.IndexOf("\")
                    ' For layout 5, monstkota0 must hold five "\"-separated fields (name1 to
                    ' name5), and monkotas holds "x\y", drawn as "x,y".
                    name1 = s1.Substring(0, n)
                    s1 = s1.Substring(n + 1)
                    n = s1.IndexOf("\")
                    name2 = s1.Substring(0, n)
                    s1 = s1.Substring(n + 1)
                    n = s1.IndexOf("\")
                    name3 = s1.Substring(0, n)
                    s1 = s1.Substring(n + 1)
                    n = s1.IndexOf("\")
                    name4 = s1.Substring(0, n)
                    name5 = s1.Substring(n + 1)
                    If ii Mod 2 = 0 Then
                        If ii = 10 Then
                            gyou2(650, ys * ii + x - offset, "(10)", 35)
                        Else

                            gyou2(650, ys * ii + x - offset, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                        End If
                        gkakko(650 + 70, ys * ii + x - offset + 10, 150)
                        gyou2(86 + yy + 650, ys * ii + x - offset, n1, 20)
                        gyou2(86 + yy + 650, ys * ii + x - offset + 20 + 35, n2, 20)
                        ' The "x,y" answer goes at the lower right of the worked block.
                        gyou2(86 + yy + 650 + 200 + 200, ys * ii + x - offset + 200 + 10, moniti1 & "," & moniti2, 20)
                        ' The steps form a column 220 px right of the equations, 30 px apart.
                        ' name2 starts 20 px left of name3 on the same row.
                        gyou2(86 + yy + 650 + 220, ys * ii + x - offset, name1, 20)
                        gyou2(86 + yy + 650 + 220, ys * ii + x - offset + 30, name3, 20)
                        gyou2(86 + yy + 650 + 200, ys * ii + x - offset + 30, name2, 20)
                        gyou2(86 + yy + 650 + 220, ys * ii + x - offset + 60, name4, 20)

                        ' name5 is skipped when it equals trimmed name4, so an identical last line
                        ' is not printed twice.
                        If name4.Trim <> name5 Then
                            ' name5 is indented 70 px more than the step column and sits 90 px
                            ' down, below the rule drawn at +70.
                            gyou2(86 + yy + 650 + 250 + 70, ys * ii + x - offset + 90, name5, 20)
                        End If
                        ' monstkota1 goes 30 px further right than the step column at +120, and
                        ' monstkota2 goes 70 px further right of that at +150, above the answer at
                        ' +210.
                        gyou2(86 + yy + 650 + 250, ys * ii + x - offset + 120, monstkota1(ii), 20)
                        gyou2(86 + yy + 650 + 250 + 70, ys * ii + x - offset + 90 + 60, monstkota2(ii), 20)

                        ' This draws a 200 px rule under the first block of steps.
                        g.DrawLine(pen1b, 86 + yy + 650 + 200, ys * ii + x - offset + 70, 86 + yy + 650 + 200 + 200, ys * ii + x - offset + 70)
                    Else

                        ' The left column repeats the right-column layout with no 650 px shift and
                        ' with the row moved to ys * (ii + 1).
                        gyou2(0, ys * ii + ys + x - offset, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                        gkakko(70, ys * ii + ys + x - offset + 10, 150)
                        gyou2(86 + yy, ys * ii + ys + x - offset, n1, 20)
                        gyou2(86 + yy, ys * ii + ys + x - offset + 20 + 35, n2, 20)
                        gyou2(86 + yy + 200 + 200, ys * ii + ys + x - offset + 200 + 10, moniti1 & "," & moniti2, 20)
                        gyou2(86 + yy + 200 + 20, ys * ii + ys + x - offset, name1, 20)
                        gyou2(86 + yy + 200 + 20, ys * ii + ys + x - offset + 30, name3, 20)
                        gyou2(86 + yy + 200, ys * ii + ys + x - offset + 30, name2, 20)
                        gyou2(86 + yy + 200 + 20, ys * ii + ys + x - offset + 60, name4, 20)

                        If name4.Trim <> name5 Then
                            gyou2(86 + yy + 250 + 70, ys * ii + ys + x - offset + 90, name5, 20)
                        End If
                        gyou2(86 + yy + 250, ys * ii + ys + x - offset + 120, monstkota1(ii), 20)
                        gyou2(86 + yy + 250 + 70, ys * ii + ys + x - offset + 90 + 60, monstkota2(ii), 20)

                        g.DrawLine(pen1b, 86 + yy + 200, ys * ii + ys + x - offset + 70, 86 + yy + 200 + 200, ys * ii + ys + x - offset + 70)

                    End If
                Case 6
                    s1 = mondai(ii)
                    n = s1.IndexOf("\")
                    n1 = s1.Substring(0, n)
                    n2 = s1.Substring(n + 1)
                    s1 = monkotas(ii)
                    n = s1.IndexOf("\")
                    moniti1 = s1.Substring(0, n)
                    moniti2 = s1.Substring(n + 1)
                    s1 = monstkota0(ii)
                    n = s1.IndexOf("\")
                    ' For layout 6, monstkota0 holds three fields. They are drawn as a column
                    ' aligned on their "=" signs, with monstkota1 below.
                    name1 = s1.Substring(0, n)
                    s1 = s1.Substring(n + 1)
                    n = s1.IndexOf("\")
                    name2 = s1.Substring(0, n)
                    name3 = s1.Substring(n + 1)
                    If ii Mod 2 = 0 Then
                        If ii = 10 Then
                            gyou2(650, ys * ii + x - offset, "(10)", 35)
                        Else

                            gyou2(650, ys * ii + x - offset, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                        End If
                        gkakko(650 + 70, ys * ii + x - offset + 10, 150)
                        gyou2(86 + yy + 650, ys * ii + x - offset, n1, 20)
                        gyou2(86 + yy + 650, ys * ii + x - offset + 20 + 35, n2, 20)
                        ' In layout 6 the "x,y" answer sits 130 px down, level with the row below
                        ' monstkota1.
                        gyou2(86 + yy + 650 + 200 + 200, ys * ii + x - offset + 130, moniti1 & "," & moniti2, 20)
                        gyou2(86 + yy + 650 + 220, ys * ii + x - offset, name1, 20)
                        ' These calls line up each step's "=" under name1's by shifting the step
                        ' by x1 - x2. If name1's "=" is at 90 px and name2's at 60 px, name2 is
                        ' drawn 30 px further right.
                        x1 = GyouIti(86 + yy + 650 + 220, ys * ii + x - offset, name1, 20)
                        ' Both measurements use su = 20, the same width gyou2 draws these lines
                        ' with, so the offsets match what is drawn.
                        x2 = GyouIti(86 + yy + 650 + 220, ys * ii + x - offset, name2, 20)
                        gyou2(86 + yy + 650 + 220 + x1 - x2, ys * ii + x - offset + 30, name2, 20)
                        x2 = GyouIti(86 + yy + 650 + 220, ys * ii + x - offset + 60, name3, 20)
                        gyou2(86 + yy + 650 + 220 + x1 - x2, ys * ii + x - offset + 60, name3, 20)
                        ' monstkota1 is not aligned on "="; it starts at the column edge 90 px
                        ' down.
                        gyou2(86 + yy + 650 + 220, ys * ii + x - offset + 60 + 30, monstkota1(ii), 20)
                    Else

                        gyou2(0, ys * ii + ys + x - offset, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                        gkakko(70, ys * ii + ys + x - offset + 10, 150)
                        gyou2(86 + yy, ys * ii + ys + x - offset, n1, 20)
                        gyou2(86 + yy, ys * ii + ys + x - offset + 20 + 35, n2, 20)
                        gyou2(86 + yy + 200 + 200, ys * ii + ys + x - offset + 130, moniti1 & "," & moniti2, 20)
                        gyou2(86 + yy + 200 + 20, ys * ii + ys + x - offset, name1, 20)
                        x1 = GyouIti(86 + yy + 200 + 20, ys * ii + x - offset, name1, 20)
                        ' The y passed here differs from the row gyou2 draws on, but GyouIti's
                        ' result depends only on st and su, so the offset is the same.
                        x2 = GyouIti(86 + yy + 200 + 20, ys * ii + ys + x - offset + 30, name2, 20)
                        gyou2(86 + yy + 200 + 20 + x1 - x2, ys * ii + ys + x - offset + 30, name2, 20)
                        x2 = GyouIti(86 + yy + 200 + 20, ys * ii + ys + x - offset + 60, name3, 20)

                        gyou2(86 + yy + 200 + 20 + x1 - x2, ys * ii + ys + x - offset + 60, name3, 20)
                        gyou2(86 + yy + 200 + 20, ys * ii + ys + x - offset + 60 + 30, monstkota1(ii), 20)

                    End If
                Case 7
                    s1 = mondai(ii)
                    n = s1.IndexOf("\")
                    n1 = s1.Substring(0, n)
                    n2 = s1.Substring(n + 1)
                    s1 = monkotas(ii)
                    n = s1.IndexOf("\")
                    moniti1 = s1.Substring(0, n)
                    moniti2 = s1.Substring(n + 1)
                    s1 = monstkota0(ii)
                    n = s1.IndexOf("\")
                    name1 = s1.Substring(0, n)
                    s1 = s1.Substring(n + 1)
                    n = s1.IndexOf("\")
                    name2 = s1.Substring(0, n)
                    s1 = s1.Substring(n + 1)
                    n = s1.IndexOf("\")
                    name3 = s1.Substring(0, n)
                    s1 = s1.Substring(n + 1)
                    n = s1.IndexOf("\")
                    name4 = s1.Substring(0, n)
                    name5 = s1.Substring(n + 1)
                    ' For layouts 7 and 8, monstkota0 and monstkota1 each need five "\"-separated
                    ' fields.
                    s1 = monstkota1(ii)
                    n = s1.IndexOf("\")
                    name7 = s1.Substring(0, n)
                    s1 = s1.Substring(n + 1)
                    n = s1.IndexOf("\")
                    name8 = s1.Substring(0, n)
                    s1 = s1.Substring(n + 1)
                    n = s1.IndexOf("\")
                    name9 = s1.Substring(0, n)
                    s1 = s1.Substring(n + 1)
                    n = s1.IndexOf("\")
                    name10 = s1.Substring(0, n)
                    name11 = s1.Substring(n + 1)
                    ' monstkota2 is optional. When it is empty, the two lines stay blank;
                    ' otherwise it must contain "\".
                    If monstkota2(ii) <> "" Then
                        s1 = monstkota2(ii)
                        n = s1.IndexOf("\")
                        name12 = s1.Substring(0, n)
                        name13 = s1.Substring(n + 1)
                    Else
                        name12 = ""
                        name13 = ""
                    End If
                    If ii Mod 2 = 0 Then
                        gyou2(650, ys * ii + x - offset, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                        gkakko(650 + 70, ys * ii + x - offset + 10, 150)
                        gyou2(86 + yy + 650, ys * ii + x - offset, n1, 20)
                        gyou2(86 + yy + 650, ys * ii + x - offset + 20 + 35, n2, 20)
                        ' In layouts 7 and 8 the answer sits 150 px right of the two steps' column
                        ' start and 200 px down, below both blocks.
                        gyou2(86 + yy + 650 + 150 + 200, ys * ii + x - offset + 200 + 0, moniti1 & "," & moniti2, 20)

                        gyou2(86 + yy + 650 + 220, ys * ii + x - offset, name1, 20)
                        gyou2(86 + yy + 650 + 220, ys * ii + x - offset + 30, name2, 20)
                        ' name3 starts 20 px left of name2 on the same row, the same pattern that
                        ' name9 and name8 repeat in the second block.
                        gyou2(86 + yy + 650 + 200, ys * ii + x - offset + 30, name3, 20)
                        gyou2(86 + yy + 650 + 220, ys * ii + x - offset + 60, name4, 20)
                        ' name5 sits 250 px right of name4 and 20 px higher, past the end of the
                        ' rule drawn next.
                        gyou2(86 + yy + 650 + 220 + 250, ys * ii + x - offset + 60 - 20, name5, 20)

                        ' The rule spans 250 px from the column's left edge, 70 px down, between
                        ' the third step row and the second block.
                        g.DrawLine(pen1b, 86 + yy + 650 + 200, ys * ii + x - offset + 70, 86 + yy + 650 + 200 + 250, ys * ii + x - offset + 70)

                        ' The second block repeats the first block's pattern 100 px lower, with
                        ' name7 to name11 in place of name1 to name5.
                        gyou2(86 + yy + 650 + 220, ys * ii + x - offset + 100, name7, 20)
                        gyou2(86 + yy + 650 + 220, ys * ii + x - offset + 100 + 30, name8, 20)
                        gyou2(86 + yy + 650 + 200, ys * ii + x - offset + 100 + 30, name9, 20)
                        gyou2(86 + yy + 650 + 220, ys * ii + x - offset + 100 + 30 + 30, name10, 20)
                        gyou2(86 + yy + 650 + 220 + 250, ys * ii + x - offset + 100 + 30 + 30 - 20, name11, 20)

                        ' The second rule sits 170 px down, 100 px below the first.
                        g.DrawLine(pen1b, 86 + yy + 650 + 200, ys * ii + x - offset + 170, 86 + yy + 650 + 200 + 250, ys * ii + x - offset + 170)

                        ' name12 and name13 go at the left of the column, 130 and 160 px down,
                        ' under the second equation. When monstkota2 was empty, these are empty
                        ' strings and draw nothing.
                        gyou2(86 + yy + 650, ys * ii + x - offset + 100 + 30, name12, 20)
                        gyou2(86 + yy + 650, ys * ii + x - offset + 100 + 30 + 30, name13, 20)
                    Else

                        ' The left column repeats the same layout with no 650 px shift and with
                        ' the row moved to ys * (ii + 1).
                        gyou2(0, ys * ii + ys + x - offset, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                        gkakko(70, ys * ii + ys + x - offset + 10, 150)
                        gyou2(86 + yy, ys * ii + ys + x - offset, n1, 20)
                        gyou2(86 + yy, ys * ii + ys + x - offset + 20 + 35, n2, 20)

                        gyou2(86 + yy + 150 + 200, ys * ii + ys + x - offset + 200 + 0, moniti1 & "," & moniti2, 20)

                        gyou2(86 + yy + 220, ys * ii + ys + x - offset, name1, 20)
                        gyou2(86 + yy + 220, ys * ii + ys + x - offset + 30, name2, 20)
                        gyou2(86 + yy + 200, ys * ii + ys + x - offset + 30, name3, 20)
                        gyou2(86 + yy + 220, ys * ii + ys + x - offset + 60, name4, 20)
                        gyou2(86 + yy + 220 + 250, ys * ii + ys + x - offset + 60 - 20, name5, 20)

                        g.DrawLine(pen1b, 86 + yy + 200, ys * ii + ys + x - offset + 70, 86 + yy + 200 + 250, ys * ii + ys + x - offset + 70)

                        gyou2(86 + yy + 220, ys * ii + ys + x - offset + 100, name7, 20)
                        gyou2(86 + yy + 220, ys * ii + ys + x - offset + 100 + 30, name8, 20)
                        gyou2(86 + yy + 200, ys * ii + ys + x - offset + 100 + 30, name9, 20)
                        gyou2(86 + yy + 220, ys * ii + ys + x - offset + 100 + 30 + 30, name10, 20)
                        gyou2(86 + yy + 220 + 250, ys * ii + ys + x - offset + 100 + 30 + 30 - 20, name11, 20)

                        g.DrawLine(pen1b, 86 + yy + 200, ys * ii + ys + x - offset + 170, 86 + yy + 200 + 250, ys * ii + ys + x - offset + 170)

                        gyou2(86 + yy, ys * ii + ys + x - offset + 100 + 30, name12, 20)
                        gyou2(86 + yy, ys * ii + ys + x - offset + 100 + 30 + 30, name13, 20)

                    End If
                Case 8
                    s1 = mondai(ii)
                    n = s1.IndexOf("\")
                    n1 = s1.Substring(0, n)
                    n2 = s1.Substring(n + 1)
                    s1 = monkotas(ii)
                    n = s1.IndexOf("\")
                    moniti1 = s1.Substring(0, n)
                    moniti2 = s1.Substring(n + 1)
                    s1 = monstkota0(ii)
                    n = s1.IndexOf("\")
                    name1 = s1.Substring(0, n)
                    s1 = s1.Substring(n + 1)
                    n = s1.IndexOf("\")
                    name2 = s1.Substring(0, n)
                    s1 = s1.Substring(n + 1)
                    n = s1.IndexOf("\")
                    name3 = s1.Substring(0, n)
                    s1 = s1.Substring(n + 1)
                    n = s1.IndexOf("\")
                    name4 = s1.Substring(0, n)
                    name5 = s1.Substring(n + 1)
                    s1 = monstkota1(ii)
                    n = s1.IndexOf("\")
                    name7 = s1.Substring(0, n)
                    s1 = s1.Substring(n + 1)
                    n = s1.IndexOf("\")
                    name8 = s1.Substring(0, n)
                    s1 = s1.Substring(n + 1)
                    n = s1.IndexOf("\")
                    name9 = s1.Substring(0, n)
                    s1 = s1.Substring(n + 1)
                    n = s1.IndexOf("\")
                    name10 = s1.Substring(0, n)
                    name11 = s1.Substring(n + 1)
                    If monstkota2(ii) <> "" Then
                        s1 = monstkota2(ii)
                        n = s1.IndexOf("\")
                        name12 = s1.Substring(0, n)
                        name13 = s1.Substring(n + 1)
                    Else
                        name12 = ""
                        name13 = ""
                    End If
                    If ii Mod 2 = 0 Then
                        gyou2(650, ys * ii + x - offset, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                        gkakko(650 + 70, ys * ii + x - offset + 10, 150)
                        gyou2(86 + yy + 650, ys * ii + x - offset, n1, 20)
                        gyou2(86 + yy + 650, ys * ii + x - offset + 20 + 35, n2, 20)
                        ' Only the steps move right in layout 8; the answer stays where layout 7
                        ' puts it.
                        gyou2(86 + yy + 650 + 150 + 200, ys * ii + x - offset + 200 + 0, moniti1 & "," & moniti2, 20)

                        ' Layout 8 uses the steps of layout 7 shifted 100 px right, without name5
                        ' and name11.
                        gyou2(86 + yy + 650 + 220 + 100, ys * ii + x - offset, name1, 20)
                        gyou2(86 + yy + 650 + 220 + 100, ys * ii + x - offset + 30, name2, 20)
                        gyou2(86 + yy + 650 + 200 + 100, ys * ii + x - offset + 30, name3, 20)
                        gyou2(86 + yy + 650 + 220 + 100, ys * ii + x - offset + 60, name4, 20)

                        g.DrawLine(pen1b, 86 + yy + 650 + 200 + 100, ys * ii + x - offset + 70, 86 + yy + 650 + 200 + 250 + 100, ys * ii + x - offset + 70)

                        gyou2(86 + yy + 650 + 220 + 100, ys * ii + x - offset + 100, name7, 20)
                        gyou2(86 + yy + 650 + 220 + 100, ys * ii + x - offset + 100 + 30, name8, 20)
                        gyou2(86 + yy + 650 + 200 + 100, ys * ii + x - offset + 100 + 30, name9, 20)
                        gyou2(86 + yy + 650 + 220 + 100, ys * ii + x - offset + 100 + 30 + 30, name10, 20)

                        g.DrawLine(pen1b, 86 + yy + 650 + 200 + 100, ys * ii + x - offset + 170, 86 + yy + 650 + 200 + 250 + 100, ys * ii + x - offset + 170)

                        ' name12 and name13 keep layout 7's place at the left, unshifted.
                        gyou2(86 + yy + 650, ys * ii + x - offset + 100 + 30, name12, 20)
                        gyou2(86 + yy + 650, ys * ii + x - offset + 100 + 30 + 30, name13, 20)
                    Else

                        gyou2(0, ys * ii + ys + x - offset, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                        gkakko(70, ys * ii + ys + x - offset + 10, 150)
                        gyou2(86 + yy, ys * ii + ys + x - offset, n1, 20)
                        gyou2(86 + yy, ys * ii + ys + x - offset + 20 + 35, n2, 20)

                        gyou2(86 + yy + 150 + 200, ys * ii + ys + x - offset + 200 + 0, moniti1 & "," & moniti2, 20)

                        gyou2(86 + yy + 220 + 100, ys * ii + ys + x - offset, name1, 20)
                        gyou2(86 + yy + 220 + 100, ys * ii + ys + x - offset + 30, name2, 20)
                        gyou2(86 + yy + 200 + 100, ys * ii + ys + x - offset + 30, name3, 20)
                        gyou2(86 + yy + 220 + 100, ys * ii + ys + x - offset + 60, name4, 20)

                        g.DrawLine(pen1b, 86 + yy + 200 + 100, ys * ii + ys + x - offset + 70, 86 + yy + 200 + 250 + 100, ys * ii + ys + x - offset + 70)

                        gyou2(86 + yy + 220 + 100, ys * ii + ys + x - offset + 100, name7, 20)
                        gyou2(86 + yy + 220 + 100, ys * ii + ys + x - offset + 100 + 30, name8, 20)
                        gyou2(86 + yy + 200 + 100, ys * ii + ys + x - offset + 100 + 30, name9, 20)
                        gyou2(86 + yy + 220 + 100, ys * ii + ys + x - offset + 100 + 30 + 30, name10, 20)

                        g.DrawLine(pen1b, 86 + yy + 200 + 100, ys * ii + ys + x - offset + 170, 86 + yy + 200 + 250 + 100, ys * ii + ys + x - offset + 170)

                        gyou2(86 + yy, ys * ii + ys + x - offset + 100 + 30, name12, 20)
                        gyou2(86 + yy, ys * ii + ys + x - offset + 100 + 30 + 30, name13, 20)

                    End If
                Case 9
                    s1 = mondai(ii)
                    n = s1.IndexOf("\")
                    n1 = s1.Substring(0, n)
                    n2 = s1.Substring(n + 1)
                    s1 = monkotas(ii)
                    n = s1.IndexOf("\")
                    moniti1 = s1.Substring(0, n)
                    moniti2 = s1.Substring(n + 1)
                    s1 = monstkota0(ii)
                    n = s1.IndexOf("\")
                    name1 = s1.Substring(0, n)
                    s1 = s1.Substring(n + 1)
                    n = s1.IndexOf("\")
                    name2 = s1.Substring(0, n)
                    ' For layout 9, monstkota0 holds three fields, the third kept as name5.
                    ' monstkota1 and monstkota2 are taken whole.
                    name5 = s1.Substring(n + 1)
                    name3 = monstkota1(ii)
                    name4 = monstkota2(ii)
                    If ii Mod 2 = 0 Then
                        If ii = 10 Then
                            gyou2(650, ys * ii + x - offset, "(10)", 35)
                        Else

                            gyou2(650, ys * ii + x - offset, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                        End If
                        gkakko(650 + 70, ys * ii + x - offset + 10, 150)
                        gyou2(86 + yy + 650, ys * ii + x - offset, n1, 20)
                        gyou2(86 + yy + 650, ys * ii + x - offset + 20 + 35, n2, 20)
                        gyou2(86 + yy + 650 + 80 + 80, ys * ii + x - offset, name1, 20)
                        ' name1's "=" offset is the anchor. name2 and name5 are drawn shifted by
                        ' x1 - x2, so their "=" signs line up under name1's.
                        x1 = GyouIti(86 + yy + 650 + 80 + 80, ys * ii + x - offset, name1, 20)
                        ' name2 is measured with su = 35, the same width gyou2 draws it with
                        ' below, so its offset matches the drawn line even if it would have
                        ' wrapped at 20.
                        x2 = GyouIti(86 + yy + 650 + 80 + 80, ys * ii + x - offset + 50, name2, 35)
                        ' These steps are drawn with su = 35, so their lines wrap later than the
                        ' equations above them.
                        gyou2(86 + yy + 650 + x1 - x2 + 80 + 80, ys * ii + x - offset + 50, name2, 35)

                        x2 = GyouIti(86 + yy + 650 + 80 + 80, ys * ii + x - offset + 100, name5, 35)

                        gyou2(86 + yy + 650 + x1 - x2 + 80 + 80, ys * ii + x - offset + 100, name5, 35)

                        ' name3, name4 and the answer form a second column 190 px further right,
                        ' on rows 50, 100 and 150.
                        gyou2(86 + yy + 650 + 270 + 80, ys * ii + x - offset + 50, name3, 35)

                        gyou2(86 + yy + 650 + 270 + 80, ys * ii + x - offset + 100, name4, 35)

                        ' The answer is drawn with su = 35 like the steps, 150 px down at the foot
                        ' of the second column.
                        gyou2(86 + yy + 650 + 270 + 80, ys * ii + x - offset + 150, moniti1 & "," & moniti2, 35)
                    Else

                        gyou2(0, ys * ii + ys + x - offset, "(" & StrConv(ii.ToString, VbStrConv.Wide) & ")", 35)
                        gkakko(70, ys * ii + ys + x - offset + 10, 150)
                        gyou2(86 + yy, ys * ii + ys + x - offset, n1, 20)
                        gyou2(86 + yy, ys * ii + ys + x - offset + 20 + 35, n2, 20)
                        gyou2(86 + yy + 80 + 80, ys * ii + ys + x - offset, name1, 20)
                        x1 = GyouIti(86 + yy + 80 + 80, ys * ii + ys + x - offset, name1, 20)
                        x2 = GyouIti(86 + yy + 80 + 80, ys * ii + ys + x - offset + 50, name2, 35)
                        gyou2(86 + yy + x1 - x2 + 80 + 80, ys * ii + ys + x - offset + 50, name2, 35)

                        x2 = GyouIti(86 + yy + 80 + 80, ys * ii + ys + x - offset + 100, name5, 35)

                        gyou2(86 + yy + x1 - x2 + 80 + 80, ys * ii + ys + x - offset + 100, name5, 35)

                        gyou2(86 + yy + 270 + 80, ys * ii + ys + x - offset + 50, name3, 35)
                        gyou2(86 + yy + 270 + 80, ys * ii + ys + x - offset + 100, name4, 35)
                        ' As in the right column, the answer goes at the foot of the second column
                        ' 150 px down.
                        gyou2(86 + yy + 270 + 80, ys * ii + ys + x - offset + 150, moniti1 & "," & moniti2, 35)

                    End If
            End Select
        Next

        ' This same bitmap is what the print handler and the clipboard copy use.
        Me.PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Clicking anywhere on the sheet asks whether to copy it, and only Yes copies.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then

            With Me.PictureBox1
                ' If no image is set, nothing is put on the clipboard.
                If Not .Image Is Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub


End Class
