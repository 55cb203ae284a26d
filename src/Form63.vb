' Builds a printable worksheet bitmap with a question half and an answer half from problem strings
' taken from Form61, shows it in PictureBox1, and lets the user print it or copy it to the
' clipboard. Form63_Load picks the font set, copies Form61's arrays into this form's fields, and
' then lays out titles and problems by calling gyou2 many times. Each call typesets one marked-up
' string onto the shared sheet img through g. gyou2 reads the string one character at a time and
' turns marker characters into math notation such as stacked fractions, roots, powers and tall
' brackets, wrapping lines by a width budget. Printing scales PictureBox1.Image to one page, and
' clicking the picture copies that same image.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Public Class Form63
    Dim memoryImage As Bitmap
    Public canvas As Bitmap = New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' The 1310 by 1940 sheet that the load handler builds. gyou2 and gkakko draw into it through
    ''' g, and it becomes PictureBox1.Image, so printing and the clipboard copy both use it.
    ''' Questions fill the top, and the answer half starts 1040 px down.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)

    Dim img2 As Bitmap = New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)

    ''' <summary>
    ''' A separate 300 by 600 surface, apart from the sheet. kakko and gyou23 draw into it through
    ''' g3, so what they draw does not land on img.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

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
    ''' The load handler fills these from Form61 for indices 0 to 100. moniti(1) picks the layout
    ''' and moniti(10) widens the rule lines. mondai(0) is the instruction line and mondai(1) to
    ''' mondai(6) are the problems. monstkota(n), monstkota(n+10) and monstkota(n+20) are up to
    ''' three answer lines for problem n, and monkotas(n) is the answer for layout 4. mondai has 121
    ''' slots, but only the first 101 are copied.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' These are Nothing until Form63_Load assigns them, and gyou2 and gyou23 pass them straight to
    ''' DrawString, so those renderers must not run before that assignment. fonttype1 is body text
    ''' and brackets, fonttype2 is the small digits for powers, fonttype3 is italic Latin letters,
    ''' and fonttype4 is the title.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font  'Taitol

    ''' <summary>
    ''' Counts bytes under Shift_JIS, so a half-width character gives 1 and a full-width one gives
    ''' 2. The renderers compare this with String.Length to choose the advance: "A" gives 1 =
    ''' Length, so it moves 14 px, while "あ" gives 2 ≠ 1, so it moves 28 px.
    ''' </summary>
    Public Overloads Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' When iLength is at least the length, the whole string comes back: sRight("abc", 5) = "abc"
    ''' and sRight("abc", 2) = "bc". A negative iLength puts the start past the end, and Substring
    ''' throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Overloads Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        '文字列のiLength分だけ右から切り出し
        sRight = If(iLength <= stTarget.Length, stTarget.Substring(stTarget.Length - iLength), stTarget)
    End Function

    ''' <summary>
    ''' Same clamping as sRight: sLeft("abc", 2) = "ab" and sLeft("abc", 9) = "abc". A negative
    ''' iLength makes Substring throw.
    ''' </summary>
    Public Overloads Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        '文字列のiLength分だけ左から切り出し
        sLeft = If(iLength <= stTarget.Length, stTarget.Substring(0, iLength), stTarget)
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click


        ' The PrintPage handler is attached before any dialog opens. Printing happens only when
        ' both the print dialog and the page setup dialog return OK; cancelling either one prints
        ' nothing.
        Dim pd As New Printing.PrintDocument()
        'PrintPageイベントに印刷処理を行うメソッドをして追加する
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        'PrintDialogの作成
        Dim pdi As New PrintDialog()
        'ドキュメントに関連付
        pdi.Document = pd

        'PageSetupDialogの作成
        Dim psd As New PageSetupDialog()
        'ドキュメントに関連付ける
        psd.Document = pd

        ' Margins are in hundredths of an inch, so 150 is 1.5 inches on each side. Setting them
        ' before the page setup dialog opens makes them its starting values, and they become
        ' e.MarginBounds in pd_PrintPage.
        psd.PageSettings.Margins.Top = 150
        psd.PageSettings.Margins.Bottom = 150
        psd.PageSettings.Margins.Right = 150
        psd.PageSettings.Margins.Left = 150
        '印刷ダイアログを表示する
        If pdi.ShowDialog() = DialogResult.OK Then
            'ページ設定ダイアログを表示する
            If psd.ShowDialog() = DialogResult.OK Then
                '印刷
                pd.Print()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The whole sheet, both halves, is scaled to fit the margin rectangle of one page, keeping
    ''' its 1310:1940 shape.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        ' Worked case: a letter page is 850 by 1100 hundredths, and less 150 on each side that
        ' leaves 550 by 800. The scale is min(550/1310 ≈ 0.420, 800/1940 ≈ 0.412) = 0.412, so the
        ' image is drawn 540 by 800 at the margin's top-left corner.
        Dim r As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        Dim scale As Double = Math.Min(r.Width / pimg.Width, r.Height / pimg.Height)
        r = New Rectangle(r.X, r.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        e.Graphics.DrawImage(PictureBox1.Image, r)
        ' Each print job produces a single page.
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Renders "{" in fntc on a white 30 by 60 tile and stretches it onto g3 at (xx-10, yy-13), 30
    ''' wide and bai tall, so bai sets the brace height. The local g hides the form's g here, so the
    ''' sheet itself is not touched. The white tile background covers whatever lay beneath it on g3.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)

        Dim img As Bitmap = New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()

    End Sub

    ''' <summary>
    ''' Same brace as kakko, but drawn onto the sheet: the scratch surface is named gk, so g here is
    ''' the form's sheet graphics.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)

        Dim img As Bitmap = New Bitmap(30, 60)
        Dim gk As Graphics = Graphics.FromImage(img)
        gk.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gk.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img, xx - 10, yy - 13, 30, bai)
        gk.Dispose()
        img.Dispose()

    End Sub

    ''' <summary>
    ''' Typesets st at (xx, yy) on the sheet. x counts pixels across the line and i counts
    ''' half-width units. The loop runs as many passes as st had characters at the start; each pass
    ''' examines the first character and removes one character at the end. Tokens that span several
    ''' characters cut their body out and append spaces, so every later pass still finds a
    ''' character; the extra spaces at the tail draw as blanks. su sets the line budget.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim x, i, y, siki, ii As Integer
        Dim s, s1, s2, s3, s4 As String
        ' A scratch tile for the tall brackets; it is refilled white before each bracket and
        ' disposed at the end.
        Dim img As Bitmap = New Bitmap(50, 100)
        Dim ig As Graphics = Graphics.FromImage(img)

        ' Þ sets this and Ý clears it, and ß or á inside a denominator also set it. It is read
        ' only when drawing denominator characters, where True lowers them by 4 px. Its value
        ' carries over to every later fraction in the same call.
        Dim ruuto As Boolean = False
        ' Line pitch: yy grows by 40 at each wrap.
        y = 40

        ' The 12 px shift lets a fraction numerator, drawn at yy-12, sit at the caller's y while
        ' ordinary text sits 12 px lower.
        yy = 12 + yy
        x = 0
        i = 0
        Dim a As Integer, b As Integer
        Dim c, jj, ix, rt, ny, rw, rx As Integer
        For ii = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                ruuto = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                ruuto = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, ii) < "{" Then
                ' Lowercase letters use the italic fonttype3. m and w advance 22 px and other
                ' letters 15 px.
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                i = i + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' $body$ is drawn as one italic run in fnti at 32 px per character. A missing
                ' closing $ makes IndexOf return -1, and Left then throws ArgumentException. Trace
                ' for "$ab$c": the first step gives "ab$c   ", siki = 2, s1 = "ab", and st becomes
                ' "$c" plus 7 spaces. The end-of-pass Remove drops that "$", and later passes see
                ' "c" and then spaces.
                st = st.Remove(0, 1) + "   "
                siki = st.IndexOf("$")
                s1 = Microsoft.VisualBasic.Strings.Left(st, siki)
                s3 = ""
                For jj = 1 To s1.Length + 2
                    s3 = s3 + " "
                Next
                st = st.Remove(0, siki) + s3
                g.DrawString(s1, fnti, Brushes.Black, xx + x + 3, yy)
                x = x + s1.Length * 32
                i = i + s1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó raise a small 2 or 3 by 12 px, as a power. ~ and ¡ draw a small 3 or 4
                ' on the baseline.
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                i = i + 1

            ElseIf Strings.Left(st, 1) = "Í" Then
                ' The parenthesis is drawn into the 50 by 100 tile and stretched to 50 by 200,
                ' doubling its height so it spans a stacked fraction. The -7 and -4 offsets pull
                ' the glyph toward the tile's left edge. The four bracket markers Í, Ì, Ú and Ù
                ' differ only in glyph and offsets.
                ig.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ig.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                ig.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ig.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                ig.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ig.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                ig.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ig.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                i = i + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' &body& draws a √ in fnt and then the body one character at a time: letters
                ' advance 18 px, characters from apostrophe up to 9 in code order (digits among
                ' them) advance 15 px, others 23 px, and ^ inside gives a small 2. A closing & is
                ' required, or Left throws.
                st = st.Remove(0, 1) + "   "
                siki = st.IndexOf("&")
                s1 = Microsoft.VisualBasic.Strings.Left(st, siki)
                s3 = ""
                For jj = 1 To s1.Length + 2
                    s3 = s3 + " "
                Next
                st = st.Remove(0, siki) + s3
                g.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                x = x + 19
                i = i + 1
                s2 = s1
                For jj = 1 To s1.Length
                    If Strings.Left(s2, 1) >= "a" And Strings.Left(s2, ii) < "{" Then
                        g.DrawString(Strings.Left(s2, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 3)
                        If Strings.Left(s2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            x = x + 18
                        Else
                            x = x + 18
                        End If
                        i = i + 1
                    ElseIf Strings.Left(s2, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + x, yy)
                        x = x + 10
                        i = i + 1
                    ElseIf Strings.Left(s2, 1) >= "'" And Strings.Left(s2, 1) < ":" Then
                        g.DrawString(Strings.Left(s2, 1), fonttype1, Brushes.Black, xx + x, yy - 6 + 7)
                        x = x + 15
                        i = i + 1
                    Else
                        g.DrawString(Strings.Left(s2, 1), fonttype1, Brushes.Black, xx + x, yy - 6 + 7)
                        x = x + 23
                        i = i + 1
                    End If
                    s2 = s2.Remove(0, 1)
                Next
                ' The overline position is estimated at 16 px per body character. For a body of
                ' "12", x gains 30 for the two digits, so the line runs from x-22 to x+5.
                g.DrawLine(pen1b, xx + x - s1.Length * 16 + 10, yy + 1, xx + x + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                ' @body@ draws the body as a single string in fonttype1 and advances 16 px per
                ' character; the closing @ is required.
                st = st.Remove(0, 1) + "   "
                siki = st.IndexOf("@")
                s1 = Microsoft.VisualBasic.Strings.Left(st, siki)
                s3 = ""
                For jj = 1 To s1.Length + 2
                    s3 = s3 + " "
                Next
                st = st.Remove(0, siki) + s3
                g.DrawString(s1, fonttype1, Brushes.Black, xx + x + 3, yy)
                x = x + s1.Length * 16
                i = i + s1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' ¢body¢ draws the body and then an arc from 185° sweeping 170°, which is the
                ' upper half of the ellipse, so it arches over the text. The arc is 24 px wide for
                ' a two-character body and 36 px for any other length.
                st = st.Remove(0, 1) + "   "
                siki = st.IndexOf("¢")
                s1 = Microsoft.VisualBasic.Strings.Left(st, siki)
                s3 = ""
                For jj = 1 To s1.Length + 2
                    s3 = s3 + " "
                Next
                st = st.Remove(0, siki) + s3
                g.DrawString(s1, fonttype1, Brushes.Black, xx + x + 3, yy)
                If s1.Length = 2 Then
                    g.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                End If
                x = x + s1.Length * 16
                i = i + s1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Builds ± by stacking + over -, 10 px apart, and advances 17 px.
                g.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                i = i + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "#" Then

                ' #num/den# holds a fraction. s1 is the text up to "/", and s2 is the text up to
                ' the closing "#". Both delimiters are required, or Left throws. The padding keeps
                ' st long enough for the remaining passes.
                st = st.Remove(0, 1) + "  "
                siki = st.IndexOf("/")
                s1 = Microsoft.VisualBasic.Strings.Left(st, siki)
                st = st.Remove(0, siki + 1) + "                   　  "
                siki = st.IndexOf("#")
                s2 = Microsoft.VisualBasic.Strings.Left(st, siki)
                st = st.Remove(0, siki) + "                    　 "
                x = x + 2
                ' Two cases bypass stacking: a numerator of "0" prints a lone 0, and a denominator
                ' of "1" prints the numerator inline at 15 px per character.
                If s1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                    x = x + 15
                    i = i + 1
                ElseIf s2 = "1" Then
                    g.DrawString(s1, fonttype1, Brushes.Black, xx + x, yy)
                    x = x + s1.Length * 15
                    i = i + s1.ToString.Length
                ElseIf s1.ToString.Length < s2.ToString.Length Then
                    ' Numerator shorter than denominator: the numerator shifts right 7 px per
                    ' character of difference so it sits centred. For #1/12#, siki = 7.
                    siki = (s2.ToString.Length - s1.ToString.Length) * 7

                    ix = xx + x + 5
                    rt = 0
                    a = 0
                    c = 0
                    ny = 0
                    b = 0
                    For jj = 0 To s1.Length - 1
                        ' A √ in the numerator records a, the start of its overline, and rw, the x
                        ' after the √ glyph. It also records rx, the count of characters from the
                        ' √ to the end, which fixes the overline length below. rt = 6 widens the
                        ' bar and ny = 2 nudges the denominator.
                        If s1.Substring(jj, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, ix + siki, yy - 12)
                            a = ix + 15 + 5
                            ix = ix + 15 + 2
                            rt = 6
                            ny = 2
                            rw = ix
                            rx = s1.Length - s1.IndexOf("√")
                        ElseIf s1.Substring(jj, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, ix + siki, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, ix + siki, yy - 4)
                            ix = ix + 14
                        ElseIf s1.Substring(jj, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, ix + siki + 4, yy - 12)
                            ix = ix + 10
                        ElseIf s1.Substring(jj, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, ix + siki + 4, yy - 12)
                            ix = ix + 10
                        ElseIf s1.Substring(jj, 1) >= "a" And s1.Substring(jj, 1) <= "z" Then
                            g.DrawString(s1.Substring(jj, 1), fonttype3, Brushes.Black, ix + siki, yy - 12 - 5 + 2)
                            ix = ix + 14
                        Else
                            g.DrawString(s1.Substring(jj, 1), fonttype1, Brushes.Black, ix + siki, yy - 12)
                            ix = ix + 14
                        End If
                        ' After a root, every + or - sets b to that sign's left x plus 5, so the
                        ' last sign wins. In the other branch, b ends the overline there, so the
                        ' root covers only the term before the sign.
                        If rt = 6 Then
                            If s1.Substring(jj, 1) = "+" Or s1.Substring(jj, 1) = "-" Then
                                b = ix + 5 - 14
                            End If
                        End If
                    Next

                    ' In this branch the overline is drawn whenever the numerator holds a √.
                    ' It spans 15 px per character from the √ to the end, less 7.
                    If s1.IndexOf("√") >= 0 Then
                        g.DrawLine(pen1b, rw + siki, yy - 11, rw + siki + 15 * rx - 7, yy - 11)
                    End If
                    ' Denominator characters sit 23 px below the numerator at a 15 px pitch,
                    ' starting at the left edge without the siki shift.
                    For jj = 0 To s2.Length - 1
                        If s2.Substring(jj, 1) >= "a" And s2.Substring(jj, 1) <= "z" Then
                            g.DrawString(s2.Substring(jj, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 12 - 5 + 2)
                        ElseIf s2.Substring(jj, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + 5 + 15 * jj, 23 + yy - 12 + 2)
                        ElseIf s2.Substring(jj, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + x + 5 + 5 + 15 * jj, 23 + yy - 12 + 2)
                        ElseIf s2.Substring(jj, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 8)
                            ruuto = True
                            g.DrawLine(pen1b, xx + x + 15 + 15 * (jj + 1), 25 + yy - 9, xx + x + 15 + 15 * (jj + 1) + 10, 25 + yy - 9)
                        ElseIf s2.Substring(jj, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 8)
                            ruuto = True
                            g.DrawLine(pen1b, xx + x + 15 + 15 * (jj + 1), 25 + yy - 9, xx + x + 15 + 15 * (jj + 1) + 25, 25 + yy - 9)
                        Else
                            If ruuto = False Then
                                g.DrawString(s2.Substring(jj, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 12)
                            Else
                                g.DrawString(s2.Substring(jj, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' The bar spans 13 px per denominator character plus 5. For #1/12#, siki = 31,
                    ' the bar runs from x+5 to x+44, and x advances 43.
                    siki = s2.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + siki + 13, 25 + yy - 12)
                    x = x + siki + 7 + 5
                    i = i + s2.ToString.Length + 1
                Else

                    ' Numerator at least as long as the denominator: here the denominator is the
                    ' one shifted right by siki, plus ny when the numerator holds a root.
                    siki = (s1.ToString.Length - s2.ToString.Length) * 7

                    ix = xx + x + 5
                    rt = 0
                    a = 0
                    c = 0
                    ny = 0
                    b = 0
                    For jj = 0 To s1.Length - 1
                        If s1.Substring(jj, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, ix, yy - 12)
                            a = ix + 15 + 5
                            ix = ix + 15 + 2
                            rt = 6
                            ny = 2
                        ElseIf s1.Substring(jj, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, ix, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, ix, yy - 4)
                            ix = ix + 14
                        ElseIf s1.Substring(jj, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, ix + 4, yy - 12)
                            ix = ix + 10
                        ElseIf s1.Substring(jj, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, ix + 4, yy - 12)
                            ix = ix + 10
                        ElseIf s1.Substring(jj, 1) >= "a" And s1.Substring(jj, 1) <= "z" Then
                            g.DrawString(s1.Substring(jj, 1), fonttype3, Brushes.Black, ix, yy - 12 - 5)
                            ix = ix + 14
                        Else
                            g.DrawString(s1.Substring(jj, 1), fonttype1, Brushes.Black, ix, yy - 12)
                            ix = ix + 14
                        End If
                        If rt = 6 Then
                            If s1.Substring(jj, 1) = "+" Or s1.Substring(jj, 1) = "-" Then
                                b = ix + 5 - 14
                            End If
                        End If
                    Next

                    ' Trace for a numerator of "√3+1" starting at P. The √ sets a = P+20 and ix =
                    ' P+17; "3" brings ix to P+31; "+" brings ix to P+45 and sets b = P+36; "1"
                    ' brings ix to P+59. So c = P+64 > b, and the overline runs from P+20 to P+36,
                    ' over the 3 alone.
                    If rt = 6 Then
                        c = ix + 5
                        If c > b And b > 0 Then
                            g.DrawLine(pen1b, a, yy - 11, b, yy - 11)
                        Else
                            g.DrawLine(pen1b, a, yy - 11, c, yy - 11)
                        End If
                    End If
                    For jj = 0 To s2.Length - 1
                        If s2.Substring(jj, 1) >= "a" And s2.Substring(jj, 1) <= "z" Then
                            g.DrawString(s2.Substring(jj, 1), fonttype3, Brushes.Black, xx + x + 5 + siki + ny + 15 * jj, 23 + yy - 12 - 5 + 2)
                        ElseIf s2.Substring(jj, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + siki + ny + 15 * jj, 23 + yy - 12 + 2)
                        ElseIf s2.Substring(jj, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + x + 5 + siki + ny + 15 * jj, 23 + yy - 12 + 2)
                        ElseIf s2.Substring(jj, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + siki + ny + 15 * jj, 23 + yy - 8)
                            ruuto = True
                            g.DrawLine(pen1b, xx + x + 15 + siki + ny + 15 * (jj + 1), 25 + yy - 9, xx + x + 15 + siki + ny + 15 * (jj + 1) + 10, 25 + yy - 9)
                        ElseIf s2.Substring(jj, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + siki + ny + 15 * jj, 23 + yy - 8)
                            ruuto = True
                            g.DrawLine(pen1b, xx + x + 15 + siki + ny + 15 * (jj + 1), 25 + yy - 9, xx + x + 15 + siki + ny + 15 * (jj + 1) + 25, 25 + yy - 9)
                        Else
                            If ruuto = False Then
                                g.DrawString(s2.Substring(jj, 1), fonttype1, Brushes.Black, xx + x + 5 + siki + ny + 15 * jj, 23 + yy - 12)
                            Else
                                g.DrawString(s2.Substring(jj, 1), fonttype1, Brushes.Black, xx + x + 5 + siki + ny + 15 * jj, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' The bar is 14 px per numerator character plus 5, lengthened by rt (6 with a
                    ' root). For #12/5#, it runs from x+5 to x+45, and x advances 40.
                    siki = s1.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + siki + 7 + rt, 25 + yy - 12)
                    x = x + siki + 7 + 5 + rt - 5
                    i = i + s1.ToString.Length + 1
                End If

            Else
                ' Any other character is drawn as plain text, and its width class comes from LenB.
                ' A single-byte character advances 14 px and counts 1 unit. A double-byte one
                ' advances 28 px and counts 2 units, except °, which is double-byte in Shift_JIS
                ' but advances only 12 px.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 14
                    i = i + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If
                    i = i + 2
                End If
            End If
            ' The line wraps once i reaches 2×su units or x passes 27×su pixels. With su = 20,
            ' that is 40 half-width units (20 full-width characters) or more than 540 px.
            If i >= (su * 2) Or x > 27 * su Then
                ' If the next character is a full-width or half-width period or comma, it is drawn
                ' at the end of this line rather than starting the next one. The current character
                ' is dropped early and a space appended, so the end-of-pass Remove consumes the
                ' punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                a = x
                i = 0
                yy = yy + y
                x = 0
            End If
            ' Outside multi-character tokens, this is the single character consumed per pass.
            st = st.Remove(0, 1)

        Next
        ig.Dispose()
        img.Dispose()

    End Sub

    ''' <summary>
    ''' Same algorithm as gyou2, drawn onto g3 instead of the sheet. This version has no Þ or Ý
    ''' markers, no ruuto, and no ß or á root markers in denominators. Root bodies use the fixed
    ''' fonts fntcc and fnt instead of the selected fonttype fields, and letters are recognised by
    ''' an a-to-z range test.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim x, i, y, siki, ii As Integer
        Dim s, s1, s2, s3, s4 As String
        Dim img As Bitmap = New Bitmap(50, 100)
        Dim ig As Graphics = Graphics.FromImage(img)

        y = 40

        yy = 12 + yy
        x = 0
        i = 0
        Dim a As Integer, b As Integer
        Dim c, jj, ix, rt, ny, rw, rx As Integer
        ' Pass count is fixed at the starting length; tokens pad st with spaces so that every pass
        ' still has a character to remove.
        For ii = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                i = i + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                siki = st.IndexOf("$")
                s1 = Microsoft.VisualBasic.Strings.Left(st, siki)
                s3 = ""
                For jj = 1 To s1.Length + 2
                    s3 = s3 + " "
                Next
                st = st.Remove(0, siki) + s3
                g3.DrawString(s1, fnti, Brushes.Black, xx + x + 3, yy)
                x = x + s1.Length * 32
                i = i + s1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ig.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ig.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                ig.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ig.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                ig.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ig.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                ig.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ig.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                i = i + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                siki = st.IndexOf("&")
                s1 = Microsoft.VisualBasic.Strings.Left(st, siki)
                s3 = ""
                For jj = 1 To s1.Length + 2
                    s3 = s3 + " "
                Next
                st = st.Remove(0, siki) + s3
                g3.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                x = x + 19
                i = i + 1
                s2 = s1
                For jj = 1 To s1.Length
                    If Strings.Left(s2, 1) >= "a" And Strings.Left(s2, ii) < "{" Then
                        g3.DrawString(Strings.Left(s2, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 3)
                        If Strings.Left(s2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            x = x + 18
                        Else
                            x = x + 18
                        End If
                        i = i + 1
                    ElseIf Strings.Left(s2, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + x, yy)
                        x = x + 10
                        i = i + 1
                    ElseIf Strings.Left(s2, 1) >= "'" And Strings.Left(s2, 1) < ":" Then
                        g3.DrawString(Strings.Left(s2, 1), fnt, Brushes.Black, xx + x, yy - 6 + 7)
                        x = x + 15
                        i = i + 1
                    Else
                        g3.DrawString(Strings.Left(s2, 1), fnt, Brushes.Black, xx + x, yy - 6 + 7)
                        x = x + 23
                        i = i + 1
                    End If
                    s2 = s2.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + x - s1.Length * 16 + 10, yy + 1, xx + x + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                siki = st.IndexOf("@")
                s1 = Microsoft.VisualBasic.Strings.Left(st, siki)
                s3 = ""
                For jj = 1 To s1.Length + 2
                    s3 = s3 + " "
                Next
                st = st.Remove(0, siki) + s3
                g3.DrawString(s1, fonttype1, Brushes.Black, xx + x + 3, yy)
                x = x + s1.Length * 16
                i = i + s1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                siki = st.IndexOf("¢")
                s1 = Microsoft.VisualBasic.Strings.Left(st, siki)
                s3 = ""
                For jj = 1 To s1.Length + 2
                    s3 = s3 + " "
                Next
                st = st.Remove(0, siki) + s3
                g3.DrawString(s1, fonttype1, Brushes.Black, xx + x + 3, yy)
                If s1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                End If
                x = x + s1.Length * 16
                i = i + s1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                i = i + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "#" Then

                ' The fraction token parses as in gyou2: both "/" and the closing "#" must be
                ' present, or Left throws.
                st = st.Remove(0, 1) + "  "
                siki = st.IndexOf("/")
                s1 = Microsoft.VisualBasic.Strings.Left(st, siki)
                st = st.Remove(0, siki + 1) + "                   　  "
                siki = st.IndexOf("#")
                s2 = Microsoft.VisualBasic.Strings.Left(st, siki)
                st = st.Remove(0, siki) + "                    　 "
                x = x + 2
                If s1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                    x = x + 15
                    i = i + 1
                ElseIf s2 = "1" Then
                    g3.DrawString(s1, fonttype1, Brushes.Black, xx + x, yy)
                    x = x + s1.Length * 15
                    i = i + s1.ToString.Length
                ElseIf s1.ToString.Length < s2.ToString.Length Then
                    siki = (s2.ToString.Length - s1.ToString.Length) * 7

                    ix = xx + x + 5
                    rt = 0
                    a = 0
                    c = 0
                    ny = 0
                    b = 0
                    For jj = 0 To s1.Length - 1
                        If s1.Substring(jj, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, ix + siki, yy - 12)
                            a = ix + 15 + 5
                            ix = ix + 15 + 2
                            rt = 6
                            ny = 2
                            rw = ix
                            rx = s1.Length - s1.IndexOf("√")
                        ElseIf s1.Substring(jj, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, ix + siki, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, ix + siki, yy - 4)
                            ix = ix + 14
                        ElseIf s1.Substring(jj, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, ix + siki + 4, yy - 12)
                            ix = ix + 10
                        ElseIf s1.Substring(jj, 1) >= "a" And s1.Substring(jj, 1) <= "z" Then
                            g3.DrawString(s1.Substring(jj, 1), fonttype3, Brushes.Black, ix + siki, yy - 12 - 5 + 2)
                            ix = ix + 14
                        Else
                            g3.DrawString(s1.Substring(jj, 1), fonttype1, Brushes.Black, ix + siki, yy - 12)
                            ix = ix + 14
                        End If
                        If rt = 6 Then
                            If s1.Substring(jj, 1) = "+" Or s1.Substring(jj, 1) = "-" Then
                                b = ix + 5 - 14
                            End If
                        End If
                    Next
                    ' The overline starts at the x recorded after the √ and spans 15 px per
                    ' character from the √ to the end of the numerator, less 7.
                    If s1.IndexOf("√") >= 0 Then
                        g3.DrawLine(pen1b, rw + siki, yy - 11, rw + siki + 15 * rx - 7, yy - 11)
                    End If

                    ' Denominators here have only two cases: italic letters, and everything else
                    ' in fonttype1.
                    For jj = 0 To s2.Length - 1
                        If s2.Substring(jj, 1) >= "a" And s2.Substring(jj, 1) <= "z" Then
                            g3.DrawString(s2.Substring(jj, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(s2.Substring(jj, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 12)
                        End If
                    Next
                    siki = s2.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + siki + 13, 25 + yy - 12)
                    x = x + siki + 7 + 5
                    i = i + s2.ToString.Length + 1
                Else

                    siki = (s1.ToString.Length - s2.ToString.Length) * 7

                    ix = xx + x + 5
                    rt = 0
                    a = 0
                    c = 0
                    ny = 0
                    b = 0
                    For jj = 0 To s1.Length - 1
                        If s1.Substring(jj, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, ix, yy - 12)
                            a = ix + 15 + 5
                            ix = ix + 15 + 2
                            rt = 6
                            ny = 2
                        ElseIf s1.Substring(jj, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, ix, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, ix, yy - 4)
                            ix = ix + 14
                        ElseIf s1.Substring(jj, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, ix + 4, yy - 12)
                            ix = ix + 10
                        ElseIf s1.Substring(jj, 1) >= "a" And s1.Substring(jj, 1) <= "z" Then
                            g3.DrawString(s1.Substring(jj, 1), fonttype3, Brushes.Black, ix, yy - 12 - 5 + 2)
                            ix = ix + 14
                        Else
                            g3.DrawString(s1.Substring(jj, 1), fonttype1, Brushes.Black, ix, yy - 12)
                            ix = ix + 14
                        End If
                        If rt = 6 Then
                            If s1.Substring(jj, 1) = "+" Or s1.Substring(jj, 1) = "-" Then
                                b = ix + 5 - 14
                            End If
                        End If
                    Next

                    If rt = 6 Then
                        c = ix + 5
                        If c > b And b > 0 Then
                            g3.DrawLine(pen1b, a, yy - 11, b, yy - 11)
                        Else
                            g3.DrawLine(pen1b, a, yy - 11, c, yy - 11)
                        End If
                    End If
                    For jj = 0 To s2.Length - 1
                        If s2.Substring(jj, 1) >= "a" And s2.Substring(jj, 1) <= "z" Then
                            g3.DrawString(s2.Substring(jj, 1), fonttype3, Brushes.Black, xx + x + 5 + siki + ny + 15 * jj, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(s2.Substring(jj, 1), fonttype1, Brushes.Black, xx + x + 5 + siki + ny + 15 * jj, 23 + yy - 12)
                        End If
                    Next
                    siki = s1.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + siki + 7 + rt, 25 + yy - 12)
                    x = x + siki + 7 + 5 + rt - 5
                    i = i + s1.ToString.Length + 1
                End If

            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 14
                    i = i + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If
                    i = i + 2
                End If
            End If
            ' Same wrap and punctuation rule as gyou2, with 40 px line pitch.
            If i >= (su * 2) Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                a = x
                i = 0
                yy = yy + y
                x = 0
            End If
            st = st.Remove(0, 1)

        Next
        ig.Dispose()
        img.Dispose()

    End Sub

    ''' <summary>
    ''' Order matters: fonts are chosen first because every gyou2 call needs them. Next, Form61's
    ''' data is copied, and only then is the sheet drawn. PictureBox1 receives the finished image
    ''' last.
    ''' </summary>
    Private Sub Form63_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' A checked RadioButton1 on Form61 switches all four font roles to their bold variants.
        If Form61.RadioButton1.Checked = True Then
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

        Dim s2, s3, ss1, num As String
        Dim siki, ii, yy As Integer
        ' Copies indices 0 to 100. mondai slots above 100 are not copied from Form61.
        For ii = 0 To 100
            mondai(ii) = Form61.mondai(ii)
            moniti(ii) = Form61.moniti(ii)
            monstkota(ii) = Form61.monstkota(ii)
            monkotas(ii) = Form61.monkotas(ii)
        Next
        ' Layout codes 2 and 22 are drawn with the same two-column layout as 1.
        If moniti(1) = 2 Or moniti(1) = 22 Then
            moniti(1) = 1
        End If

        ' A new Bitmap starts fully transparent, so the white fill gives the printed and copied
        ' image a white background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' RadioButton40 chooses between the fixed title prefix followed by TextBox1 at x 190 and
        ' TextBox2 as the whole title at x 100. The answer half repeats it with an added suffix.
        If Form61.RadioButton40.Checked Then

            g.DrawString("小テスト" + Form61.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form61.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        ' RadioButton3 adds a class, number and name box in the top-right corner of each half.
        If Form61.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 700 + 40, 30, 550, 60)
        End If

        Dim kotakomax, kotanum, mondaibango1, mondaisu As Integer
        Dim s1, s4, s5, s6 As String

        Dim x, y, x0, y0, i, xmax, a As Integer
        ' Despite the names, x0 = 1040 is the vertical offset of the answer half, and y0 = 70 is
        ' the horizontal indent of answer lines.
        x0 = 1040
        y0 = 70
        If Form61.RadioButton40.Checked Then

            g.DrawString("小テスト" + Form61.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + x0)
        Else
            g.DrawString(Form61.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + x0)
        End If

        If Form61.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + x0)
            g.DrawRectangle(pen1b, 700 + 40, 30 + x0, 550, 60)
        End If

        Dim s, s0, s00 As String, kotakaku, ss, ss2 As String
        Dim ss4, ss5, ss6, s7, s8, s9 As String
        Dim ss3 As String, s10, ss7 As String


        Dim ii2, mm, xx, yy2, x1 As Integer
        Dim md, wariko As Integer
        Dim x2, x3, x4, x5, x6, sub1, sub2, y2, y3, ha As Integer
        ' Layout 1 puts the instruction at y 90 and the six problems in two columns, odd numbers
        ' at x 0 and even at x 650. Rows pair up: 1 and 2 land at y 150, 3 and 4 at 400, and 5 and
        ' 6 at 650. Numbers are widened with StrConv inside the parentheses.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For x2 = 1 To 6
                If x2 Mod 2 = 0 Then

                    gyou2(650, 125 * x2 - 100, "(" + StrConv(x2.ToString, VbStrConv.Wide, 0) + ")  " + mondai(x2), 30)
                Else
                    gyou2(0, 125 * x2 + 125 - 100, "(" + StrConv(x2.ToString, VbStrConv.Wide, 0) + ")  " + mondai(x2), 30)
                End If
            Next
        End If
        ' The answer half repeats the problems 1040 px lower with a budget of 35. Up to three
        ' non-empty answer lines, each prefixed with "=", follow 50, 100 and 150 px below the
        ' problem, indented 70 px.
        If moniti(1) = 1 Then
            gyou2(0, x0 + 90, mondai(0), 20)
            For x2 = 1 To 6
                If x2 Mod 2 = 0 Then

                    gyou2(650, 125 * x2 + x0 - 100, "(" + StrConv(x2.ToString, VbStrConv.Wide, 0) + ")  " + mondai(x2), 35)
                    If monstkota(x2) <> "" Then
                        gyou2(y0 + 650, 125 * x2 + x0 - 100 + 50, "=" + monstkota(x2), 35)
                    End If
                    If monstkota(x2 + 10) <> "" Then
                        gyou2(y0 + 650, 125 * x2 + x0 + 50 - 100 + 50, "=" + monstkota(x2 + 10), 35)
                    End If
                    If monstkota(x2 + 20) <> "" Then
                        gyou2(y0 + 650, 125 * x2 + x0 + 100 - 100 + 50, "=" + monstkota(x2 + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * x2 + 125 + x0 - 100, "(" + StrConv(x2.ToString, VbStrConv.Wide, 0) + ")  " + mondai(x2), 35)
                    If monstkota(x2) <> "" Then
                        gyou2(y0, 125 * x2 + 125 + x0 - 100 + 50, "=" + monstkota(x2), 35)
                    End If
                    If monstkota(x2 + 10) <> "" Then
                        gyou2(y0, 125 * x2 + 125 + x0 + 50 - 100 + 50, "=" + monstkota(x2 + 10), 35)
                    End If
                    If monstkota(x2 + 20) <> "" Then
                        gyou2(y0, 125 * x2 + 125 + x0 + 100 - 100 + 50, "=" + monstkota(x2 + 20), 35)
                    End If
                End If
            Next
        End If


        x0 = 0
        ' A moniti(10) of 3 lengthens every layout 4 rule line by 30 px.
        If moniti(10) = 3 Then
            ha = 30
        Else
            ha = 0
        End If

        ' Layout 4 splits each mondai entry at backslashes into three parts. s2 goes on the left
        ' and 30 px down, while s1 and s3 stack to its right at 0 and 30 px, with a rule 72 px
        ' below. An entry with fewer than two backslashes gives IndexOf -1, and Substring then
        ' throws ArgumentOutOfRangeException.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For x2 = 1 To 6
                s1 = ""
                s2 = ""
                s3 = ""
                s4 = mondai(x2)
                siki = s4.IndexOf("\")
                s1 = s4.Substring(0, siki)
                s4 = s4.Substring(siki + 1)
                siki = s4.IndexOf("\")
                s2 = s4.Substring(0, siki)
                s3 = s4.Substring(siki + 1)

                If x2 Mod 2 = 0 Then

                    gyou2(650, 125 * x2 + x0 - 100, "(" + StrConv(x2.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gyou2(700 + 50, 125 * x2 + x0 - 100 + 30, s2, 15)
                    gyou2(700 + 90, 125 * x2 + x0 - 100, s1, 15)
                    gyou2(700 + 90, 125 * x2 + x0 - 100 + 30, s3, 15)
                    ' For even problems the rule runs from x 750 to 930 (960 when ha is 30), at 72
                    ' px below the row's y.
                    g.DrawLine(pen1b, 700 + 50, 125 * x2 + x0 - 100 + 72, 930 + ha, 125 * x2 + x0 - 100 + 72)
                Else
                    gyou2(0, 125 * x2 + 125 + x0 - 100, "(" + StrConv(x2.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gyou2(0 + 50 + 50, 125 * x2 + 125 - 100 + x0 + 30, s2, 15)
                    gyou2(0 + 90 + 50, 125 * x2 + 125 - 100 + x0, s1, 15)
                    gyou2(0 + 90 + 50, 125 * x2 + 125 - 100 + x0 + 30, s3, 15)
                    g.DrawLine(pen1b, 0 + 50 + 50, 125 * x2 + 125 - 100 + 72, 230 + 50 + ha, 125 * x2 + 125 - 100 + 72)
                End If
            Next
        End If

        x0 = 0
        y0 = 1040
        ' The answer half uses the same split and placement at y0 = 1040 and adds monkotas(x2) 60
        ' px below the row, under the stacked parts.
        If moniti(1) = 4 Then
            gyou2(0, y0 + 90, mondai(0), 20)
            For x2 = 1 To 6
                s1 = ""
                s2 = ""
                s3 = ""
                s4 = mondai(x2)
                siki = s4.IndexOf("\")
                s1 = s4.Substring(0, siki)
                s4 = s4.Substring(siki + 1)
                siki = s4.IndexOf("\")
                s2 = s4.Substring(0, siki)
                s3 = s4.Substring(siki + 1)

                If x2 Mod 2 = 0 Then
                    gyou2(650 + x0, 125 * x2 + y0 - 100, "(" + StrConv(x2.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gyou2(650 + x0 + 100, 125 * x2 + y0 - 100 + 30, s2, 15)
                    gyou2(650 + x0 + 100 + 40, 125 * x2 + y0 - 100, s1, 15)
                    gyou2(650 + x0 + 100 + 40, 125 * x2 + y0 - 100 + 30, s3, 15)
                    g.DrawLine(pen1b, 650 + x0 + 100, 125 * x2 + y0 - 100 + 72, 650 + x0 + 100 + 180 + ha, 125 * x2 + y0 - 100 + 72)
                    gyou2(650 + x0 + 100 + 40, 125 * x2 + y0 - 100 + 60, monkotas(x2), 15)
                Else
                    gyou2(0 + x0, 125 * x2 + 125 + y0 - 100, "(" + StrConv(x2.ToString, VbStrConv.Wide, 0) + ")", 35)
                    gyou2(100 + x0, 125 * x2 + 125 - 100 + y0 + 30, s2, 15)
                    gyou2(100 + x0 + 40, 125 * x2 + 125 - 100 + y0, s1, 15)
                    gyou2(100 + x0 + 40, 125 * x2 + 125 - 100 + y0 + 30, s3, 15)
                    g.DrawLine(pen1b, 100 + x0, 125 * x2 + y0 + 125 - 100 + 72, 100 + x0 + 180 + ha, 125 * x2 + y0 + 125 - 100 + 72)
                    gyou2(100 + x0 + 40, 125 * x2 + y0 + 125 - 100 + 60, monkotas(x2), 15)
                End If
            Next
        End If


        ' The printout and the clipboard copy both read this image, so anything drawn after this
        ' point must go into img to appear there.
        PictureBox1.Image = img
    End Sub


    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click


        Dim result As DialogResult =
  MessageBox.Show("クリックボードにコピーしますか？",
                  "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        If result = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub
End Class
