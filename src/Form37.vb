' Lays out a two-part worksheet on one 1310×1940 bitmap: four problems in the top half, and the
' same problems with their answers from y 1040 down. The result is shown in PictureBox1, where it
' can be printed or copied to the clipboard. Form37_Load reads the title, name-box option, font
' weight, question arrays and four chosen question indices from Form31, then calls gyou2 once per
' text block. gyou2 reads a small markup of marker characters for exponents, brackets, roots, arcs
' and fractions, and draws each piece on img through g while tracking a pen offset and a width
' count that decide line wrapping. The fonttype fields are set at the start of Load and must be
' set before gyou2 or gyou23 draws anything, and both printing and clipboard copy read
' PictureBox1.Image, which Load points at img.
Imports System.Drawing.Printing
Imports System.Windows.Forms

Public Class Form37
    Dim memoryImage As Bitmap

    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Page bitmap: the question half takes the top and the answer half is drawn 1040 px lower. Its
    ''' width-to-height shape is what pd_PrintPage keeps when scaling. g is the Graphics that
    ''' Form37_Load, gyou2 and gkakko draw on.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' gyou23 and kakko draw into img3 through g3 rather than onto the page bitmap img.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    'フォント
    Dim fntcm As New Font("Times New Roman", 23) 'p.tで10cm
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16) 'タイトル
    ''' <summary>
    ''' fnt, fntt, fntcc and fntTaitol1 form the regular set, and fntb, fnttb, fntccb and fntTaitol2
    ''' the bold set; Form37_Load copies one set into fonttype1–4 according to Form31.RadioButton1.
    ''' fnt is also used directly for the √ glyph, fnti for $-delimited runs and fntt for the small
    ''' 2 inside roots, so those stay regular whichever set is chosen.
    ''' </summary>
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
    ''' pen1b, a 1 px black pen, draws every line, arc and rectangle in this form: fraction bars,
    ''' root overlines, arcs over text and the name box.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random()

    ''' <summary>
    ''' moniti(1) picks the layout in Load: 1 or 2 gives plain problems with answers, 4 gives
    ''' entries split into three parts. moniti(10) = 3 lengthens the layout-4 rule by 30 px.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' monkotas holds the single answer drawn beneath each layout-4 problem on the answer half.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' mondai has 121 slots but Load fills only 0–100. mondai(0) is the instruction line drawn
    ''' above the problems, and the four chosen indices pick the problem texts.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' monstkota holds up to three answer lines per problem, at index i, i + 10 and i + 20. In
    ''' layout 1 a chosen index above 80 pushes i + 20 past the upper bound of 100 and throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Style slots read by gyou2 and gyou23: fonttype1 for ordinary characters, brackets and
    ''' fraction digits, fonttype2 for small exponent digits, fonttype3 for italic lowercase letters
    ''' and fonttype4 for titles. They stay Nothing until Form37_Load assigns them, and DrawString
    ''' rejects a null font with ArgumentNullException.
    ''' </summary>
    Private fonttype1 As Font
    Private fonttype2 As Font
    Private fonttype3 As Font
    Private fonttype4 As Font


    '文字位置入力サブルーチン
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' Counts the bytes of the string in Shift_JIS, where half-width characters take 1 byte and
        ' full-width ones 2. gyou2 compares this with the character count to decide whether a
        ' glyph is narrow or wide: "A" gives 1, "あ" gives 2.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length:
    ''' ("abcde", 2) gives "de" and ("ab", 5) gives "ab". A negative iLength passes the test and
    ''' makes Substring throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Same rule taken from the left: ("abcde", 2) gives "ab", and a length beyond the string
    ''' returns it unchanged. A negative length throws from Substring.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Shows the printer dialog and then page setup, both bound to one PrintDocument. Printing
    ''' starts only if both return OK, so cancelling either drops the job. The PrintPage handler is
    ''' attached first so that Print draws through pd_PrintPage.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument
        'イベントハンドラを追加する
        AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage
        'PrintDialogクラスの作成
        Dim dlg As New PrintDialog
        'PrintDocumentの取得
        dlg.Document = pd
        'ここでプリドキュメントの設定
        Dim psd As New PageSetupDialog
        'PrintDocumentの取得
        psd.Document = pd
        ' Margins are in hundredths of an inch, so 150 gives 1.5 inches on each side as the
        ' starting values; the user can still change them in the page setup dialog.
        psd.PageSettings.Margins.Top = 150
        psd.PageSettings.Margins.Bottom = 150
        psd.PageSettings.Margins.Right = 150
        psd.PageSettings.Margins.Left = 150
        'プリンタを選択するダイアログとPageSetupダイアログボックスを表示する
        If dlg.ShowDialog() = DialogResult.OK Then
            If psd.ShowDialog() = DialogResult.OK Then
                '印刷する ここで印刷を行うとDocNameを変更できない。変更するにはPrintPageイベントで行う
                pd.Print()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws PictureBox1.Image as one page. The scale is the smaller of the two ratios between the
    ''' margin box and the image, so the whole image fits with its shape kept, anchored at the
    ''' top-left margin corner.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal  _
             e As System.Drawing.Printing.PrintPageEventArgs)
        '印刷する


        '余白
        Dim marginRect = e.MarginBounds
        ' PictureBox1.Image must already be set, which Load does; if it were Nothing, reading its
        ' Width would throw.
        Dim pimg As Image = PictureBox1.Image
        ' Example: a Letter page (850×1100) with 1.5-inch margins gives a 550×800 margin box.
        ' Against 1310×1940 the ratios are about 0.420 and 0.412, so 0.412 wins and the image is
        ' drawn at 540×800.
        Dim scale As Double = Math.Min(marginRect.Width / pimg.Width, marginRect.Height / pimg.Height)
        marginRect = New Rectangle(marginRect.X, marginRect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        ' The image is scaled to fit the margin rectangle, keeping its 1310:1940 ratio.
        e.Graphics.DrawImage(Me.PictureBox1.Image, marginRect)
        ' Setting this False after the first call ends the job, so the whole sheet comes out as
        ' one printed page.
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Renders "{" in fntc on a white 30×60 scratch bitmap and stretches it onto g3 at (xx − 10, yy
    ''' − 13), 30 wide and bai tall, so bai sets how far the brace reaches down. The white backing
    ''' covers whatever g3 already shows in that area, and the scratch bitmap and its Graphics are
    ''' disposed before returning.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img5 As New Bitmap(30, 60)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        g5.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g5.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img5, xx - 10, yy - 13, 30, bai)
        g5.Dispose()
        img5.Dispose()
    End Sub
    ''' <summary>
    ''' Same brace as kakko, but drawn onto the page bitmap through g, so it lands on the printed
    ''' sheet.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img5 As New Bitmap(30, 60)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        g5.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g5.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img5, xx - 10, yy - 13, 30, bai)
        g5.Dispose()
        img5.Dispose()
    End Sub

    ''' <summary>
    ''' Typesets st at (xx, yy) on img. Each pass looks at the first character of st and draws it,
    ''' or the marked-up construct it opens. It then advances x by a fixed pixel width and b by a
    ''' count of half-width units, and removes one character. The loop runs once per character of
    ''' the original string, so branches that swallow a whole delimited run pad st with spaces to
    ''' keep enough characters for the remaining passes.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim x, z1, b, gg, gg1, gg2, gg3, gg4, ggg, hh, hh1, hh2, hh3, hh4, hhh, hhbun, hhbo, hhco, hhitigaku As Integer
        Dim hhbun2, hhcho, hhcho2, hh40, hh41 As Integer
        Dim rutoflg As Boolean
        ' gg is the 40 px line pitch used when a line wraps.
        gg = 40 '行間隔
        Dim hbun As String
        Dim bun, co, do1, do2, do3 As String
        ' Shifting yy down 12 px makes pieces drawn at yy − 12 (raised exponents, fraction
        ' numerators, tall brackets) start at the caller's y.
        yy = 12 + yy
        x = 0
        b = 0
        ' Scratch 50×100 bitmap reused for every bracket glyph in this call; it is filled white
        ' before each use and disposed at the end.
        Dim img5 As New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        '分数 , -1, 0,1,二乗、三乗 or x
        rutoflg = False
        Dim kkxx1, kkxx2 As Integer
        ' lang is fixed before the loop, so st shrinking or growing inside it does not change the
        ' number of passes.
        Dim lang As Integer = st.Length
        For z1 = 1 To lang
            '左が斜体フラグ
            If Strings.Left(st, 1) = "Þ" Then
                rutoflg = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                rutoflg = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, z1) < "{" Then
                '１文字の斜体処理
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)
                ' Italic lowercase letters advance 15 px, with m and w given 22 px; each counts as
                ' one unit of b.
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                b = b + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' A $…$ run: the text up to the next $ is drawn in one call in fnti, advancing 32
                ' px per character. For "$ab$cd", dropping the $ and padding gives "ab$cd   " and
                ' the run is "ab". Cutting it leaves "$cd   " plus four pad spaces, and the Remove
                ' at the end of the pass then drops the closing $, so the next pass sees "c". A
                ' missing closing $ makes IndexOf return −1 and Strings.Left throw.
                st = st.Remove(0, 1)
                st = st & "   " 'バグ防止のため
                hhitigaku = st.IndexOf("$")
                do2 = Strings.Left(st, hhitigaku)
                co = ""
                ' co holds the run length plus 2 spaces, so the string still has a character for
                ' each pass that remains after the run and both delimiters are gone.
                For hh = 1 To do2.Length + 2
                    co = co & " "
                Next
                st = st.Remove(0, hhitigaku)
                st = st & co
                g.DrawString(do2, fnti, Brushes.Black, xx + x + 3, yy)
                x = x + do2.Length * 32
                b = b + do2.Length 'x指数の行数とする
            ElseIf Strings.Left(st, 1) = "Ò" Then
                '２乗 b=b+1
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                ' Ò and Ó draw a small 2 or 3 raised 12 px above the baseline, each advancing 12
                ' px and one unit.
                x = x + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                '３乗 b=b+1
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                '３乗 b=b+1
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                ' ~ and ¡ draw a small 3 or 4 at baseline height, unlike the raised Ò and Ó.
                x = x + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                '４乗 b=b+1
                g.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                '(
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ' The bracket glyph is drawn into the scratch image, then stretched from 50×100 to
                ' 50×200, doubling its height so it spans both rows of a fraction. The negative x
                ' offsets (−7 for opening, −4 for closing) pull the glyph toward the scratch
                ' image's left edge. The white fill is copied too, so anything already on img
                ' under that 50×200 block is hidden and must be drawn afterwards.
                g5.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img5, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                ')
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img5, xx + x + 3, yy - 12, 50, 200)
                ' Closing pieces advance 14 − 5 + 3 = 12 px and opening ones 11 px, each as one
                ' unit.
                x = x + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                '{1
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img5, xx + x + 5, yy - 12, 50, 200)

                x = x + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                '{2
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img5, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' An &…& run: √ is drawn in fnt first (19 px), then each character of the run
                ' separately. Letters advance 18 px in italics, ^ gives a small 2 at 10 px,
                ' characters from apostrophe through 9 (digits, + - . / among them) advance 15 px,
                ' and anything else 23 px.
                st = st.Remove(0, 1)
                st = st & "   " 'バグ防止のため
                hhitigaku = st.IndexOf("&")
                do2 = Strings.Left(st, hhitigaku)
                co = ""
                For hh = 1 To do2.Length + 2
                    co = co & " "
                Next
                st = st.Remove(0, hhitigaku)
                st = st & co
                g.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                x = x + 19
                b = b + 1
                bun = do2
                For hh = 1 To do2.Length
                    If Strings.Left(bun, 1) >= "a" And Strings.Left(bun, z1) < "{" Then
                        '１文字の斜体処理
                        g.DrawString(Strings.Left(bun, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 3)
                        If Strings.Left(bun, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            x = x + 18
                        Else
                            x = x + 18
                        End If
                        b = b + 1
                    ElseIf Strings.Left(bun, 1) = "^" Then
                        '２乗子
                        g.DrawString("2", fntt, Brushes.Black, xx + x, yy)
                        x = x + 10
                        b = b + 1
                    ElseIf Strings.Left(bun, 1) >= "'" And Strings.Left(bun, 1) < ":" Then
                        '半角数字
                        g.DrawString(Strings.Left(bun, 1), fonttype1, Brushes.Black, xx + x, yy - 6 + 7)
                        x = x + 15
                        b = b + 1
                    Else
                        g.DrawString(Strings.Left(bun, 1), fonttype1, Brushes.Black, xx + x, yy - 6 + 7)
                        x = x + 23
                        b = b + 1
                    End If
                    bun = bun.Remove(0, 1)
                Next
                ' The overline is placed from the final x: its left end is x − 16 per character +
                ' 10, its right end x + 5, at yy + 1. For "&12&" starting at x0, √ moves x to x0 +
                ' 19 and the two digits to x0 + 49, so the line spans xx + x0 + 27 to xx + x0 +
                ' 54.
                g.DrawLine(pen1b, xx + x - do2.Length * 16 + 10, yy + 1, xx + x + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                ' An @…@ run is drawn in a single DrawString in fonttype1 and advances 16 px and
                ' one unit per character.
                st = st.Remove(0, 1)
                st = st & "   " 'バグ防止のため
                hhitigaku = st.IndexOf("@")
                bun = Strings.Left(st, hhitigaku)
                co = ""
                For hh = 1 To bun.Length + 2
                    co = co & " "
                Next
                st = st.Remove(0, hhitigaku)
                st = st & co
                g.DrawString(bun, fonttype1, Brushes.Black, xx + x + 3, yy)
                x = x + bun.Length * 16
                b = b + bun.Length '行数とする
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' A ¢…¢ run is drawn like an @…@ run, with an arc added above it.
                st = st.Remove(0, 1)
                st = st & "   " 'バグ防止のため
                hhitigaku = st.IndexOf("¢")
                bun = Strings.Left(st, hhitigaku)
                co = ""
                For hh = 1 To bun.Length + 2
                    co = co & " "
                Next
                st = st.Remove(0, hhitigaku)
                st = st & co
                g.DrawString(bun, fonttype1, Brushes.Black, xx + x + 3, yy)

                If bun.Length = 2 Then
                    ' Angles run clockwise from the positive x axis, so a 170° sweep from 185°
                    ' passes 270° and traces the upper part of a 24×10 ellipse over the text. Runs
                    ' of any length other than 2 get a 36 px wide arc.
                    g.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                End If

                x = x + bun.Length * 16
                b = b + bun.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then
                '±
                g.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                ' ± is built from a + drawn 2 px up and a − drawn 8 px down, sharing one 17 px
                ' advance.
                g.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                b = b + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                '２乗
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                ' At top level ^ draws a small 2 at baseline height, advancing 12 px.
                x = x + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                '２乗 b=b+1
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                '３乗 b=b+1
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' A #num/den# fraction: after dropping the #, the numerator do1 runs to the first
                ' / and the denominator do2 to the next #. The closing # stays in st for the
                ' Remove at the end of the pass. For "#1/23#", do1 = "1", do2 = "23", and st then
                ' starts with # followed by padding. A missing / or # makes IndexOf return −1 and
                ' Strings.Left throw.
                st = st.Remove(0, 1)
                st = st & "  " 'バグ防止のため
                hhitigaku = st.IndexOf("/")

                do1 = Strings.Left(st, hhitigaku)
                st = st.Remove(0, hhitigaku + 1)
                st = st & "                   　  " 'バグ防止のため
                hhitigaku = st.IndexOf("#")

                do2 = Strings.Left(st, hhitigaku)
                st = st.Remove(0, hhitigaku)
                st = st & "                    　 "    'バグ防止のため
                ' Every fraction gets a 2 px gap before it.
                x = x + 2


                ' A numerator of exactly "0" is drawn as a plain 0 and the denominator is dropped.
                ' A denominator of exactly "1" prints the numerator inline at 15 px per character,
                ' so whole numbers can be written in fraction form.
                If do1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                    x = x + 15
                    b = b + 1
                Else
                    '分数
                    '共通
                    If do2 = "1" Then
                        g.DrawString(do1, fonttype1, Brushes.Black, xx + x, yy)
                        x = x + do1.Length * 15
                        b = b + do1.ToString.Length
                    ElseIf do1.ToString.Length < do2.ToString.Length Then

                        ' When the numerator is shorter, its glyphs shift right 7 px per character
                        ' of difference to sit centred over the denominator; in "#1/23#" the shift
                        ' is (2 − 1) × 7 = 7 px.
                        hhitigaku = (do2.ToString.Length - do1.ToString.Length) * 7
                        hhbun = xx + x + 5 'x座標
                        hhbo = 0 '開始
                        hhco = 0 '開始
                        hhcho = 0 '開始
                        hhbun2 = 0
                        hhcho2 = 0

                        ' Numerator characters sit on the upper row at yy − 12, each advancing 14
                        ' px (10 for ^). A √ advances 17 px and records hhco, where its overline
                        ' would start, and kkxx1 and kkxx2 for the overline drawn after the loop.
                        For hh = 0 To do1.Length - 1
                            If do1.Substring(hh, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, hhbun + hhitigaku, yy - 12)
                                hhco = hhbun + 15 + 5
                                hhbun = hhbun + 15 + 2

                                ' hhbo = 6 marks that the numerator holds a root; the
                                ' longer-numerator branch uses it to widen the bar and the
                                ' advance.
                                hhbo = 6
                                hhbun2 = 2
                                kkxx1 = hhbun
                                kkxx2 = do1.Length - do1.IndexOf("√")
                            ElseIf do1.Substring(hh, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, hhbun + hhitigaku, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, hhbun + hhitigaku, yy - 4)
                                hhbun = hhbun + 14
                            ElseIf do1.Substring(hh, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, hhbun + hhitigaku + 4, yy - 12)
                                hhbun = hhbun + 10
                            ElseIf do1.Substring(hh, 1) >= "a" And do1.Substring(hh, 1) <= "z" Then
                                g.DrawString(do1.Substring(hh, 1), fonttype3, Brushes.Black, hhbun + hhitigaku, (yy - 12) - 5 + 2)
                                hhbun = hhbun + 14
                            Else
                                g.DrawString(do1.Substring(hh, 1), fonttype1, Brushes.Black, hhbun + hhitigaku, yy - 12)
                                hhbun = hhbun + 14
                            End If
                            If hhbo = 6 Then
                                If do1.Substring(hh, 1) = "+" Or do1.Substring(hh, 1) = "-" Then
                                    hhcho2 = hhbun + 5 - 14
                                End If
                            End If
                        Next

                        ' kkxx2 counts the characters from the root to the end. The overline runs
                        ' 15 px for each of them, less 7, and is drawn whenever the numerator
                        ' holds a √.
                        If do1.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, kkxx1 + hhitigaku - 0, yy - 11, kkxx1 + hhitigaku + 15 * kkxx2 - 7, yy - 11)
                        End If

                        ' Denominator characters sit on the lower row at yy + 11 with a fixed 15
                        ' px pitch from the fraction's left edge. ß and á draw a √ with a 10 px or
                        ' 25 px overline and set rutoflg, which moves the plain characters after
                        ' them 4 px lower to meet that overline.
                        For hh = 0 To do2.Length - 1
                            If do2.Substring(hh, 1) >= "a" And do2.Substring(hh, 1) <= "z" Then
                                g.DrawString(do2.Substring(hh, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * hh, 23 + (yy - 12) - 5 + 2)
                            ElseIf do2.Substring(hh, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + 15 * hh, 23 + (yy - 12) + 2)
                            ElseIf do2.Substring(hh, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * hh, 23 + yy - 8)
                                rutoflg = True
                                g.DrawLine(pen1b, xx + x + 15 + 15 * (hh + 1), 25 + yy - 9, xx + x + 15 + 15 * (hh + 1) + 10, 25 + yy - 9)
                            ElseIf do2.Substring(hh, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * hh, 23 + yy - 8)
                                rutoflg = True
                                g.DrawLine(pen1b, xx + x + 15 + 15 * (hh + 1), 25 + yy - 9, xx + x + 15 + 15 * (hh + 1) + 25, 25 + yy - 9)
                            Else
                                If rutoflg = False Then
                                    g.DrawString(do2.Substring(hh, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * hh, 23 + (yy - 12))
                                Else
                                    g.DrawString(do2.Substring(hh, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * hh, 23 + yy - 8)
                                End If
                            End If
                        Next

                        ' The bar is 13 px per denominator character plus 5, drawn at yy + 13
                        ' between the rows. For "#1/23#", hh40 = 31, the bar runs from xx + x + 5
                        ' to xx + x + 44, x advances 43 px and b grows by 3.
                        hh40 = do2.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + hh40 + 13, 25 + yy - 12)
                        x = x + hh40 + 7 + 5
                        '分母追加
                        b = b + do2.ToString.Length + 1

                    Else '分子が長い場合
                        ' When the numerator is at least as long, the denominator is the one
                        ' shifted right: 7 px per character of difference, plus 2 px more when the
                        ' numerator holds a root.
                        hhitigaku = (do1.ToString.Length - do2.ToString.Length) * 7
                        hhbun = xx + x + 5

                        hhbo = 0 '開始
                        hhco = 0 '開始
                        hhcho = 0 '開始
                        hhcho2 = 0
                        hhbun2 = 0

                        ' Same numerator drawing as the other branch but without the shift,
                        ' starting at xx + x + 5.
                        For hh = 0 To do1.Length - 1
                            If do1.Substring(hh, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, hhbun, yy - 12)
                                hhco = hhbun + 15 + 5
                                hhbun = hhbun + 15 + 2

                                hhbo = 6
                                hhbun2 = 2
                            ElseIf do1.Substring(hh, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, hhbun, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, hhbun, yy - 4)
                                hhbun = hhbun + 14
                            ElseIf do1.Substring(hh, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, hhbun + 4, yy - 12)
                                hhbun = hhbun + 10
                            ElseIf do1.Substring(hh, 1) >= "a" And do1.Substring(hh, 1) <= "z" Then
                                g.DrawString(do1.Substring(hh, 1), fonttype3, Brushes.Black, hhbun, (yy - 12) - 5)
                                hhbun = hhbun + 14
                            Else
                                g.DrawString(do1.Substring(hh, 1), fonttype1, Brushes.Black, hhbun, yy - 12)
                                hhbun = hhbun + 14
                            End If
                            ' After a root, a + or − sets hhcho2 just before that sign, so the
                            ' overline can stop there instead of running to the end of the
                            ' numerator.
                            If hhbo = 6 Then
                                If do1.Substring(hh, 1) = "+" Or do1.Substring(hh, 1) = "-" Then
                                    hhcho2 = hhbun + 5 - 14
                                End If
                            End If
                        Next

                        ' With a root, the overline starts 20 px past the √ (hhco). It ends at
                        ' hhcho2 when a later + or − was recorded before the numerator's end,
                        ' otherwise 5 px past the last character.
                        If hhbo = 6 Then
                            hhcho = hhbun + 5
                            If hhcho > hhcho2 And hhcho2 > 0 Then
                                g.DrawLine(pen1b, hhco, yy - 11, hhcho2, yy - 11)
                            Else
                                g.DrawLine(pen1b, hhco, yy - 11, hhcho, yy - 11)
                            End If
                        End If

                        For hh = 0 To do2.Length - 1
                            If do2.Substring(hh, 1) >= "a" And do2.Substring(hh, 1) <= "z" Then
                                g.DrawString(do2.Substring(hh, 1), fonttype3, Brushes.Black, xx + x + 5 + hhitigaku + hhbun2 + 15 * hh, 23 + (yy - 12) - 5 + 2)
                            ElseIf do2.Substring(hh, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + hhitigaku + hhbun2 + 15 * hh, 23 + (yy - 12) + 2)
                            ElseIf do2.Substring(hh, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + hhitigaku + hhbun2 + 15 * hh, 23 + yy - 8)
                                rutoflg = True
                                g.DrawLine(pen1b, xx + x + 15 + hhitigaku + hhbun2 + 15 * (hh + 1), 25 + yy - 9, xx + x + 15 + hhitigaku + hhbun2 + 15 * (hh + 1) + 10, 25 + yy - 9)
                            ElseIf do2.Substring(hh, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + hhitigaku + hhbun2 + 15 * hh, 23 + yy - 8)
                                rutoflg = True
                                g.DrawLine(pen1b, xx + x + 15 + hhitigaku + hhbun2 + 15 * (hh + 1), 25 + yy - 9, xx + x + 15 + hhitigaku + hhbun2 + 15 * (hh + 1) + 25, 25 + yy - 9)
                            Else
                                If rutoflg = False Then
                                    g.DrawString(do2.Substring(hh, 1), fonttype1, Brushes.Black, xx + x + 5 + hhitigaku + hhbun2 + 15 * hh, 23 + (yy - 12))
                                Else
                                    g.DrawString(do2.Substring(hh, 1), fonttype1, Brushes.Black, xx + x + 5 + hhitigaku + hhbun2 + 15 * hh, 23 + yy - 8)
                                End If
                            End If
                        Next

                        ' The bar is 14 px per numerator character plus 5, plus hhbo (6 px) when a
                        ' root is present. x advances hh40 + 7 without a root and hh40 + 13 with
                        ' one. For "#x+1/2#" (no root), hh40 = 47, the bar spans xx + x + 5 to xx
                        ' + x + 54, x advances 54 px and b grows by 4.
                        hh40 = do1.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + hh40 + 7 + hhbo, 25 + yy - 12)

                        x = x + hh40 + 7 + 5 + (hhbo - 5)
                        b = b + do1.ToString.Length + 1

                    End If

                End If

            Else
                '通常の文字
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)
                ' A character is narrow when its Shift_JIS byte count equals its length. Narrow
                ' ones advance 14 px and count 1 unit; wide ones count 2 units and advance 28 px,
                ' except ° which advances only 12 px when it reaches this branch.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 14
                    b = b + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If
                    b = b + 2
                End If
            End If

            ' Wrap test: with su = 20 a line ends once b reaches 40 units (20 wide characters) or
            ' x passes 540 px, whichever comes first. The next line starts 40 px lower at x = 0.
            If b >= su * 2 Or x > 27 * su Then
                ' st still begins with the character just drawn, so Mid(st, 2, 1) is the next one.
                ' A following 。，,｡ is drawn at the end of this line and removed, so that
                ' punctuation never begins a line. The appended space replaces the removed
                ' character so the pass count still lines up.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                ggg = x
                b = 0
                yy = yy + gg
                x = 0
            End If
            ' Each pass drops one leading character; the padding added by the run branches keeps
            ' st from running out before the last pass.
            st = st.Remove(0, 1)
        Next z1
        g5.Dispose()
        img5.Dispose()
    End Sub
    ''' <summary>
    ''' Same markup walk as gyou2, but drawing onto img3 through g3. Its lowercase test is a plain
    ''' a–z range and it has no Þ/Ý switch. The root body uses the fixed fonts fntcc, fntt and fnt
    ''' instead of the fonttype slots, and fraction denominators distinguish only letters from other
    ''' characters. Changes to the markup rules have to be repeated here by hand to keep the two in
    ''' step.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim x, z1, b, gg, gg1, gg2, gg3, gg4, ggg, hh, hh1, hh2, hh3, hh4, hhh, hhbo, hhco, hhitigaku As Integer
        Dim hhbun, hhbun2, hhcho, hhcho2, hh40, hh41 As Integer
        gg = 40 '行間隔
        Dim hbun As String
        Dim bun, co, do1, do2, do3 As String
        yy = 12 + yy
        x = 0
        b = 0
        Dim img5 As New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        Dim kkxx1, kkxx2 As Integer
        Dim lang As Integer = st.Length
        For z1 = 1 To lang
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                '１文字の斜体処理
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                b = b + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                '複数文字で指数
                st = st.Remove(0, 1)
                st = st & "   " 'バグ防止のため
                hhitigaku = st.IndexOf("$")
                do2 = Strings.Left(st, hhitigaku)
                co = ""
                For hh = 1 To do2.Length + 2
                    co = co & " "
                Next
                st = st.Remove(0, hhitigaku)
                st = st & co
                g3.DrawString(do2, fnti, Brushes.Black, xx + x + 3, yy)
                x = x + do2.Length * 32
                b = b + do2.Length 'x指数の行数とする
            ElseIf Strings.Left(st, 1) = "Ò" Then
                '２乗 b=b+1
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                '３乗 b=b+1
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                '３乗 b=b+1
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                '４乗 b=b+1
                g3.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                '(
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img5, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                ')
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img5, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                '{1
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img5, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                '{2
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img5, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1)
                st = st & "   " 'バグ防止のため
                hhitigaku = st.IndexOf("&")
                do2 = Strings.Left(st, hhitigaku)
                co = ""
                For hh = 1 To do2.Length + 2
                    co = co & " "
                Next
                st = st.Remove(0, hhitigaku)
                st = st & co
                g3.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                x = x + 19
                b = b + 1
                bun = do2

                For hh = 1 To do2.Length

                    If Strings.Left(bun, 1) >= "a" And Strings.Left(bun, z1) < "{" Then
                        '１文字の斜体処理
                        g3.DrawString(Strings.Left(bun, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 3)
                        If Strings.Left(bun, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            x = x + 18
                        Else
                            x = x + 18
                        End If
                        b = b + 1
                    ElseIf Strings.Left(bun, 1) = "^" Then
                        '２乗子
                        g3.DrawString("2", fntt, Brushes.Black, xx + x, yy)
                        x = x + 10
                        b = b + 1
                    ElseIf Strings.Left(bun, 1) >= "'" And Strings.Left(bun, 1) < ":" Then
                        '半角数字
                        g3.DrawString(Strings.Left(bun, 1), fnt, Brushes.Black, xx + x, yy - 6 + 7)
                        x = x + 15
                        b = b + 1
                    Else
                        g3.DrawString(Strings.Left(bun, 1), fnt, Brushes.Black, xx + x, yy - 6 + 7)
                        x = x + 23
                        b = b + 1
                    End If
                    bun = bun.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + x - do2.Length * 16 + 10, yy + 1, xx + x + 5, yy + 1)


            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1)
                st = st & "   " 'バグ防止のため
                hhitigaku = st.IndexOf("@")
                bun = Strings.Left(st, hhitigaku)
                co = ""
                For hh = 1 To bun.Length + 2
                    co = co & " "
                Next
                st = st.Remove(0, hhitigaku)
                st = st & co
                g3.DrawString(bun, fonttype1, Brushes.Black, xx + x + 3, yy)
                x = x + bun.Length * 16
                b = b + bun.Length '行数とする
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1)
                st = st & "   " 'バグ防止のため
                hhitigaku = st.IndexOf("¢")
                bun = Strings.Left(st, hhitigaku)
                co = ""
                For hh = 1 To bun.Length + 2
                    co = co & " "
                Next
                st = st.Remove(0, hhitigaku)
                st = st & co
                g3.DrawString(bun, fonttype1, Brushes.Black, xx + x + 3, yy)
                If bun.Length = 2 Then
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                End If

                x = x + bun.Length * 16
                b = b + bun.Length '行数とする
            ElseIf Strings.Left(st, 1) = "Æ" Then
                '±
                g3.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                b = b + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                '２乗
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                '２乗 b=b+1
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                '３乗 b=b+1
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1)
                st = st & "  " 'バグ防止のため
                hhitigaku = st.IndexOf("/")

                do1 = Strings.Left(st, hhitigaku)
                st = st.Remove(0, hhitigaku + 1)
                st = st & "                   　  " 'バグ防止のため
                hhitigaku = st.IndexOf("#")

                do2 = Strings.Left(st, hhitigaku)
                st = st.Remove(0, hhitigaku)
                st = st & "                    　 "    'バグ防止のため
                x = x + 2
                If do1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                    x = x + 15
                    b = b + 1
                Else
                    '分数
                    If do2 = "1" Then
                        '共通
                        g3.DrawString(do1, fonttype1, Brushes.Black, xx + x, yy)
                        x = x + do1.Length * 15
                        b = b + do1.ToString.Length
                    ElseIf do1.ToString.Length < do2.ToString.Length Then
                        '共通
                        '分母が長いとき
                        hhitigaku = (do2.ToString.Length - do1.ToString.Length) * 7
                        hhbun = xx + x + 5 'x座標
                        hhbo = 0 '開始
                        hhco = 0 '開始
                        hhcho = 0 '開始
                        hhbun2 = 0
                        hhcho2 = 0

                        For hh = 0 To do1.Length - 1
                            If do1.Substring(hh, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, hhbun + hhitigaku, yy - 12)
                                hhco = hhbun + 15 + 5
                                hhbun = hhbun + 15 + 2

                                hhbo = 6
                                hhbun2 = 2
                                kkxx1 = hhbun
                                kkxx2 = do1.Length - do1.IndexOf("√")
                            ElseIf do1.Substring(hh, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, hhbun + hhitigaku, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, hhbun + hhitigaku, yy - 4)
                                hhbun = hhbun + 14
                            ElseIf do1.Substring(hh, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, hhbun + hhitigaku + 4, yy - 12)
                                hhbun = hhbun + 10
                            ElseIf do1.Substring(hh, 1) >= "a" And do1.Substring(hh, 1) <= "z" Then
                                g3.DrawString(do1.Substring(hh, 1), fonttype3, Brushes.Black, hhbun + hhitigaku, (yy - 12) - 5 + 2)
                                hhbun = hhbun + 14
                            Else
                                g3.DrawString(do1.Substring(hh, 1), fonttype1, Brushes.Black, hhbun + hhitigaku, yy - 12)
                                hhbun = hhbun + 14
                            End If
                            If hhbo = 6 Then
                                If do1.Substring(hh, 1) = "+" Or do1.Substring(hh, 1) = "-" Then
                                    hhcho2 = hhbun + 5 - 14
                                End If
                            End If
                        Next

                        If do1.IndexOf("√") >= 0 Then
                            g3.DrawLine(pen1b, kkxx1 + hhitigaku, yy - 11, kkxx1 + hhitigaku + 15 * kkxx2 - 7, yy - 11)
                        End If

                        For hh = 0 To do2.Length - 1
                            If do2.Substring(hh, 1) >= "a" And do2.Substring(hh, 1) <= "z" Then
                                g3.DrawString(do2.Substring(hh, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * hh, 23 + (yy - 12) - 5 + 2)
                            Else
                                g3.DrawString(do2.Substring(hh, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * hh, 23 + (yy - 12))
                            End If
                        Next

                        ' Same bar and advance as in gyou2: 13 px per denominator character plus
                        ' 5, with x moving hh40 + 12.
                        hh40 = do2.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + hh40 + 13, 25 + yy - 12)
                        x = x + hh40 + 7 + 5
                        '分母追加
                        b = b + do2.ToString.Length + 1

                    Else '分子が長い場合
                        hhitigaku = (do1.ToString.Length - do2.ToString.Length) * 7
                        hhbun = xx + x + 5

                        hhbo = 0 '開始
                        hhco = 0 '開始
                        hhcho = 0 '開始
                        hhcho2 = 0
                        hhbun2 = 0

                        For hh = 0 To do1.Length - 1
                            If do1.Substring(hh, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, hhbun, yy - 12)
                                hhco = hhbun + 15 + 5
                                hhbun = hhbun + 15 + 2

                                hhbo = 6
                                hhbun2 = 2
                            ElseIf do1.Substring(hh, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, hhbun, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, hhbun, yy - 4)
                                hhbun = hhbun + 14
                            ElseIf do1.Substring(hh, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, hhbun + 4, yy - 12)
                                hhbun = hhbun + 10
                            ElseIf do1.Substring(hh, 1) >= "a" And do1.Substring(hh, 1) <= "z" Then
                                g3.DrawString(do1.Substring(hh, 1), fonttype3, Brushes.Black, hhbun, (yy - 12) - 5 + 2)
                                hhbun = hhbun + 14
                            Else
                                g3.DrawString(do1.Substring(hh, 1), fonttype1, Brushes.Black, hhbun, yy - 12)
                                hhbun = hhbun + 14
                            End If
                            If hhbo = 6 Then
                                If do1.Substring(hh, 1) = "+" Or do1.Substring(hh, 1) = "-" Then
                                    hhcho2 = hhbun + 5 - 14
                                End If
                            End If
                        Next

                        If hhbo = 6 Then
                            hhcho = hhbun + 5
                            If hhcho > hhcho2 And hhcho2 > 0 Then
                                g3.DrawLine(pen1b, hhco, yy - 11, hhcho2, yy - 11)
                            Else
                                g3.DrawLine(pen1b, hhco, yy - 11, hhcho, yy - 11)
                            End If
                        End If

                        For hh = 0 To do2.Length - 1
                            If do2.Substring(hh, 1) >= "a" And do2.Substring(hh, 1) <= "z" Then
                                g3.DrawString(do2.Substring(hh, 1), fonttype3, Brushes.Black, xx + x + 5 + hhitigaku + hhbun2 + 15 * hh, 23 + (yy - 12) - 5 + 2)
                            Else
                                g3.DrawString(do2.Substring(hh, 1), fonttype1, Brushes.Black, xx + x + 5 + hhitigaku + hhbun2 + 15 * hh, 23 + (yy - 12))
                            End If
                        Next

                        hh40 = do1.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + hh40 + 7 + hhbo, 25 + yy - 12)

                        x = x + hh40 + 7 + 5 + (hhbo - 5)
                        b = b + do1.ToString.Length + 1
                    End If
                End If
            Else
                '通常の文字
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 14
                    b = b + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If
                    b = b + 2
                End If
            End If
            ' Same wrap rule as gyou2: 2 × su units or 27 × su pixels, whichever is reached first.
            If b >= su * 2 Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    st = st & " " 'バグ防止のため
                    st = st.Remove(0, 1)
                End If
                ggg = x
                b = 0
                yy = yy + gg
                x = 0
            End If
            st = st.Remove(0, 1)
        Next z1
        g5.Dispose()
        img5.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the whole sheet once, when the form loads, from the state of Form31 at that moment;
    ''' later changes on Form31 do not show until Load runs again.
    ''' </summary>
    Private Sub Form37_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim m1, m2, cnt As Integer
        Dim siten(4) As Integer
        ' RadioButton1 chooses the bold font set for every piece of text on the sheet, including
        ' titles.
        If Form31.RadioButton1.Checked = True Then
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

        Dim sst0, sst1, sst2, sst3, bun, co1, co2, co3 As String
        Dim x, y, z, y0 As Integer
        Dim co As Integer
        Dim hhitigaku As Integer

        ' Entries 0 to 100 are copied, so only those indices hold data in this form.
        For hh As Integer = 0 To 100
            mondai(hh) = Form31.mondai(hh)
            moniti(hh) = Form31.moniti(hh)
            monstkota(hh) = Form31.monstkota(hh)
            monkotas(hh) = Form31.monkotas(hh)
        Next
        ' The four text boxes give the indices of the questions placed as problems (1) to (4). The
        ' text converts implicitly to Integer, so non-numeric text throws InvalidCastException.
        siten(1) = Form31.TextBox3.Text
        siten(2) = Form31.TextBox4.Text
        siten(3) = Form31.TextBox5.Text
        siten(4) = Form31.TextBox6.Text

        ' Layout 2 is drawn exactly like layout 1.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If

        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height) '白紙化する

        ' With RadioButton40 checked the title is 小テスト plus TextBox1 at x 190; otherwise it is
        ' TextBox2 alone at x 100.
        If Form31.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form31.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form31.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds the class, number and name line inside a 550×60 box at the top right.
        If Form31.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' m1 = 1040 moves everything onto the answer half, and m2 = 70 indents the "=" answer
        ' lines under their problem.
        m1 = 1040
        m2 = 70

        ' The answer half repeats the title with 解答 appended, and the same optional name box, 1040
        ' px lower.
        If Form31.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form31.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + m1)
        Else
            g.DrawString(Form31.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + m1)
        End If
        If Form31.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + m1)
            g.DrawRectangle(pen1b, 740, 30 + m1, 550, 60)
        End If

        ' Layout 1 question half: the instruction mondai(0) wraps at su = 20 and the problems at
        ' su = 30.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20) 'タイトル問題指示
            For cnt = 1 To 4
                ' Even problems go in the right column at x 650 and odd ones at x 0. The y
                ' formulas place them in pairs: (1) and (2) both at y 180, (3) and (4) both at y
                ' 560.
                If cnt Mod 2 = 0 Then
                    ' StrConv with Wide turns the number into full-width form, so the labels read
                    ' (１) to (４), and gyou2 counts each such digit as a wide character.
                    gyou2(650, 190 * cnt - 200, "(" & StrConv(cnt.ToString, VbStrConv.Wide) & ")  " & mondai(siten(cnt)), 30)
                Else
                    gyou2(0, 190 * cnt + 190 - 200, "(" & StrConv(cnt.ToString, VbStrConv.Wide) & ")  " & mondai(siten(cnt)), 30) '左用
                End If
            Next
        End If

        ' Layout 1 answer half: each problem is redrawn at su = 35, followed by up to three answer
        ' lines from monstkota at indices i, i + 10 and i + 20. Each line is prefixed with "=" and
        ' placed 50, 100 and 150 px below the problem.
        If moniti(1) = 1 Then
            gyou2(0, 90 + m1, mondai(0), 20) 'タイトル問題指示
            For cnt = 1 To 4
                If cnt Mod 2 = 0 Then
                    gyou2(650, 190 * cnt + m1 - 200, "(" & StrConv(cnt.ToString, VbStrConv.Wide) & ")  " & mondai(siten(cnt)), 35)
                    ' Comparing with "" in Visual Basic also treats Nothing as empty, so unset
                    ' answer slots are skipped as well.
                    If monstkota(siten(cnt)) <> "" Then
                        gyou2(m2 + 650, 190 * cnt + m1 - 200 + 50, "=" & monstkota(siten(cnt)), 35)
                    End If
                    If monstkota(siten(cnt) + 10) <> "" Then
                        gyou2(m2 + 650, 190 * cnt + m1 + 50 - 200 + 50, "=" & monstkota(siten(cnt) + 10), 35)
                    End If
                    If monstkota(siten(cnt) + 20) <> "" Then
                        gyou2(m2 + 650, 190 * cnt + m1 + 100 - 200 + 50, "=" & monstkota(siten(cnt) + 20), 35)
                    End If
                Else
                    gyou2(0, 190 * cnt + 190 + m1 - 200, "(" & StrConv(cnt.ToString, VbStrConv.Wide) & ")  " & mondai(siten(cnt)), 35) '左用
                    If monstkota(siten(cnt)) <> "" Then
                        gyou2(m2, 190 * cnt + 190 + m1 - 200 + 50, "=" & monstkota(siten(cnt)), 35) '左用
                    End If
                    If monstkota(siten(cnt) + 10) <> "" Then
                        gyou2(m2, 190 * cnt + 190 + m1 + 50 - 200 + 50, "=" & monstkota(siten(cnt) + 10), 35)
                    End If
                    If monstkota(siten(cnt) + 20) <> "" Then
                        gyou2(m2, 190 * cnt + 190 + m1 + 100 - 200 + 50, "=" & monstkota(siten(cnt) + 20), 35)
                    End If
                End If
            Next
        End If

        ' Resets the offsets so layout 4 draws its question half first.
        m1 = 0
        m2 = 0
        Dim kansu As Integer
        ' moniti(10) = 3 lengthens each layout-4 rule from 180 to 210 px.
        If moniti(10) = 3 Then
            kansu = 30
        Else
            kansu = 0
        End If

        ' Layout 4: each chosen entry is three parts separated by backslashes, split into sst0,
        ' sst1 and sst2; "a\b\c" gives "a", "b" and "c". An entry with fewer than two backslashes
        ' makes IndexOf return −1 and Substring throw.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20) '左用
            For hh1 As Integer = 1 To 4


                '分数計算
                sst0 = ""
                sst1 = ""
                sst2 = ""

                sst3 = mondai(siten(hh1))
                hhitigaku = sst3.IndexOf("\") '分子
                sst0 = sst3.Substring(0, hhitigaku)
                sst3 = sst3.Substring(hhitigaku + 1)
                hhitigaku = sst3.IndexOf("\") '分母
                sst1 = sst3.Substring(0, hhitigaku)
                sst2 = sst3.Substring(hhitigaku + 1)

                ' Relative to the problem's column x and row y: the label goes at (x, y), sst1 at
                ' (x + 100, y + 30), sst0 at (x + 140, y) and sst2 at (x + 140, y + 30). A
                ' horizontal rule is drawn at y + 72, starting at x + 100 and running 180 px plus
                ' kansu.
                If hh1 Mod 2 = 0 Then
                    gyou2(650 + m2, 190 * hh1 + m1 - 200, "(" & StrConv(hh1.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(650 + m2 + 100, 190 * hh1 + m1 - 200 + 30, sst1, 15) '分母
                    gyou2(650 + m2 + 100 + 40, 190 * hh1 + m1 - 200, sst0, 15)
                    gyou2(650 + m2 + 100 + 40, 190 * hh1 + m1 - 200 + 30, sst2, 15) '分子
                    g.DrawLine(pen1b, 650 + m2 + 100, 190 * hh1 + m1 - 200 + 72, 650 + m2 + 100 + 180 + kansu, 190 * hh1 + m1 - 200 + 72)
                Else
                    gyou2(0 + m2, 190 * hh1 + 190 + m1 - 200, "(" & StrConv(hh1.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(100 + m2, 190 * hh1 + 190 - 200 + m1 + 30, sst1, 15) '分母
                    gyou2(100 + m2 + 40, 190 * hh1 + 190 - 200 + m1, sst0, 15)
                    gyou2(100 + m2 + 40, 190 * hh1 + 190 - 200 + m1 + 30, sst2, 15) '分子
                    g.DrawLine(pen1b, 100 + m2, 190 * hh1 + m1 + 190 - 200 + 72, 100 + m2 + 180 + kansu, 190 * hh1 + m1 + 190 - 200 + 72)
                End If

            Next
        End If

        ' Answer half of layout 4: same placement 1040 px lower, with the answer from monkotas
        ' added at y + 60 under the parts.
        m1 = 1040
        m2 = 0

        If moniti(1) = 4 Then
            gyou2(0, 90 + m1, mondai(0), 20) '左用
            For hh1 As Integer = 1 To 4


                '分数計算
                sst0 = ""
                sst1 = ""
                sst2 = ""

                sst3 = mondai(siten(hh1))
                hhitigaku = sst3.IndexOf("\") '分子
                sst0 = sst3.Substring(0, hhitigaku)
                sst3 = sst3.Substring(hhitigaku + 1)
                hhitigaku = sst3.IndexOf("\") '分母
                sst1 = sst3.Substring(0, hhitigaku)
                sst2 = sst3.Substring(hhitigaku + 1)

                If hh1 Mod 2 = 0 Then
                    gyou2(650 + m2, 190 * hh1 + m1 - 200, "(" & StrConv(hh1.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(650 + m2 + 100, 190 * hh1 + m1 - 200 + 30, sst1, 15) '分母
                    gyou2(650 + m2 + 100 + 40, 190 * hh1 + m1 - 200, sst0, 15)
                    gyou2(650 + m2 + 100 + 40, 190 * hh1 + m1 - 200 + 30, sst2, 15) '分子
                    g.DrawLine(pen1b, 650 + m2 + 100, 190 * hh1 + m1 - 200 + 72, 650 + m2 + 100 + 180 + kansu, 190 * hh1 + m1 - 200 + 72)
                    gyou2(650 + m2 + 100 + 40, 190 * hh1 + m1 - 200 + 60, monkotas(siten(hh1)), 15)
                Else
                    gyou2(0 + m2, 190 * hh1 + 190 + m1 - 200, "(" & StrConv(hh1.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(100 + m2, 190 * hh1 + 190 - 200 + m1 + 30, sst1, 15) '分母
                    gyou2(100 + m2 + 40, 190 * hh1 + 190 - 200 + m1, sst0, 15)
                    gyou2(100 + m2 + 40, 190 * hh1 + 190 - 200 + m1 + 30, sst2, 15) '分子
                    g.DrawLine(pen1b, 100 + m2, 190 * hh1 + m1 + 190 - 200 + 72, 100 + m2 + 180 + kansu, 190 * hh1 + m1 + 190 - 200 + 72)
                    gyou2(100 + m2 + 40, 190 * hh1 + m1 + 190 - 200 + 60, monkotas(siten(hh1)), 15)
                End If

            Next
        End If

        ' The picture box holds the img object itself, which pd_PrintPage scales and the click
        ' handler copies.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks before copying; on Yes the image goes to the clipboard and a confirmation message
    ''' follows.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' ダイアログボックスを表示
        Dim dlgResult As DialogResult = System.Windows.Forms.MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
        ' ボタン押下後の処理
        If dlgResult = Windows.Forms.DialogResult.Yes Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True) ' クリップボードにコピーする
                End If
            End With
            System.Windows.Forms.MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
