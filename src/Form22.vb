' Builds a printable quiz sheet from data held by Form21. The top half of a 1310×1940 bitmap holds
' the questions, and the half 1040 px lower repeats them with their answers. Form22_Load picks the
' fonts, copies Form21's arrays into this form's fields, draws titles and name boxes, and calls
' gyou2 once per text line. gyou2 reads a string with marker characters for fractions, roots,
' powers and brackets, and wraps it into lines on the shared sheet graphics g. The finished bitmap
' is placed in PictureBox1. The print and clipboard handlers read it back from there, so they work
' only after Load has run.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Public Class Form22
    Dim memoryImage As Bitmap
    Public canvas As Bitmap = New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The sheet bitmap that gyou2, gkakko and Form22_Load draw on through g. Load gives it to
    ''' PictureBox1, which is where printing and clipboard copying read it. Its height holds the
    ''' question half at the top and the answer half starting 1040 px lower.
    ''' </summary>
    Private img As New Bitmap(1310, 1940)
    Private g As Graphics = Graphics.FromImage(img)
    Private img2 As New Bitmap(600, 600)
    Private g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' A 300×600 bitmap that gyou23 and kakko draw on through g3. Form22_Load does not draw it onto
    ''' the sheet or into the picture box.
    ''' </summary>
    Private img3 As New Bitmap(300, 600)
    Private g3 As Graphics = Graphics.FromImage(img3)
    Private pic As New Bitmap(600, 600)
    Private pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fixed fonts. Load copies either the bold set (fntb, fnttb, fntccb, fntTaitol2) or the plain
    ''' set (fnt, fntt, fntcc, fntTaitol1) into fonttype1–4. gyou2 uses the same fixed pixel
    ''' advances with both sets.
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
    ''' pen1b draws every fraction bar, root overline, arc, division rule and name-box frame in the
    ''' code below.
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
    ''' Settings copied from Form21 at load. moniti(1) selects the layout (1, 2 or 4), and
    ''' moniti(10) shifts the answer placement (values 2, 3, 4 and 6 are tested).
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Under layout 4, monkotas(i) is an extra line for question i, drawn 60 px below its row in
    ''' the answer half.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' Strings in gyou2 markup. Index 0 is the heading line and 1–10 are the questions. The array
    ''' has 121 slots, but Load fills only 0–100, so 101–120 stay Nothing.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Answer lines. For question i, the entries at i, i+10 and i+20 each hold one line that is
    ''' drawn after "=". An entry equal to "" is skipped, and in Visual Basic string comparison
    ''' Nothing also counts as "".
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Set in Form22_Load before any drawing: fonttype1 for body text, fonttype2 for small raised
    ''' digits, fonttype3 for italic letters and fonttype4 for titles. gyou2 and gyou23 read these
    ''' fields, so calling them before Load passes Nothing as the font.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Counts the bytes of the string in Shift_JIS, where a half-width character takes one byte and
    ''' a full-width one takes two. gyou2 compares this count with the character count to choose
    ''' between a 14 px advance and a 28 px one.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is longer than it;
    ''' sRight("abc", 2) gives "bc" and sRight("abc", 5) gives "abc". A negative iLength passes the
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
    ''' Returns the first iLength characters, or the whole string when iLength is longer;
    ''' sLeft("ab", 5) gives "ab". gyou2 calls it with 1 to read the current character, and it
    ''' returns "" when st is empty.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return (stTarget.Substring(0, iLength))
        Else
            Return (stTarget)
        End If
    End Function
    ''' <summary>
    ''' Wires pd_PrintPage to a new PrintDocument and shares that document with both dialogs. The
    ''' printer dialog opens first, and the page setup dialog opens only if the printer dialog
    ''' returned OK. Printing starts only when both dialogs are confirmed; cancelling either one
    ''' ends the handler without printing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        Dim pdi As New PrintDialog() 'プリンタ選択ダイアログの作成
        pdi.Document = pd  'プリンタ選択ダイアログに印刷ドキュメントを関連付け

        Dim pdc As New PageSetupDialog()
        pdc.Document = pd

        ' Margins are in hundredths of an inch, so 150 gives 1.5 inches on every side. They are
        ' set before the page setup dialog opens, so it shows them as its starting values, and
        ' pd_PrintPage later receives them through MarginBounds.
        pdc.PageSettings.Margins.Top = 150
        pdc.PageSettings.Margins.Bottom = 150
        pdc.PageSettings.Margins.Right = 150
        pdc.PageSettings.Margins.Left = 150
        ' ページ設定のダイアログを表示する。
        If pdi.ShowDialog() = DialogResult.OK Then
            Dim result As DialogResult = pdc.ShowDialog()
            ' OKボタンが押されたときは印刷を実行する。
            If result = DialogResult.OK Then
                ' Print raises PrintPage, and pd_PrintPage sets HasMorePages to False, so exactly
                ' one page is produced.
                pd.Print()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The whole sheet is scaled to fit the margin rectangle, keeping its 1310:1940 shape.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As PrintPageEventArgs)
        '描画のときのように、マージンに納まるように設定されている
        Dim margin As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' The smaller of the two ratios wins, so the image touches one margin edge and fits inside
        ' the other. On a page with 550×800 margin bounds, 550/1310 is about 0.420 and 800/1940
        ' about 0.412, so scale is 0.412 and the image is drawn 540×800 at the top-left margin
        ' corner.
        Dim scale As Double = Math.Min(margin.Width / pimg.Width, margin.Height / pimg.Height)
        margin = New Rectangle(margin.X, margin.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        e.Graphics.DrawImage(PictureBox1.Image, margin)
        e.HasMorePages = False             'ページは一枚だけ印刷する
    End Sub

    ''' <summary>
    ''' Draws a "{" glyph on a 30×60 white tile, then stretches the tile onto g3 at full width 30
    ''' and height bai, so bai = 120 doubles the glyph's height. The tile is placed 10 px left of
    ''' and 13 px above (xx, yy), and its white background covers whatever was under it on g3. The
    ''' temporary graphics and bitmap are disposed after each call.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Same steps as kakko, but the stretched "{" tile goes onto the sheet graphics g instead of
    ''' g3.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img1 As New Bitmap(30, 60)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        g1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g1.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img1, xx - 10, yy - 13, 30, bai)
        g1.Dispose()
        img1.Dispose()
    End Sub

    ''' <summary>
    ''' Lays out one markup string on the sheet with g, starting at (xx, yy + 12). Each loop pass
    ''' handles the first character of st. subtop2 is the x offset within the current line, and
    ''' tantop counts width units (1 for half-width, 2 for full-width). Markers open spans ($…$,
    ''' &amp;…&amp;, @…@, ¢…¢, #num/den#) or draw special glyphs, and any other character is drawn
    ''' as plain text. A line wraps 40 px down when tantop reaches 2·su or subtop2 passes 27·su, so
    ''' su is roughly the number of full-width characters per line.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim i As Integer
        Dim subtati As Integer
        Dim hanpatu As String
        Dim hairetu As Integer
        Dim tantou As Integer
        Dim tanmatu As Integer
        Dim tanmatu0 As Integer
        Dim tan As Integer
        Dim tanmax As Integer
        Dim subtop1 As Integer
        Dim subtop2 As Integer
        Dim reibana As Integer
        Dim tantop As Integer
        Dim bunshi As String
        Dim bunbo As String
        Dim kohaku As Integer
        Dim zifu As String
        Dim retu As String
        Dim retu1 As Integer
        Dim retu2 As String
        Dim spc As Integer
        Dim rutoiti As Integer
        Dim reibana2 As Integer

        ' One 50×100 scratch tile is reused for every stretched bracket in this call, then
        ' disposed at the end.
        Dim img1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)

        ' Set by "Þ" and cleared by "Ý". It is also set by "ß" or "á" inside a denominator and is
        ' not reset between fractions. While it is True, plain denominator characters are drawn 4
        ' px lower (23+yy-8 instead of 23+yy-12).
        Dim flag As Boolean = False

        subtati = 40
        yy = 12 + yy
        ' The pass count is fixed here from the starting length. Span handlers consume several
        ' characters in one pass, so they pad st with spaces and the later passes find spaces to
        ' draw instead of an empty string.
        For i = 1 To st.Length
            ' The two toggle characters only change flag. They draw nothing and leave subtop2 and
            ' tantop unchanged.
            If Strings.Left(st, 1) = "Þ" Then
                flag = True

            ElseIf Strings.Left(st, 1) = "Ý" Then
                flag = False


            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then 'ヘンサケ　ヒラカナ
                ' Lowercase letters are drawn in the italic fonttype3, 4 px above the text line.
                ' "m" and "w" advance 22 px and every other letter 15 px.
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + subtop2, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    subtop2 = subtop2 + 22
                Else
                    subtop2 = subtop2 + 15
                End If
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' Example with st = "$ab$x". Removing the "$" and padding gives "ab$x   ", retu1 =
                ' 2 and retu = "ab". Removing "ab" and appending four spaces leaves "$x       ".
                ' The closing "$" is then removed at the end of the pass, so the next pass starts
                ' at "x".
                st = st.Remove(0, 1) & "   "
                retu1 = st.IndexOf("$")
                retu = Strings.Left(st, retu1)
                retu2 = ""
                For spc = 1 To retu.Length + 2
                    retu2 = retu2 & " "
                Next
                st = st.Remove(0, retu1) & retu2

                ' The whole span is drawn as one italic string and advances 32 px per character,
                ' so "$ab$" moves the pen 64 px and adds 2 width units.
                g.DrawString(retu, fnti, Brushes.Black, xx + subtop2 + 3, yy)
                subtop2 = subtop2 + retu.Length * 32
                tantop = tantop + retu.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' "Ò" and "Ó" draw a small "2" or "3" raised 12 px as a superscript. "~" and "¡"
                ' draw a small "3" or "4" on the text line. Each advances 12 px.
                g.DrawString("2", fonttype2, Brushes.Black, xx + subtop2 + 3, yy - 12)
                subtop2 = subtop2 + 12
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + subtop2 + 3, yy - 12)
                subtop2 = subtop2 + 12
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + subtop2 + 3, yy)
                subtop2 = subtop2 + 12
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + subtop2 + 3, yy)
                subtop2 = subtop2 + 12
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "Í" Then '(
                ' One scratch bitmap is reused for every bracket, so it is cleared before
                ' each glyph.
                g1.Clear(Color.Transparent)
                g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                ' The scratch bitmap is 50×100 but is drawn into a 50×200 box, stretching the
                ' bracket to twice its height. Its background is transparent, so anything already
                ' drawn inside that box stays visible. Text drawn afterwards stays visible.
                g.DrawImage(img1, xx + subtop2 + 5, yy - 12, 50, 200)
                subtop2 = subtop2 + 11
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then ')
                ' The closing bracket's tile is filled white rather than cleared, so its whole
                ' 50×200 stretched box is painted opaque white over anything already there. The
                ' pen then advances 14 - 5 + 3 = 12 px.
                Call g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img1, xx + subtop2 + 3, yy - 12, 50, 200)

                subtop2 = subtop2 + 14 - 5 + 3
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then ')

                ' "Ú" and "Ù" draw a stretched "{" and "}" the same way as the round brackets,
                ' with white-filled tiles, advancing 11 and 12 px.
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img1, xx + subtop2 + 5, yy - 12, 50, 200)
                subtop2 = subtop2 + 11
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then ')

                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img1, xx + subtop2 + 3, yy - 12, 50, 200)

                subtop2 = subtop2 + 14 - 5 + 3
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "&" Then '√xxx&
                ' Parses the radicand between two "&" markers, the same way as the "$" span. A "√"
                ' is drawn first and advances 19 px, then each radicand character is drawn on its
                ' own with its own advance, and a bar is drawn over them at the end.
                st = st.Remove(0, 1) & "   "
                retu1 = st.IndexOf("&")
                retu = Strings.Left(st, retu1)
                retu2 = ""
                For spc = 1 To retu.Length + 2
                    retu2 = retu2 & " "
                Next
                st = st.Remove(0, retu1) & retu2
                g.DrawString("√", fnt, Brushes.Black, xx + subtop2 + 3, yy)
                subtop2 = subtop2 + 19
                tantop = tantop + 1
                zifu = retu
                For reibana = 1 To retu.Length
                    ' Inside the radicand, lowercase letters advance 18 px and "^" draws a small
                    ' "2" advancing 10 px. Characters from "'" up to "9", which includes the
                    ' digits, advance 15 px, and anything else advances 23 px.
                    If Strings.Left(zifu, 1) >= "a" And Strings.Left(zifu, i) < "{" Then 'ヘンサケ　ヒラカナ
                        g.DrawString(Strings.Left(zifu, 1), fonttype3, Brushes.Black, xx + subtop2, yy - 6 + 3)

                        If Strings.Left(zifu, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            subtop2 = subtop2 + 18
                        Else
                            subtop2 = subtop2 + 18
                        End If
                        tantop = tantop + 1
                    ElseIf Strings.Left(zifu, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + subtop2, yy)
                        subtop2 = subtop2 + 10
                        tantop = tantop + 1
                    ElseIf Strings.Left(zifu, 1) >= "'" And Strings.Left(zifu, 1) < ":" Then 'ヘンサケ　ヒラカナ
                        g.DrawString(Strings.Left(zifu, 1), fonttype1, Brushes.Black, xx + subtop2, yy - 6 + 7)
                        subtop2 = subtop2 + 15
                        tantop = tantop + 1
                    Else
                        g.DrawString(Strings.Left(zifu, 1), fonttype1, Brushes.Black, xx + subtop2, yy - 6 + 7)
                        subtop2 = subtop2 + 23
                        tantop = tantop + 1
                    End If
                    zifu = zifu.Remove(0, 1)
                Next
                ' Example: "&12&" starting at offset s. The "√" brings subtop2 to s+19 and the two
                ' digits bring it to s+49. The bar then runs from s+49-32+10 = s+27 to s+54, at
                ' yy+1, above the digits.
                g.DrawLine(pen1b, xx + subtop2 - retu.Length * 16 + 10, yy + 1, xx + subtop2 + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then ' 条件 xxx@
                ' The "@" span is drawn as one fonttype1 string and advances 16 px per character;
                ' this is the only difference from the "$" span.
                st = st.Remove(0, 1) & "   "
                retu1 = st.IndexOf("@")
                retu = Strings.Left(st, retu1)
                retu2 = ""
                For spc = 1 To retu.Length + 2
                    retu2 = retu2 & " "
                Next
                st = st.Remove(0, retu1) & retu2
                g.DrawString(retu, fonttype1, Brushes.Black, xx + subtop2 + 3, yy)
                subtop2 = subtop2 + retu.Length * 16
                tantop = tantop + retu.Length
            ElseIf Strings.Left(st, 1) = "¢" Then ' 条件 xxx@
                ' The "¢" span is drawn like "@" and gets an arc above it. Starting at 185° and
                ' sweeping 170° gives the upper half of an ellipse 10 px tall, 24 px wide for two
                ' characters and 36 px wide for any other length.
                st = st.Remove(0, 1) & "   "
                retu1 = st.IndexOf("¢")
                retu = Strings.Left(st, retu1)
                retu2 = ""
                For spc = 1 To retu.Length + 2
                    retu2 = retu2 & " "
                Next
                st = st.Remove(0, retu1) & retu2
                g.DrawString(retu, fonttype1, Brushes.Black, xx + subtop2 + 3, yy)
                If retu.Length = 2 Then
                    g.DrawArc(pen1b, xx + subtop2 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + subtop2 + 8, yy - 2, 36, 10, 185, 170)
                End If

                subtop2 = subtop2 + retu.Length * 16
                tantop = tantop + retu.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Draws "+" over "-", 10 px apart, as one 17 px glyph.
                g.DrawString("+", fonttype1, Brushes.Black, xx + subtop2 + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + subtop2 + 3, yy + 8)
                subtop2 = subtop2 + 17
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ' "^" draws a small "2" on the text line, not raised, advancing 12 px.
                g.DrawString("2", fonttype2, Brushes.Black, xx + subtop2 + 3, yy)
                subtop2 = subtop2 + 12
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + subtop2 + 3, yy - 12)
                subtop2 = subtop2 + 12
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + subtop2 + 3, yy - 12)
                subtop2 = subtop2 + 12
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "#" Then ' ばんごう n/m# 分数
                ' Example with st = "#12/5#rest". The steps yield bunshi = "12" and bunbo = "5",
                ' and st becomes "#rest" plus padding. The closing "#" is dropped at the end of
                ' the pass. A fraction without "/" or a closing "#" makes IndexOf return -1, and
                ' Left then returns "".
                st = st.Remove(0, 1) & "  "
                retu1 = st.IndexOf("/")
                bunshi = Strings.Left(st, retu1)
                st = st.Remove(0, retu1 + 1) & "                   　  "
                retu1 = st.IndexOf("#")
                bunbo = Strings.Left(st, retu1)
                st = st.Remove(0, retu1) & "                    　 "
                ' Two px of space is added before every fraction, including the two shortcut cases
                ' below.
                subtop2 = subtop2 + 2
                ' Shortcuts: a numerator of "0" draws just "0", and a denominator of "1" draws the
                ' numerator inline, so "#7/1#" draws "7" at 15 px per character.
                If bunshi = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + subtop2, yy)
                    subtop2 = subtop2 + 15
                    tantop = tantop + 1
                ElseIf bunbo = "1" Then
                    g.DrawString(bunshi, fonttype1, Brushes.Black, xx + subtop2, yy)
                    subtop2 = subtop2 + bunshi.Length * 15
                    tantop = tantop + bunshi.ToString().Length
                Else
                    If bunshi.ToString().Length < bunbo.ToString().Length Then '分子が短い時　分母にそろえる
                        ' Shorter numerator: tantou shifts it right by 7 px, about half a digit,
                        ' per character of difference. For numerator "3" over "12", tantou is 7,
                        ' which centres the single digit over the two.
                        tantou = (bunbo.ToString().Length - bunshi.ToString().Length) * 7
                        tanmatu = xx + subtop2 + 5
                        subtop1 = 0
                        tanmatu0 = 0
                        reibana = 0
                        spc = 0
                        tanmax = 0
                        For hairetu = 0 To bunshi.Length - 1
                            hanpatu = bunshi.Substring(hairetu, 1)
                            ' A "√" in the numerator is drawn at the current x. It records rutoiti
                            ' as the overline start and reibana2 as the number of characters from
                            ' the "√" to the end, and it sets subtop1 = 6 and spc = 2.
                            If hanpatu = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, tanmatu + tantou, yy - 12)
                                tanmatu0 = tanmatu + 15 + 5
                                tanmatu = tanmatu + 15 + 2
                                subtop1 = 6
                                spc = 2
                                rutoiti = tanmatu
                                reibana2 = bunshi.Length - bunshi.IndexOf("√")
                            ElseIf hanpatu = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, tanmatu + tantou, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, tanmatu + tantou, yy - 4)
                                tanmatu = tanmatu + 14
                            ElseIf hanpatu = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, tanmatu + tantou + 4, yy - 12)
                                tanmatu = tanmatu + 10
                            ElseIf hanpatu >= "a" And hanpatu <= "z" Then
                                g.DrawString(hanpatu, fonttype3, Brushes.Black, tanmatu + tantou, yy - 12 - 5 + 2)
                                tanmatu = tanmatu + 14
                            Else
                                g.DrawString(hanpatu, fonttype1, Brushes.Black, tanmatu + tantou, yy - 12)
                                tanmatu = tanmatu + 14
                            End If

                            If subtop1 = 6 Then
                                If hanpatu = "+" Or hanpatu = "-" Then
                                    tanmax = tanmatu + 5 - 14
                                End If
                            End If
                        Next hairetu
                        If bunshi.IndexOf("√") >= 0 Then
                            ' The overline spans 15 px per character counted from the "√" to the
                            ' end of the numerator, minus 7. For numerator "√3", reibana2 is 2, so
                            ' the line runs from rutoiti+tantou to rutoiti+tantou+23, 11 px above
                            ' the text line.
                            g.DrawLine(pen1b, rutoiti + tantou, yy - 11, rutoiti + tantou + 15 * reibana2 - 7, yy - 11)
                        End If

                        '分母
                        For hairetu = 0 To bunbo.Length - 1
                            hanpatu = bunbo.Substring(hairetu, 1)
                            If hanpatu >= "a" And hanpatu <= "z" Then
                                g.DrawString(hanpatu, fonttype3, Brushes.Black, xx + subtop2 + 5 + 15 * hairetu, 23 + yy - 12 - 5 + 2)
                            ElseIf hanpatu = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + subtop2 + 5 + 15 * hairetu, 23 + yy - 12 + 2)
                            ElseIf hanpatu = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + subtop2 + 5 + 15 * hairetu, 23 + yy - 8)
                                flag = True
                                g.DrawLine(pen1b, xx + subtop2 + 15 + 15 * (hairetu + 1), 25 + yy - 9, xx + subtop2 + 15 + 15 * (hairetu + 1) + 10, 25 + yy - 9)
                            ElseIf hanpatu = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + subtop2 + 5 + 15 * hairetu, 23 + yy - 8)
                                flag = True
                                g.DrawLine(pen1b, xx + subtop2 + 15 + 15 * (hairetu + 1), 25 + yy - 9, xx + subtop2 + 15 + 15 * (hairetu + 1) + 25, 25 + yy - 9)
                            Else
                                If flag = False Then
                                    g.DrawString(bunbo.Substring(hairetu, 1), fonttype1, Brushes.Black, xx + subtop2 + 5 + 15 * hairetu, 23 + yy - 12)
                                Else
                                    g.DrawString(bunbo.Substring(hairetu, 1), fonttype1, Brushes.Black, xx + subtop2 + 5 + 15 * hairetu, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' Example: denominator "123". kohaku is 3·13+5 = 44, the bar runs from +5
                        ' to +57, subtop2 advances 56 px and tantop grows by 4.
                        kohaku = bunbo.ToString().Length * 13 + 5
                        g.DrawLine(pen1b, xx + subtop2 + 5, 25 + yy - 12, xx + subtop2 + kohaku + 13, 25 + yy - 12)
                        subtop2 = subtop2 + kohaku + 7 + 5
                        tantop = tantop + bunbo.ToString().Length + 1
                    Else
                        '分母が短い時　分子にそろえる
                        tantou = (bunshi.ToString().Length - bunbo.ToString().Length) * 7
                        tanmatu = xx + subtop2 + 5
                        subtop1 = 0
                        tanmatu0 = 0
                        reibana = 0
                        spc = 0
                        tanmax = 0
                        For hairetu = 0 To bunshi.Length - 1
                            hanpatu = bunshi.Substring(hairetu, 1)
                            If hanpatu = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, tanmatu, yy - 12)
                                tanmatu0 = tanmatu + 15 + 5
                                tanmatu = tanmatu + 15 + 2
                                subtop1 = 6
                                spc = 2

                            ElseIf hanpatu = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, tanmatu, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, tanmatu, yy - 4)
                                tanmatu = tanmatu + 14
                            ElseIf hanpatu = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, tanmatu + 4, yy - 12)
                                tanmatu = tanmatu + 10
                            ElseIf hanpatu >= "a" And hanpatu <= "z" Then
                                g.DrawString(hanpatu, fonttype3, Brushes.Black, tanmatu, yy - 12 - 5)
                                tanmatu = tanmatu + 14
                            Else

                                g.DrawString(hanpatu, fonttype1, Brushes.Black, tanmatu, yy - 12)
                                tanmatu = tanmatu + 14
                            End If
                            ' After a root, each "+" or "-" in the numerator resets tanmax to the
                            ' x just before that sign. The overline below can therefore stop at
                            ' the last such sign instead of covering the whole tail.
                            If subtop1 = 6 Then
                                If hanpatu = "+" Or hanpatu = "-" Then
                                    tanmax = tanmatu + 5 - 14
                                End If
                            End If
                        Next hairetu
                        ' Example: numerator "√3+1" starting at T. The "√" sets tanmatu0 to T+20,
                        ' "+" sets tanmax to T+36 and tanmatu ends at T+59. Since tan = T+64 is
                        ' larger than tanmax, the overline runs from T+20 to T+36 and covers only
                        ' the "3".
                        If subtop1 = 6 Then
                            tan = tanmatu + 5
                            If tan > tanmax And tanmax > 0 Then
                                g.DrawLine(pen1b, tanmatu0, yy - 11, tanmax, yy - 11)
                            Else
                                g.DrawLine(pen1b, tanmatu0, yy - 11, tan, yy - 11)
                            End If
                        End If
                        '分母
                        For hairetu = 0 To bunbo.Length - 1
                            hanpatu = bunbo.Substring(hairetu, 1)
                            If hanpatu >= "a" And hanpatu <= "z" Then
                                g.DrawString(hanpatu, fonttype3, Brushes.Black, xx + subtop2 + 5 + tantou + spc + 15 * hairetu, 23 + yy - 12 - 5 + 2)
                            ElseIf hanpatu = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + subtop2 + 5 + tantou + spc + 15 * hairetu, 23 + yy - 12 + 2)
                            ElseIf hanpatu = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + subtop2 + 5 + tantou + spc + 15 * hairetu, 23 + yy - 8)
                                flag = True
                                g.DrawLine(pen1b, xx + subtop2 + 15 + tantou + spc + 15 * (hairetu + 1), 25 + yy - 9, xx + subtop2 + 15 + tantou + spc + 15 * (hairetu + 1) + 10, 25 + yy - 9)
                            ElseIf hanpatu = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + subtop2 + 5 + tantou + spc + 15 * hairetu, 23 + yy - 8)
                                flag = True
                                g.DrawLine(pen1b, xx + subtop2 + 15 + tantou + spc + 15 * (hairetu + 1), 25 + yy - 9, xx + subtop2 + 15 + tantou + spc + 15 * (hairetu + 1) + 25, 25 + yy - 9)
                            Else
                                If flag = False Then
                                    g.DrawString(bunbo.Substring(hairetu, 1), fonttype1, Brushes.Black, xx + subtop2 + 5 + tantou + spc + 15 * hairetu, 23 + yy - 12)
                                Else
                                    g.DrawString(bunbo.Substring(hairetu, 1), fonttype1, Brushes.Black, xx + subtop2 + 5 + tantou + spc + 15 * hairetu, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' The bar length comes from the numerator: kohaku = length·14 + 5, plus
                        ' subtop1 (6 after a root). For "#12/5#", kohaku is 33, the bar runs from
                        ' +5 to +40, subtop2 advances 40 px and tantop grows by 3.
                        kohaku = bunshi.ToString().Length * 14 + 5
                        g.DrawLine(pen1b, xx + subtop2 + 5, 25 + yy - 12, xx + subtop2 + kohaku + 7 + subtop1, 25 + yy - 12)
                        subtop2 = subtop2 + kohaku + 7 + 5 + subtop1 - 5
                        tantop = tantop + bunshi.ToString().Length + 1
                    End If
                End If
            Else 'その他の文字
                ' Any other character is drawn as is. A single-byte character advances 14 px and 1
                ' unit, and a double-byte one advances 28 px and 2 units. "°" advances only 12 px
                ' but still counts 2 units.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + subtop2, yy)
                If Strings.Left(st, 1).Length = LenB(sLeft(st, 1)) Then
                    subtop2 = subtop2 + 14
                    tantop = tantop + 1
                Else
                    If sLeft(st, 1) = "°" Then
                        subtop2 = subtop2 + 12
                    Else
                        subtop2 = subtop2 + 28
                    End If
                    tantop = tantop + 2
                End If
            End If
            ' With su = 30, a line breaks at 60 units or once subtop2 passes 810 px. If the next
            ' character is one of the listed sentence or comma marks, it is drawn at the end of
            ' the current line first. The extra Remove puts that mark at the front of st, so the
            ' end-of-pass Remove discards it and it never starts the new line.
            If tantop >= su * 2 Or subtop2 > 27 * su Then ' n0
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + subtop2, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                subtop1 = subtop2
                tantop = 0
                ' A wrap moves down 40 px (subtati) and resets the x offset and the unit count. It
                ' keeps the original xx, so wrapped lines align with the first line's left edge.
                yy = yy + subtati
                subtop2 = 0
            End If
            ' Every pass drops the character it just handled. For spans, this is the closing
            ' marker that the handler left at the front of st.
            st = st.Remove(0, 1)
        Next
        ' The scratch tile and its graphics are freed once the string is finished; nothing else
        ' holds them.
        g1.Dispose()
        img1.Dispose()

    End Sub


    ''' <summary>
    ''' This follows the same layout rules as gyou2 but draws mostly on g3, the 300×600 bitmap,
    ''' instead of the sheet. It has no "Þ"/"Ý" toggle and no root handling in denominators. The
    ''' "$", "Ò" and "Ó" branches draw on g3 too.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        ' The locals play the same roles as in gyou2: subtop2 is the x offset, tantop the width
        ' units and subtati the 40 px line step. The wrap rule at the end uses the same 2·su and
        ' 27·su limits.
        Dim i As Integer
        Dim subtati As Integer
        Dim hanpatu As String
        Dim hairetu As Integer
        Dim tantou As Integer
        Dim tanmatu As Integer
        Dim tanmatu0 As Integer
        Dim tan As Integer
        Dim tanmax As Integer
        Dim subtop1 As Integer
        Dim subtop2 As Integer
        Dim reibana As Integer
        Dim tantop As Integer
        Dim bunshi As String
        Dim bunbo As String
        Dim kohaku As Integer
        Dim zifu As String
        Dim retu As String
        Dim retu1 As Integer
        Dim retu2 As String
        Dim spc As Integer

        Dim img1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)

        subtati = 40
        yy = 12 + yy
        For i = 1 To st.Length
            ' The letter test here is a plain "a" to "z" range on the first character.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + subtop2, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    subtop2 = subtop2 + 22
                Else
                    subtop2 = subtop2 + 15
                End If
                tantop = tantop + 1

            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                retu1 = st.IndexOf("$")
                retu = Strings.Left(st, retu1)
                retu2 = ""
                For spc = 1 To retu.Length + 2
                    retu2 = retu2 & " "
                Next
                st = st.Remove(0, retu1) & retu2

                g3.DrawString(retu, fnti, Brushes.Black, xx + subtop2 + 3, yy)
                subtop2 = subtop2 + retu.Length * 32
                tantop = tantop + retu.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + subtop2 + 3, yy - 12)
                subtop2 = subtop2 + 12
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + subtop2 + 3, yy - 12)
                subtop2 = subtop2 + 12
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + subtop2 + 3, yy)
                subtop2 = subtop2 + 12
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + subtop2 + 3, yy)
                subtop2 = subtop2 + 12
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "Í" Then '(
                ' Every bracket tile in this method is filled white, so each stretched 50×200 box
                ' paints over what was beneath it on g3.
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img1, xx + subtop2 + 5, yy - 12, 50, 200)
                subtop2 = subtop2 + 11
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then ')
                Call g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img1, xx + subtop2 + 3, yy - 12, 50, 200)

                subtop2 = subtop2 + 14 - 5 + 3
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then ')

                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img1, xx + subtop2 + 5, yy - 12, 50, 200)
                subtop2 = subtop2 + 11
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then ')

                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img1, xx + subtop2 + 3, yy - 12, 50, 200)

                subtop2 = subtop2 + 14 - 5 + 3
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "&" Then '√xxx&
                st = st.Remove(0, 1) & "   "
                retu1 = st.IndexOf("&")
                retu = Strings.Left(st, retu1)
                retu2 = ""
                For spc = 1 To retu.Length + 2
                    retu2 = retu2 & " "
                Next
                st = st.Remove(0, retu1) & retu2
                ' In this radicand, letters use fntcc and other characters use fnt. These are
                ' fixed fonts, so the bold option chosen in Form21 does not change them here.
                g3.DrawString("√", fnt, Brushes.Black, xx + subtop2 + 3, yy)
                subtop2 = subtop2 + 19
                tantop = tantop + 1
                zifu = retu
                For reibana = 1 To retu.Length
                    If Strings.Left(zifu, 1) >= "a" And Strings.Left(zifu, i) < "{" Then 'ヘンサケ　ヒラカナ
                        g3.DrawString(Strings.Left(zifu, 1), fntcc, Brushes.Black, xx + subtop2, yy - 6 + 3)

                        If Strings.Left(zifu, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            subtop2 = subtop2 + 18
                        Else
                            subtop2 = subtop2 + 18
                        End If
                        tantop = tantop + 1
                    ElseIf Strings.Left(zifu, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + subtop2, yy)
                        subtop2 = subtop2 + 10
                        tantop = tantop + 1
                    ElseIf Strings.Left(zifu, 1) >= "'" And Strings.Left(zifu, 1) < ":" Then 'ヘンサケ　ヒラカナ
                        g3.DrawString(Strings.Left(zifu, 1), fnt, Brushes.Black, xx + subtop2, yy - 6 + 7)
                        subtop2 = subtop2 + 15
                        tantop = tantop + 1
                    Else
                        g3.DrawString(Strings.Left(zifu, 1), fnt, Brushes.Black, xx + subtop2, yy - 6 + 7)
                        subtop2 = subtop2 + 23
                        tantop = tantop + 1
                    End If
                    zifu = zifu.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + subtop2 - retu.Length * 16 + 10, yy + 1, xx + subtop2 + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then ' 条件 xxx@
                st = st.Remove(0, 1) & "   "
                retu1 = st.IndexOf("@")
                retu = Strings.Left(st, retu1)
                retu2 = ""
                For spc = 1 To retu.Length + 2
                    retu2 = retu2 & " "
                Next
                st = st.Remove(0, retu1) & retu2
                g3.DrawString(retu, fonttype1, Brushes.Black, xx + subtop2 + 3, yy)
                subtop2 = subtop2 + retu.Length * 16
                tantop = tantop + retu.Length
            ElseIf Strings.Left(st, 1) = "¢" Then ' 条件 xxx@
                st = st.Remove(0, 1) & "   "
                retu1 = st.IndexOf("¢")
                retu = Strings.Left(st, retu1)
                retu2 = ""
                For spc = 1 To retu.Length + 2
                    retu2 = retu2 & " "
                Next
                st = st.Remove(0, retu1) & retu2
                g3.DrawString(retu, fonttype1, Brushes.Black, xx + subtop2 + 3, yy)
                If retu.Length = 2 Then
                    g3.DrawArc(pen1b, xx + subtop2 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + subtop2 + 8, yy - 2, 36, 10, 185, 170)
                End If
                subtop2 = subtop2 + retu.Length * 16
                tantop = tantop + retu.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + subtop2 + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + subtop2 + 3, yy + 8)
                subtop2 = subtop2 + 17
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + subtop2 + 3, yy)
                subtop2 = subtop2 + 12
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + subtop2 + 3, yy - 12)
                subtop2 = subtop2 + 12
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + subtop2 + 3, yy - 12)
                subtop2 = subtop2 + 12
                tantop = tantop + 1
            ElseIf Strings.Left(st, 1) = "#" Then ' ばんごう n/m# 分数
                st = st.Remove(0, 1) & "  "
                retu1 = st.IndexOf("/")
                bunshi = Strings.Left(st, retu1)
                st = st.Remove(0, retu1 + 1) & "                   　  "
                retu1 = st.IndexOf("#")
                bunbo = Strings.Left(st, retu1)
                st = st.Remove(0, retu1) & "                    　 "
                subtop2 = subtop2 + 2
                If bunshi = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + subtop2, yy)
                    subtop2 = subtop2 + 15
                    tantop = tantop + 1
                ElseIf bunbo = "1" Then
                    g3.DrawString(bunshi, fonttype1, Brushes.Black, xx + subtop2, yy)
                    subtop2 = subtop2 + bunshi.Length * 15
                    tantop = tantop + bunshi.ToString().Length
                Else
                    If bunshi.ToString().Length < bunbo.ToString().Length Then '分子が短い時　分母にそろえる
                        tantou = (bunbo.ToString().Length - bunshi.ToString().Length) * 7
                        tanmatu = xx + subtop2 + 5
                        subtop1 = 0
                        tanmatu0 = 0
                        reibana = 0
                        spc = 0
                        tanmax = 0
                        For hairetu = 0 To bunshi.Length - 1
                            hanpatu = bunshi.Substring(hairetu, 1)
                            If hanpatu = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, tanmatu + tantou, yy - 12)
                                tanmatu0 = tanmatu + 15 + 5
                                tanmatu = tanmatu + 15 + 2
                                subtop1 = 6
                                spc = 2
                            ElseIf hanpatu = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, tanmatu + tantou, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, tanmatu + tantou, yy - 4)
                                tanmatu = tanmatu + 14
                            ElseIf hanpatu = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, tanmatu + tantou + 4, yy - 12)
                                tanmatu = tanmatu + 10
                            ElseIf hanpatu >= "a" And hanpatu <= "z" Then
                                g3.DrawString(hanpatu, fonttype3, Brushes.Black, tanmatu + tantou, yy - 12 - 5 + 2)
                                tanmatu = tanmatu + 14
                            Else
                                g3.DrawString(hanpatu, fonttype1, Brushes.Black, tanmatu + tantou, yy - 12)
                                tanmatu = tanmatu + 14
                            End If

                            If subtop1 = 6 Then
                                If hanpatu = "+" Or hanpatu = "-" Then
                                    tanmax = tanmatu + 5 - 14
                                End If
                            End If
                        Next hairetu
                        If bunshi.IndexOf("√") >= 0 Then
                            ' The root overline starts 3 px left of tanmatu0, that is 17 px after
                            ' the "√", shifted by tantou. It is 15 px per character from the "√"
                            ' to the end, minus 7.
                            g3.DrawLine(pen1b, tanmatu0 - 3 + tantou, yy - 11, tanmatu0 - 3 + tantou + 15 * (bunshi.Length - bunshi.IndexOf("√")) - 7, yy - 11)
                        End If


                        '分母
                        For hairetu = 0 To bunbo.Length - 1
                            hanpatu = bunbo.Substring(hairetu, 1)
                            ' Denominators here tell only lowercase letters apart from everything
                            ' else. "^", "ß" and "á" are drawn as literal characters in fonttype1.
                            If hanpatu >= "a" And hanpatu <= "z" Then
                                g3.DrawString(hanpatu, fonttype3, Brushes.Black, xx + subtop2 + 5 + 15 * hairetu, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(bunbo.Substring(hairetu, 1), fonttype1, Brushes.Black, xx + subtop2 + 5 + 15 * hairetu, 23 + yy - 12)
                            End If
                        Next
                        kohaku = bunbo.ToString().Length * 13 + 5
                        g3.DrawLine(pen1b, xx + subtop2 + 5, 25 + yy - 12, xx + subtop2 + kohaku + 13, 25 + yy - 12)
                        subtop2 = subtop2 + kohaku + 7 + 5
                        tantop = tantop + bunbo.ToString().Length + 1
                    Else
                        '分母が短い時　分子にそろえる
                        tantou = (bunshi.ToString().Length - bunbo.ToString().Length) * 7
                        tanmatu = xx + subtop2 + 5
                        subtop1 = 0
                        tanmatu0 = 0
                        reibana = 0
                        spc = 0
                        tanmax = 0
                        For hairetu = 0 To bunshi.Length - 1
                            hanpatu = bunshi.Substring(hairetu, 1)
                            If hanpatu = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, tanmatu, yy - 12)
                                tanmatu0 = tanmatu + 15 + 5
                                tanmatu = tanmatu + 15 + 2
                                subtop1 = 6
                                spc = 2

                            ElseIf hanpatu = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, tanmatu, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, tanmatu, yy - 4)
                                tanmatu = tanmatu + 14
                            ElseIf hanpatu = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, tanmatu + 4, yy - 12)
                                tanmatu = tanmatu + 10
                            ElseIf hanpatu >= "a" And hanpatu <= "z" Then
                                g3.DrawString(hanpatu, fonttype3, Brushes.Black, tanmatu, yy - 12 - 5 + 2)
                                tanmatu = tanmatu + 14
                            Else

                                g3.DrawString(hanpatu, fonttype1, Brushes.Black, tanmatu, yy - 12)
                                tanmatu = tanmatu + 14
                            End If
                            If subtop1 = 6 Then
                                If hanpatu = "+" Or hanpatu = "-" Then
                                    tanmax = tanmatu + 5 - 14
                                End If
                            End If
                        Next hairetu
                        If subtop1 = 6 Then
                            tan = tanmatu + 5
                            If tan > tanmax And tanmax > 0 Then
                                g3.DrawLine(pen1b, tanmatu0, yy - 11, tanmax, yy - 11)
                            Else
                                g3.DrawLine(pen1b, tanmatu0, yy - 11, tan, yy - 11)
                            End If
                        End If
                        '分母
                        For hairetu = 0 To bunbo.Length - 1
                            hanpatu = bunbo.Substring(hairetu, 1)
                            If hanpatu >= "a" And hanpatu <= "z" Then
                                g3.DrawString(hanpatu, fonttype3, Brushes.Black, xx + subtop2 + 5 + tantou + spc + 15 * hairetu, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(bunbo.Substring(hairetu, 1), fonttype1, Brushes.Black, xx + subtop2 + 5 + tantou + spc + 15 * hairetu, 23 + yy - 12)
                            End If
                        Next
                        kohaku = bunshi.ToString().Length * 14 + 5
                        g3.DrawLine(pen1b, xx + subtop2 + 5, 25 + yy - 12, xx + subtop2 + kohaku + 7 + subtop1, 25 + yy - 12)
                        subtop2 = subtop2 + kohaku + 7 + 5 + subtop1 - 5
                        tantop = tantop + bunshi.ToString().Length + 1
                    End If
                End If
            Else 'その他の文字
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + subtop2, yy)
                If Strings.Left(st, 1).Length = LenB(sLeft(st, 1)) Then
                    subtop2 = subtop2 + 14
                    tantop = tantop + 1
                Else
                    If sLeft(st, 1) = "°" Then
                        subtop2 = subtop2 + 12
                    Else
                        subtop2 = subtop2 + 28
                    End If
                    tantop = tantop + 2
                End If
            End If

            ' Same wrap rule as in gyou2, including keeping a following sentence or comma mark on
            ' the current line.
            If tantop >= su * 2 Or subtop2 > 27 * su Then ' n0
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + subtop2, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                subtop1 = subtop2
                tantop = 0
                yy = yy + subtati
                subtop2 = 0
            End If
            st = st.Remove(0, 1)
        Next
        g1.Dispose()
        img1.Dispose()

    End Sub

    ''' <summary>
    ''' Builds the whole sheet once, when the form loads. It picks the fonts, copies Form21's
    ''' arrays, clears the bitmap to white, draws titles and name boxes for both halves, then lays
    ''' out the question half and the answer half. The result is shown in PictureBox1, which the
    ''' print and clipboard handlers read.
    ''' </summary>
    Private Sub Form22_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim x As Integer
        Dim y As Integer
        Dim bunshi As String
        Dim bunbo As String
        Dim kotae1 As String
        Dim dbmondaiz As String
        Dim p1x As Integer
        Dim p1y As Integer
        Dim hairetu As Integer
        Dim i As Integer

        ' The font choice must come before any gyou2 call, because gyou2 draws with the fonttype
        ' fields.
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
        ' Copies indices 0–100 of each array from Form21. This form's mondai slots 101–120 are
        ' left Nothing.
        For hairetu = 0 To 100
            mondai(hairetu) = Form21.mondai(hairetu)
            moniti(hairetu) = Form21.moniti(hairetu)
            monstkota(hairetu) = Form21.monstkota(hairetu)
            monkotas(hairetu) = Form21.monkotas(hairetu)

        Next
        ' A new Bitmap starts fully transparent, so the white fill gives the printed and copied
        ' image a paper background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' The title is either "小テスト" followed by TextBox1's text at x = 190, or TextBox2's text at
        ' x = 100. The answer half below repeats it with "解答" appended.
        If Form21.RadioButton40.Checked Then
            g.DrawString("小テスト" & Form21.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form21.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        If Form21.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        ' x is used as a vertical offset: every answer-half element is drawn 1040 px below its
        ' question-half position. y is the horizontal start of the "=" answer lines: 350 by
        ' default, 400 when moniti(10) is 2 and 300 when it is 3.
        x = 1040
        y = 350
        If moniti(10) = 2 Then
            y = 350 + 50
        End If
        If moniti(10) = 3 Then
            y = 350 - 50
        End If
        If moniti(10) = 4 Then
            y = 350
        End If
        If Form21.RadioButton40.Checked Then
            g.DrawString("小テスト" & Form21.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + x)
        Else
            g.DrawString(Form21.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + x)
        End If
        If Form21.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + x)
            g.DrawRectangle(pen1b, 740, 30 + x, 550, 60)
        End If
        ' Question half: odd-numbered questions go in the left column at y = 75·i + 75,
        ' even-numbered ones in the right column (x = 650) at y = 75·i. Each pair therefore shares
        ' a row: (1) and (2) at 150, (3) and (4) at 300, up to (9) and (10) at 750. Numbers 1–9
        ' are converted to full-width digits, while (10) is written as a literal with half-width
        ' digits.
        If moniti(1) = 1 Then
            Call gyou2(0, 90, mondai(0), 20)
            For i = 1 To 9
                If i Mod 2 = 0 Then
                    Call gyou2(650, 75 * i, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(i), 30)
                Else
                    Call gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(i), 30)
                End If
            Next
            Call gyou2(650, 750, "(10)  " & mondai(10), 30)
        End If

        ' Answer half for layout 1. The lines wrap at su = 35 instead of 30, so the questions
        ' break later than in the top half.
        If moniti(1) = 1 Then
            Call gyou2(0, 90 + x, mondai(0), 20)
            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        Call gyou2(650, 750 + x, "(10)  " & mondai(10), 35)
                    Else
                        Call gyou2(650, 75 * i + x, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(i), 35)
                    End If
                    ' When moniti(10) is 6, y becomes 70 and only the first two answer lines are
                    ' drawn, at 50 and 100 px below the question row. With other values, up to
                    ' three answer lines start on the question row itself at x = y (plus 650 for
                    ' the right column), 50 px apart. For example, moniti(10) = 2 puts question
                    ' 2's first answer at x = 1050.
                    If moniti(10) = 6 Then
                        y = 70
                        If monstkota(i) <> "" Then
                            Call gyou2(y + 650, 75 * i + x + 50, "=" & monstkota(i), 35)
                        End If
                        If monstkota(i + 10) <> "" Then
                            Call gyou2(y + 650, 75 * i + x + 100, "=" & monstkota(i + 10), 35)
                        End If
                    Else

                        If monstkota(i) <> "" Then
                            Call gyou2(y + 650, 75 * i + x, "=" & monstkota(i), 35)
                        End If
                        If monstkota(i + 10) <> "" Then
                            Call gyou2(y + 650, 75 * i + x + 50, "=" & monstkota(i + 10), 35)
                        End If
                        If monstkota(i + 20) <> "" Then
                            Call gyou2(y + 650, 75 * i + x + 100, "=" & monstkota(i + 20), 35)
                        End If
                    End If
                Else
                    Call gyou2(0, 75 * i + 75 + x, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(i), 35)
                    If moniti(10) = 6 Then
                        y = 70
                        If monstkota(i) <> "" Then
                            Call gyou2(y, 75 * i + 75 + x + 50, "=" & monstkota(i), 35)
                        End If
                        If monstkota(i + 10) <> "" Then
                            Call gyou2(y, 75 * i + 75 + x + 100, "=" & monstkota(i + 10), 35)
                        End If
                    Else

                        If monstkota(i) <> "" Then
                            Call gyou2(y, 75 * i + 75 + x, "=" & monstkota(i), 35)
                        End If
                        If monstkota(i + 10) <> "" Then
                            Call gyou2(y, 75 * i + 75 + x + 50, "=" & monstkota(i + 10), 35)
                        End If
                        If monstkota(i + 20) <> "" Then
                            Call gyou2(y, 75 * i + 75 + x + 100, "=" & monstkota(i + 20), 35)
                        End If
                    End If
                End If
            Next
        End If

        If moniti(1) = 2 Then
            Call gyou2(0, 90, mondai(0), 20)
            For i = 1 To 9
                If i Mod 2 = 0 Then
                    Call gyou2(650, 75 * i, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(i), 30)
                Else
                    Call gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(i), 30)
                End If
            Next
            Call gyou2(650, 750, "(10)  " & mondai(10), 30)
        End If
        ' Layout 2 always puts answers at x = 70, or 720 in the right column. They are stacked 37,
        ' 74 and 111 px below the question row.
        If moniti(1) = 2 Then
            y = 70
            Call gyou2(0, 90 + x, mondai(0), 20)
            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        Call gyou2(650, 750 + x, "(10)  " & mondai(10), 35)
                    Else
                        Call gyou2(650, 75 * i + x, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(i), 35)
                    End If
                    If monstkota(i) <> "" Then
                        Call gyou2(y + 650, 75 * i + x + 37, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        Call gyou2(y + 650, 75 * i + x + 74, "=" & monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        Call gyou2(y + 650, 75 * i + x + 111, "=" & monstkota(i + 20), 35)
                    End If
                Else
                    Call gyou2(0, 75 * i + 75 + x, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(i), 35)
                    If monstkota(i) <> "" Then
                        Call gyou2(y, 75 * i + 75 + x + 37, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        Call gyou2(y, 75 * i + 75 + x + 74, "=" & monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        Call gyou2(y, 75 * i + 75 + x + 111, "=" & monstkota(i + 20), 35)
                    End If
                End If
            Next
        End If
        ' When moniti(10) is 3, the rule lines drawn under layout 4 are 30 px longer (210 px
        ' instead of 180).
        If moniti(10) = 3 Then
            p1y = 30
        Else
            p1y = 0
        End If

        ' Layout 4 splits each question at its first two backslashes. "12\3\4" gives bunshi "12",
        ' bunbo "3" and kotae1 "4". An entry without two backslashes makes IndexOf return -1, and
        ' Substring(0, -1) then throws, which stops the load.
        If moniti(1) = 4 Then
            Call gyou2(0, 90, mondai(0), 20)
            For i = 1 To 10
                bunshi = ""
                bunbo = ""
                kotae1 = ""
                dbmondaiz = mondai(i)
                p1x = dbmondaiz.IndexOf("\")
                bunshi = dbmondaiz.Substring(0, p1x)
                dbmondaiz = dbmondaiz.Substring(p1x + 1)
                p1x = dbmondaiz.IndexOf("\")
                bunbo = dbmondaiz.Substring(0, p1x)
                kotae1 = dbmondaiz.Substring(p1x + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        Call gyou2(650, 75 * i, "(" & i.ToString() & ")", 30)
                    Else
                        Call gyou2(650, 75 * i, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")", 30)
                    End If
                    ' In the right column, bunbo sits at x = 750 and 30 px down. bunshi and kotae1
                    ' sit 40 px further right, on the row and 30 px down. A rule 180 px long (plus
                    ' p1y) runs at 72 px down, starting at x = 750.
                    Call gyou2(750, 75 * i + 30, bunbo, 15)
                    Call gyou2(750 + 40, 75 * i, bunshi, 15)
                    Call gyou2(750 + 40, 75 * i + 30, kotae1, 15)
                    g.DrawLine(pen1b, 650 + 100, 75 * i + 75 - 3, 650 + 100 + 180 + p1y, 75 * i + 75 - 3)
                Else
                    Call gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")", 30)
                    ' The left column uses the same arrangement with x = 100 and 140, shifted 75
                    ' px down to match the odd-row placement above.
                    Call gyou2(0 + 100, 75 * i + 75 + 30, bunbo, 15)
                    Call gyou2(0 + 140, 75 * i + 75, bunshi, 15)
                    Call gyou2(0 + 140, 75 * i + 75 + 30, kotae1, 15)
                    g.DrawLine(pen1b, 100, 75 * i + 75 + 72, 100 + 180 + p1y, 75 * i + 75 + 72)
                End If
            Next
        End If
        ' y is reset to 0, so the y terms in the answer-half block below add nothing to the x
        ' positions.
        y = 0

        If moniti(1) = 4 Then
            Call gyou2(0, 90 + x, mondai(0), 20)
            For i = 1 To 10
                bunshi = ""
                bunbo = ""
                kotae1 = ""
                dbmondaiz = mondai(i)
                p1x = dbmondaiz.IndexOf("\")
                bunshi = dbmondaiz.Substring(0, p1x)
                dbmondaiz = dbmondaiz.Substring(p1x + 1)
                p1x = dbmondaiz.IndexOf("\")
                bunbo = dbmondaiz.Substring(0, p1x)
                kotae1 = dbmondaiz.Substring(p1x + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        Call gyou2(650, 75 * i + x, "(" & i.ToString() & ")", 30)
                    Else
                        Call gyou2(650, 75 * i + x, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")", 30)
                    End If
                    Call gyou2(750 + y, 75 * i + 30 + x, bunbo, 15)
                    Call gyou2(750 + y + 40, 75 * i + x, bunshi, 15)
                    Call gyou2(750 + y + 40, 75 * i + 30 + x, kotae1, 15)
                    g.DrawLine(pen1b, 650 + y + 100, 75 * i + 72 + x, 650 + y + 100 + 180 + p1y, 75 * i + 72 + x)
                    ' In the answer half, monkotas(i) is drawn 60 px below the row, under the
                    ' rule, aligned with bunshi.
                    Call gyou2(750 + y + 40, 75 * i + 60 + x, monkotas(i), 15)
                Else
                    Call gyou2(0 + y, 75 * i + 75 + x, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")", 30)
                    Call gyou2(100 + y, 75 * i + 75 + 30 + x, bunbo, 15)
                    Call gyou2(100 + y + 40, 75 * i + 75 + x, bunshi, 15)
                    Call gyou2(100 + y + 40, 75 * i + 75 + 30 + x, kotae1, 15)
                    g.DrawLine(pen1b, 100 + y, 75 * i + 75 + 72 + x, 280 + y + p1y, 75 * i + 75 + 72 + x)
                    Call gyou2(140 + y, 75 * i + 75 + 60 + x, monkotas(i), 15)
                End If
            Next
        End If
        ' Handing img to the picture box is what makes the sheet printable and copyable.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks before copying. SetDataObject with True keeps the image on the clipboard after the
    ''' application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        'MessageBoxの表示
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
                                                     MessageBoxButtons.YesNo,
                                                     MessageBoxIcon.Information)

        '何が選択されたか調べる 
        If result = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
