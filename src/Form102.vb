' Builds a worksheet image and lets the user print it or copy it. Form102_Load copies problem and
' answer strings from Form101 and lays out items 1 to 81 in three columns on the bitmap img, then
' shows that bitmap in PictureBox1. Button1 prints PictureBox1's image scaled to the page, and a
' click on the picture copies it to the clipboard. The text uses inline marker characters for
' superscripts, roots, fractions, italic runs and stretched brackets. gyou2 renders this markup
' onto img, gyou23 renders it onto the smaller img3, and GyouItiEnd walks it without drawing to
' measure width. Load must set fonttype1 to fonttype3 before any of these run.
Imports System.Drawing.Printing

Public Class Form102
    Dim memoryImage As Bitmap
    ''' <summary>
    ''' A public 1310 by 1940 bitmap with its Graphics. Both are created with the form and are not
    ''' drawn on by the methods here.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The sheet bitmap. gyou2 and gkakko draw on it through g, and Form102_Load hands it to
    ''' PictureBox1. Its 1300 px width holds three columns that start at x 0, 435 and 870.
    ''' </summary>
    Dim img As New Bitmap(1300, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' gyou23 and kakko draw on this 300 by 600 bitmap through g3. Those methods declare a local
    ''' img3 that hides this field, but they always draw onto the field through g3.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' All fonts are built once for the form's lifetime. Form102_Load copies one regular set or one
    ''' bold set of them into fonttype1 to fonttype4. Some markup branches use fixed fonts such as
    ''' fnti, fnt, fntt and fntcc directly, so those stay the same in bold mode.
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
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Italic Or FontStyle.Bold)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b is the pen used here for fraction bars, root overlines, the arc above a ¢ run and the
    ''' bar in items 5 and 8.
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
    ''' Each array has 121 slots (indices 0 to 120), but Form102_Load fills only indices 0 to 81
    ''' from Form101. The other slots keep their default values.
    ''' </summary>
    Public moniti As Integer() = New Integer(120) {}
    Public monkotas As String() = New String(120) {}
    ''' <summary>
    ''' mondai holds the problem text and monkotas the answer text for each item number. Load draws
    ''' indices 1 to 81 of both, joined by "=".
    ''' </summary>
    Public mondai As String() = New String(120) {}
    Public monstkota0 As String() = New String(120) {}
    Public monstkota1 As String() = New String(120) {}
    Public monstkota2 As String() = New String(120) {}
    ''' <summary>
    ''' These fields stay Nothing until Form102_Load assigns them. gyou2, gyou23 and GyouItiEnd use
    ''' fonttype1 for ordinary glyphs, fonttype2 for small raised digits and fonttype3 for italic
    ''' letters, so those methods must not run before Load.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Counts the bytes of a string in Shift_JIS. The renderers compare this count with the
    ''' character count to tell narrow characters from wide ones. For example, "a" gives 1 byte for
    ''' 1 character, so it gets a narrow advance, while a full-width character gives 2 bytes and
    ''' gets the wide advance.
    ''' </summary>
    Public Shared Function LenB(stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    Public Shared Function sRight(stTarget As String, iLength As Integer) As String
        ' Returns the last iLength characters. When iLength is larger than the string, the whole
        ' string comes back unchanged, so sRight("abc", 5) gives "abc".
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    Public Shared Function sLeft(stTarget As String, iLength As Integer) As String
        ' Returns the first iLength characters, or the whole string when iLength exceeds its
        ' length. For example, sLeft("abcd", 2) gives "ab" and sLeft("ab", 9) gives "ab".
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Print flow: a PrintDocument wired to pd_PrintPage is shared by both dialogs. The printer
    ''' dialog comes first and the page setup dialog second. Cancelling either one returns without
    ''' printing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument()
        ' pd_PrintPage is attached before any dialog opens, so the single Print call at the end
        ' renders through it.
        AddHandler pd.PrintPage, New PrintPageEventHandler(AddressOf pd_PrintPage)

        'プリントダイアログの作成
        Dim dlg As New PrintDialog()
        'PrintDocumentオブジェクトを設定する
        dlg.Document = pd

        'ページ設定ダイアログを作成する
        Dim dlgPageSetup As New PageSetupDialog()
        '印刷するドキュメントを指定する
        dlgPageSetup.Document = pd
        'デフォルトのマージンを150にしておく
        dlgPageSetup.PageSettings.Margins.Top = 150
        dlgPageSetup.PageSettings.Margins.Bottom = 150
        dlgPageSetup.PageSettings.Margins.Right = 150
        dlgPageSetup.PageSettings.Margins.Left = 150

        '印刷がキャンセルされたときは中止する
        If dlg.ShowDialog() <> DialogResult.OK Then
            Return
        End If

        ' The page setup dialog opens with the 150 margins set above. Those are PageSettings
        ' units, hundredths of an inch, so 1.5 inches per side unless the user changes them. If
        ' this dialog is cancelled, nothing prints even though the printer was already chosen.
        If dlgPageSetup.ShowDialog() = DialogResult.OK Then
            '印刷する
            pd.Print()
        End If
    End Sub
    ''' <summary>
    ''' Draws the whole sheet scaled to fit the margin rectangle. The picture's aspect ratio is
    ''' kept.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As PrintPageEventArgs)
        'ページの余白を省いた領域を取得する
        Dim marginRect As Rectangle = e.MarginBounds
        ' The image printed is the sheet that Form102_Load put into PictureBox1, 1300 by 1940 px.
        Dim pimg As Image = PictureBox1.Image
        ' The smaller of the two ratios makes the whole sheet fit, and VB "/" yields a Double, so
        ' neither ratio is truncated. Example: a 550 by 800 margin area gives 550/1300 = 0.423 and
        ' 800/1940 = 0.412. The scale is 0.412, and the image becomes 536 by 800, anchored at the
        ' margin's top-left corner.
        Dim scale As Double = Math.Min(marginRect.Width / pimg.Width, marginRect.Height / pimg.Height)
        marginRect = New Rectangle(marginRect.X, marginRect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        '余白を省いた領域に表示する
        e.Graphics.DrawImage(PictureBox1.Image, marginRect)

        ' The whole sheet fits on one page, so printing stops after this page.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Renders "{" in fntc into a 30 by 60 scratch bitmap filled white, then stretches it onto g3
    ''' at 30 px wide and bai px tall, shifted 10 px left and 13 px up from (xx, yy). Example: bai
    ''' 120 doubles the brace's height. The white background is drawn too, so it covers whatever
    ''' lies under that rectangle.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img3 As New Bitmap(30, 60)
        Dim g8 As Graphics = Graphics.FromImage(img3)
        g8.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g8.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The destination is g3, which draws onto the img3 field and not onto the local scratch
        ' bitmap of the same name.
        g3.DrawImage(img3, xx - 10, yy - 13, 30, bai)
        g8.Dispose()
        img3.Dispose()
    End Sub
    ''' <summary>
    ''' Same stretched "{" as kakko, but drawn onto the sheet through g.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img3 As New Bitmap(30, 60)
        Dim g8 As Graphics = Graphics.FromImage(img3)
        g8.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g8.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img3, xx - 10, yy - 13, 30, bai)
        g8.Dispose()
        img3.Dispose()
    End Sub
    ''' <summary>
    ''' Lays out markup text st on the sheet starting at (xx, yy + 12). x is the pen offset in px,
    ''' and y counts width units: 1 for a narrow glyph, 2 for a wide one. Each loop pass handles the
    ''' leading character of st and then removes it. Span markers ($, &amp;, @, ¢, #) consume their
    ''' contents in one pass. A marker without its closing twin makes IndexOf return -1, and
    ''' Strings.Left then throws.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        'xx,yy 、書き込み場所
        'su 一行の文字数
        'st 書きコメント
        Dim img3 As New Bitmap(50, 100)
        ' Scratch bitmap for the stretched brackets (Í, Ì, Ú, Ù). Each one is drawn here at 50 by
        ' 100 and copied to the sheet at double height.
        Dim g8 As Graphics = Graphics.FromImage(img3)
        ' ten shifts denominator glyphs 4 px lower (yy - 8 instead of yy - 12). Þ sets it and Ý
        ' clears it. ß and á inside a denominator also set it, and it then stays set for later
        ' fractions in the same call.
        Dim ten As Boolean
        ten = False
        ' Vertical step for a wrapped line. Form102_Load spaces items 50 px apart, so a wrap stays
        ' inside that row gap.
        Dim lineY As Integer = 40   '行間
        yy = 12 + yy
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim st2 As String, st3 As String
        Dim va1 As Integer, va2 As Integer, vax As Integer, ieq As Integer
        Dim ii As Integer, ik As Integer, iw As Integer, iki As Integer
        Dim iwa As Integer, iwa2 As Integer, ip As Integer, ib As Integer
        Dim sd As String, se As String, st4 As String, st5 As String, st6 As String
        Dim vaw As Integer, kh As Integer
        Dim nasu As Boolean = False
        ' The pass count is fixed at the original length. Span branches pad st with at least as
        ' many spaces as they remove, so st never runs out before the count does. The extra passes
        ' draw those padding spaces and advance x.
        va2 = st.Length
        For ii = 1 To va2
            ' Þ and Ý only toggle ten. They draw nothing and do not advance, although the pass
            ' still counts.
            If Strings.Left(st, 1) = "Þ" Then
                ten = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                ten = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, ii) < "{" Then
                ' Lowercase letters are italic (fonttype3) and raised 4 px. m and w get 22 px
                ' because they are wider; every other letter gets 15 px and one unit.
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                ' +_で英語の場合,随意にこの処理を入れると，0+7-3のところ0と+が干渉する
                y = y + 1 ' 通常は移動
            Else
                If Strings.Left(st, 1) = "$" Then
                    ' Example for "$AB$c": st becomes "AB$c   ", the closing "$" is at 2, and sd
                    ' is "AB". After the Remove, st starts at that "$" followed by padding. The
                    ' Remove at the end of the pass then drops the "$", so the next pass sees "c".
                    st = st.Remove(0, 1) + "   "
                    ieq = st.IndexOf("$")
                    sd = Strings.Left(st, ieq)
                    se = ""
                    For ik = 1 To sd.Length + 2
                        se = se + " "
                    Next
                    st = st.Remove(0, ieq) + se
                    ' The run inside $...$ is drawn as one string in the fixed italic font fnti.
                    ' It advances 32 px and one unit per character, so "AB" takes 64 px.
                    g.DrawString(sd, fnti, Brushes.Black, xx + x + 3, yy)
                    x = x + sd.Length * 32
                    y = y + sd.Length
                ElseIf Strings.Left(st, 1) = "Ò" Then     ' 平方記号
                    ' A small "2" raised 12 px above the line, advancing 12 px.
                    g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then     ' 立方記号
                    g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "~" Then
                    ' Unlike Ò and Ó, the "3" for ~ and the "4" for ¡ sit at the text baseline
                    ' without being raised.
                    g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "¡" Then
                    g.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Í" Then
                    ' The scratch bitmap is cleared to white first, so each bracket starts from a
                    ' blank tile. The copy onto the sheet is opaque, and it covers a 50 by 200 px
                    ' area starting 12 px above the text line.
                    g8.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g8.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                    ' The 50 by 100 tile is drawn into a 50 by 200 destination, so the bracket is
                    ' stretched to twice its height and keeps its width. It advances 11 px,
                    ' against 12 for Ì and Ù.
                    g.DrawImage(img3, xx + x + 5, yy - 12, 50, 200)
                    x = x + 11
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Ì" Then
                    g8.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g8.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                    g.DrawImage(img3, xx + x + 3, yy - 12, 50, 200)
                    x = x + 14 - 5 + 3
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Ú" Then
                    g8.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g8.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                    g.DrawImage(img3, xx + x + 5, yy - 12, 50, 200)
                    x = x + 11
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Ù" Then
                    g8.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g8.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                    g.DrawImage(img3, xx + x + 3, yy - 12, 50, 200)
                    x = x + 14 - 5 + 3
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "&" Then     ' 平方根処理
                    ' Root span &...&: the contents are cut out the same way as for $, then drawn
                    ' glyph by glyph with their own advances, and an overline is added over them.
                    st = st.Remove(0, 1) + "   "
                    ieq = st.IndexOf("&")
                    sd = Strings.Left(st, ieq)
                    se = ""
                    For ik = 1 To sd.Length + 2
                        se = se + " "
                    Next
                    st = st.Remove(0, ieq) + se
                    ' The root sign uses the fixed font fnt and takes 19 px and one unit before
                    ' the first inner glyph.
                    g.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                    x = x + 19
                    y = y + 1
                    st2 = sd
                    ' Inner glyphs: lowercase letters advance 18 px in fonttype3, "^" draws a
                    ' small "2" in fntt and advances 10, digits and the signs from ' to 9 advance
                    ' 15, and anything else advances 23.
                    For iw = 1 To sd.Length
                        If Strings.Left(st2, 1) >= "a" And Strings.Left(st2, ii) < "{" Then
                            g.DrawString(Strings.Left(st2, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 3)
                            If Strings.Left(st2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                x = x + 18
                            Else
                                x = x + 18
                            End If
                            y = y + 1 ' 通常は移動
                        ElseIf Strings.Left(st2, 1) = "^" Then    ' 平方記号
                            g.DrawString("2", fntt, Brushes.Black, xx + x, yy)
                            x = x + 10
                            y = y + 1
                        ElseIf Strings.Left(st2, 1) >= "'" And Strings.Left(st2, 1) < ":" Then
                            g.DrawString(Strings.Left(st2, 1), fonttype1, Brushes.Black, xx + x, yy - 6 + 7)
                            x = x + 15
                            y = y + 1
                        Else
                            g.DrawString(Strings.Left(st2, 1), fonttype1, Brushes.Black, xx + x, yy - 6 + 7)
                            x = x + 23
                            y = y + 1
                        End If
                        st2 = st2.Remove(0, 1)
                    Next
                    ' The overline is placed from the end position, not the start. Example "&12&":
                    ' the digits start 19 px past the root's x and end 30 px further on, at X. The
                    ' line runs from X - 32 + 10 to X + 5, at yy + 1.
                    g.DrawLine(pen1b, xx + x - sd.Length * 16 + 10, yy + 1, xx + x + 5, yy + 1)
                ElseIf Strings.Left(st, 1) = "@" Then     ' 累乗記号
                    ' The @...@ run is drawn as one string in fonttype1 and advances 16 px and one
                    ' unit per character.
                    st = st.Remove(0, 1) + "   "
                    ieq = st.IndexOf("@")
                    sd = Strings.Left(st, ieq)
                    se = ""
                    For ik = 1 To sd.Length + 2
                        se = se + " "
                    Next
                    st = st.Remove(0, ieq) + se
                    g.DrawString(sd, fonttype1, Brushes.Black, xx + x + 3, yy)
                    x = x + sd.Length * 16
                    y = y + sd.Length
                ElseIf Strings.Left(st, 1) = "¢" Then     ' 累乗記号
                    ' The ¢...¢ run is drawn like @ with an arc above it. The ellipse box starts 8
                    ' px in and 2 px above yy, and the arc from 185 degrees sweeping 170 degrees
                    ' is its upper half.
                    st = st.Remove(0, 1) + "   "
                    ieq = st.IndexOf("¢")
                    sd = Strings.Left(st, ieq)
                    se = ""
                    For ik = 1 To sd.Length + 2
                        se = se + " "
                    Next
                    st = st.Remove(0, ieq) + se
                    g.DrawString(sd, fonttype1, Brushes.Black, xx + x + 3, yy)
                    ' A two-character run gets a 24 px wide arc. Any other length gets 36 px,
                    ' whatever the run's real width.
                    If sd.Length = 2 Then
                        g.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                    Else
                        g.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                    End If
                    x = x + sd.Length * 16
                    y = y + sd.Length
                ElseIf Strings.Left(st, 1) = "Æ" Then
                    ' The ± sign is built from "+" and "-" stacked 10 px apart, taking 17 px.
                    g.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                    g.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                    x = x + 17
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "^" Then    ' 平方記号
                    ' "^" outside a fraction draws a small "2" at the text's y, without the 12 px
                    ' raise that Ò gets.
                    g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Ò" Then     ' 平方記号 
                    g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then     ' 立方記号 
                    g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "#" Then
                    ' Fraction #num/den#. Example "#3/4#x": sd becomes "3" and se becomes "4". st
                    ' is left starting at the closing "#", which the Remove at the end of the pass
                    ' drops, and the padding appended here keeps the pass count covered.
                    st = st.Remove(0, 1) + "  "
                    ieq = st.IndexOf("/")
                    sd = Strings.Left(st, ieq)
                    st = st.Remove(0, ieq + 1) + "                   　  "
                    ieq = st.IndexOf("#")
                    se = Strings.Left(st, ieq)
                    st = st.Remove(0, ieq) + "                    　 "
                    ' The numerator is drawn 12 px above yy and the denominator 11 px below it (23
                    ' + yy - 12). The bar sits at yy + 13.
                    x = x + 2
                    ' A numerator of "0" is drawn as a plain 0 with no bar, taking 15 px and one
                    ' unit.
                    If sd = "0" Then
                        g.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                        x = x + 15
                        y = y + 1
                    ElseIf se = "1" Then
                        ' A denominator of "1" prints the numerator inline with no bar. For
                        ' example, "#5/1#" renders as "5".
                        g.DrawString(sd, fonttype1, Brushes.Black, xx + x, yy)
                        x = x + sd.Length * 15
                        y = y + sd.ToString.Length
                    ElseIf sd.ToString.Length < se.ToString.Length Then
                        ' When the numerator is shorter, it moves right by 7 px per missing
                        ' character, about half of a 14 px glyph, to sit centered. Example sd "1",
                        ' se "12": iki = 7.
                        iki = (se.ToString.Length - sd.ToString.Length) * 7
                        iwa = xx + x + 5
                        va2 = 0
                        vaw = 0
                        va1 = 0
                        kh = 0
                        iwa2 = 0
                        ' Walks the numerator with its own advances: a root sign 17 px, ± and
                        ' ordinary glyphs 14 px, and "^" 10 px. Lowercase letters switch to
                        ' fonttype3 and move 3 px higher.
                        For ip = 0 To sd.Length - 1
                            If sd.Substring(ip, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, iwa + iki, yy - 12)
                                vaw = iwa + 15 + 5
                                iwa = iwa + 15 + 2
                                va2 = 6
                                kh = 2
                                ib = iwa
                                ' A √ in the numerator records where its overline starts (ib) and
                                ' how many characters follow it (va1). va2 = 6 marks the root for
                                ' the checks below.
                                va1 = sd.Length - sd.IndexOf("√")
                            ElseIf sd.Substring(ip, 1) = "Æ" Then        ' 積分記号、たすまいなす
                                g.DrawString("+", fonttype1, Brushes.Black, iwa + iki, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, iwa + iki, yy - 4)
                                iwa = iwa + 14
                            ElseIf sd.Substring(ip, 1) = "^" Then       ' 平方記号
                                g.DrawString("2", fonttype2, Brushes.Black, iwa + iki + 4, yy - 12)
                                iwa = iwa + 10
                            Else
                                If sd.Substring(ip, 1) >= "a" And sd.Substring(ip, 1) <= "z" Then
                                    g.DrawString(sd.Substring(ip, 1), fonttype3, Brushes.Black, iwa + iki, yy - 12 - 5 + 2)
                                Else
                                    g.DrawString(sd.Substring(ip, 1), fonttype1, Brushes.Black, iwa + iki, yy - 12)
                                End If
                                iwa = iwa + 14
                            End If
                            ' After a root, a "+" or "-" records iwa2 so that the overline stops
                            ' before the sign. For example, in "√2+1" the line covers only the
                            ' "2".
                            If va2 = 6 Then
                                If sd.Substring(ip, 1) = "+" Or sd.Substring(ip, 1) = "-" Then
                                    iwa2 = iwa + 5 - 14
                                End If
                            End If
                        Next
                        If sd.IndexOf("√") >= 0 Then
                            ' The overline ends at iwa2 when a sign followed the root. Otherwise
                            ' its end is estimated at 15 px per character. Example: "√3" gives va1
                            ' = 2, so it ends 23 px past ib.
                            g.DrawLine(pen1b, ib + iki, yy - 11, If(iwa2 > 0, iwa2 + iki, ib + iki + 15 * va1 - 7), yy - 11)
                        End If

                        ' Denominator glyphs sit on a fixed 15 px grid from the bar's left end.
                        ' Lowercase letters use fonttype3 and sit 3 px higher.
                        For ip = 0 To se.Length - 1
                            If se.Substring(ip, 1) >= "a" And se.Substring(ip, 1) <= "z" Then
                                g.DrawString(se.Substring(ip, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * ip, 23 + yy - 12 - 5 + 2)
                            ElseIf se.Substring(ip, 1) = "^" Then       ' 平方記号
                                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + 15 * ip, 23 + yy - 12 + 2)
                            ElseIf se.Substring(ip, 1) = "ß" Then       '　根号記号
                                ' ß and á draw a root sign 4 px lower with an overline of 10 or 25
                                ' px. They set ten, so the rest of this denominator, and of later
                                ' ones in this call, also drops 4 px.
                                g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * ip, 23 + yy - 8)
                                ten = True
                                g.DrawLine(pen1b, xx + x + 15 + 15 * (ip + 1), 25 + yy - 9, xx + x + 15 + 15 * (ip + 1) + 10, 25 + yy - 9)
                            ElseIf se.Substring(ip, 1) = "á" Then       ' 合の集合根号1桁記号
                                g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * ip, 23 + yy - 8)
                                ten = True
                                g.DrawLine(pen1b, xx + x + 15 + 15 * (ip + 1), 25 + yy - 9, xx + x + 15 + 15 * (ip + 1) + 25, 25 + yy - 9)
                            Else
                                If ten = False Then
                                    g.DrawString(se.Substring(ip, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * ip, 23 + yy - 12)
                                Else
                                    g.DrawString(se.Substring(ip, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * ip, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' The bar length follows the denominator, 13 px per character plus 5.
                        ' Example se "12": ieq = 31, the bar spans x + 5 to x + 44, x advances 43,
                        ' and y advances 3 units.
                        ieq = se.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + ieq + 13, 25 + yy - 12)

                        x = x + ieq + 7 + 5
                        y = y + se.ToString.Length + 1
                    Else
                        ' The numerator is at least as long as the denominator here. The numerator
                        ' starts at the bar's left end, and the denominator moves right by iki,
                        ' plus kh = 2 when the numerator contains a root.
                        iki = (sd.ToString.Length - se.ToString.Length) * 7
                        iwa = xx + x + 5
                        va2 = 0
                        vaw = 0
                        va1 = 0
                        kh = 0
                        iwa2 = 0
                        ' Same numerator walk as the branch above, but iki is not applied because
                        ' the numerator is the wider part.
                        For ip = 0 To sd.Length - 1
                            If sd.Substring(ip, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, iwa, yy - 12)
                                vaw = iwa + 15 + 5
                                iwa = iwa + 15 + 2
                                va2 = 6
                                kh = 2
                            ElseIf sd.Substring(ip, 1) = "Æ" Then        ' 積分記号、たすまいなす
                                g.DrawString("+", fonttype1, Brushes.Black, iwa, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, iwa, yy - 4)
                                iwa = iwa + 14
                            ElseIf sd.Substring(ip, 1) = "^" Then       ' 平方記号
                                g.DrawString("2", fonttype2, Brushes.Black, iwa + 4, yy - 12)
                                iwa = iwa + 10
                            Else
                                If sd.Substring(ip, 1) >= "a" And sd.Substring(ip, 1) <= "z" Then
                                    g.DrawString(sd.Substring(ip, 1), fonttype3, Brushes.Black, iwa, yy - 12 - 5)
                                Else
                                    g.DrawString(sd.Substring(ip, 1), fonttype1, Brushes.Black, iwa, yy - 12)
                                End If
                                iwa = iwa + 14
                            End If
                            If va2 = 6 Then
                                If sd.Substring(ip, 1) = "+" Or sd.Substring(ip, 1) = "-" Then
                                    iwa2 = iwa + 5 - 14
                                End If
                            End If
                        Next
                        ' The overline runs from just past the root sign to 5 px past the
                        ' numerator's end. It stops at iwa2 instead when a sign after the root
                        ' left iwa2 short of that end.
                        If va2 = 6 Then
                            va1 = iwa + 5
                            If va1 > iwa2 And iwa2 > 0 Then
                                g.DrawLine(pen1b, vaw, yy - 11, iwa2, yy - 11)
                            Else
                                g.DrawLine(pen1b, vaw, yy - 11, va1, yy - 11)
                            End If
                        End If
                        For ip = 0 To se.Length - 1
                            If se.Substring(ip, 1) >= "a" And se.Substring(ip, 1) <= "z" Then
                                g.DrawString(se.Substring(ip, 1), fonttype3, Brushes.Black, xx + x + 5 + iki + kh + 15 * ip, 23 + yy - 12 - 5 + 2)
                            ElseIf se.Substring(ip, 1) = "^" Then       ' 平方記号
                                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + iki + kh + 15 * ip, 23 + yy - 12 + 2)
                            ElseIf se.Substring(ip, 1) = "ß" Then       '　根号記号
                                g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + iki + kh + 15 * ip, 23 + yy - 8)
                                ten = True
                                g.DrawLine(pen1b, xx + x + 15 + iki + kh + 15 * (ip + 1), 25 + yy - 9, xx + x + 15 + iki + kh + 15 * (ip + 1) + 10, 25 + yy - 9)
                            ElseIf se.Substring(ip, 1) = "á" Then       ' 合の集合根号1桁記号
                                g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + iki + kh + 15 * ip, 23 + yy - 8)
                                ten = True
                                g.DrawLine(pen1b, xx + x + 15 + iki + kh + 15 * (ip + 1), 25 + yy - 9, xx + x + 15 + iki + kh + 15 * (ip + 1) + 25, 25 + yy - 9)
                            Else
                                If ten = False Then
                                    g.DrawString(se.Substring(ip, 1), fonttype1, Brushes.Black, xx + x + 5 + iki + kh + 15 * ip, 23 + yy - 12)
                                Else
                                    g.DrawString(se.Substring(ip, 1), fonttype1, Brushes.Black, xx + x + 5 + iki + kh + 15 * ip, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' The bar is sized from the numerator: 14 px per character plus 5, and 6
                        ' px more when it holds a root. Example "#3/4#": ieq = 19, the bar spans x
                        ' + 5 to x + 26, and x advances 26.
                        ieq = sd.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + ieq + 7 + va2, 25 + yy - 12)

                        x = x + ieq + 7 + 5 + va2 - 5
                        y = y + sd.ToString.Length + 1
                    End If
                Else
                    ' Any other character is drawn in fonttype1 and advanced by its width class,
                    ' 14 px and one unit when LenB shows a single byte.
                    g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        x = x + 14
                        y = y + 1
                    ElseIf Strings.Left(st, 1) = "°" Then
                        ' The degree sign takes two Shift_JIS bytes, so it misses the narrow test
                        ' above. It gets a narrower 12 px while still counting 2 units.
                        x = x + 12
                        y = y + 2
                    Else
                        x = x + 28
                        y = y + 2
                    End If
                End If
            End If
            ' Wraps when y reaches su * 2 units or x passes 27 * su px. With su 30, that means
            ' after 58 narrow glyphs (812 px) or 29 wide ones (812 px). The next line starts again
            ' at column xx, 40 px lower.
            If y >= su * 2 Or x > 27 * su Then
                ' Trailing punctuation hangs: a comma or full stop that would open the next line
                ' is drawn at the end of this one instead. Appending a space and removing one
                ' character here means the Remove below takes out the punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                kh = x
                y = 0
                yy = yy + lineY
                x = 0
            End If
            ' Removes the character handled in this pass. In span branches this is the closing
            ' marker.
            st = st.Remove(0, 1)
        Next
        ' The scratch tile is released here. The sheet's Graphics g stays open for later calls.
        g8.Dispose()
        img3.Dispose()
    End Sub
    ''' <summary>
    ''' Same markup renderer as gyou2, but it draws onto img3 through g3. It has no Þ/Ý switch; its
    ''' root contents use the fixed fonts fntcc and fnt; and its denominators draw every non-letter
    ''' in fonttype1 without the ß/á root or the ten offset. The root overline in a short numerator
    ''' always uses the 15 px per character estimate.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        'xx,yy 書き込み場所
        'su 一行の文字数
        'st 書きコメント
        Dim img3 As New Bitmap(50, 100)
        ' Scratch tile for stretched brackets, as in gyou2. The result still goes to g3.
        Dim g8 As Graphics = Graphics.FromImage(img3)
        Dim lineY As Integer = 40   '行間
        yy = 12 + yy
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim st2 As String, st3 As String
        Dim va1 As Integer, va2 As Integer, vax As Integer, ieq As Integer
        Dim ii As Integer, ik As Integer, iw As Integer, iki As Integer
        Dim iwa As Integer, iwa2 As Integer, ip As Integer, ib As Integer
        Dim sd As String, se As String, st4 As String, st5 As String, st6 As String
        Dim vaw As Integer, kh As Integer
        Dim nasu As Boolean = False
        va2 = st.Length
        For ii = 1 To va2
            ' Only characters from a to z take the italic letter path here. Its advances of 22 px
            ' for m and w and 15 px otherwise match gyou2.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                ' +_で英語の場合,随意にこの処理を入れると，0+7-3のところ0と+が干渉する
                y = y + 1 ' 通常は移動
            Else
                If Strings.Left(st, 1) = "$" Then
                    st = st.Remove(0, 1) + "   "
                    ieq = st.IndexOf("$")
                    sd = Strings.Left(st, ieq)
                    se = ""
                    For ik = 1 To sd.Length + 2
                        se = se + " "
                    Next
                    st = st.Remove(0, ieq) + se
                    g3.DrawString(sd, fnti, Brushes.Black, xx + x + 3, yy)
                    x = x + sd.Length * 32
                    y = y + sd.Length
                ElseIf Strings.Left(st, 1) = "Ò" Then     ' 平方記号
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then     ' 立方記号
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "¡" Then
                    g3.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Í" Then
                    g8.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g8.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                    g3.DrawImage(img3, xx + x + 5, yy - 12, 50, 200)
                    x = x + 11
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Ì" Then
                    g8.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g8.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                    g3.DrawImage(img3, xx + x + 3, yy - 12, 50, 200)
                    x = x + 14 - 5 + 3
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Ú" Then
                    g8.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g8.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                    g3.DrawImage(img3, xx + x + 5, yy - 12, 50, 200)
                    x = x + 11
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Ù" Then
                    g8.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g8.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                    g3.DrawImage(img3, xx + x + 3, yy - 12, 50, 200)
                    x = x + 14 - 5 + 3
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "&" Then     ' 平方根処理
                    st = st.Remove(0, 1) + "   "
                    ieq = st.IndexOf("&")
                    sd = Strings.Left(st, ieq)
                    se = ""
                    For ik = 1 To sd.Length + 2
                        se = se + " "
                    Next
                    st = st.Remove(0, ieq) + se
                    g3.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                    x = x + 19
                    y = y + 1
                    st2 = sd
                    For iw = 1 To sd.Length
                        If Strings.Left(st2, 1) >= "a" And Strings.Left(st2, ii) < "{" Then
                            ' Inner root letters use the fixed italic fntcc and other glyphs use
                            ' fnt, so bold mode does not reach the inside of a root here.
                            g3.DrawString(Strings.Left(st2, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 3)
                            If Strings.Left(st2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                x = x + 18
                            Else
                                x = x + 18
                            End If
                            y = y + 1 ' 通常は移動
                        ElseIf Strings.Left(st2, 1) = "^" Then    ' 平方記号
                            g3.DrawString("2", fntt, Brushes.Black, xx + x, yy)
                            x = x + 10
                            y = y + 1
                        ElseIf Strings.Left(st2, 1) >= "'" And Strings.Left(st2, 1) < ":" Then
                            g3.DrawString(Strings.Left(st2, 1), fnt, Brushes.Black, xx + x, yy - 6 + 7)
                            x = x + 15
                            y = y + 1
                        Else
                            g3.DrawString(Strings.Left(st2, 1), fnt, Brushes.Black, xx + x, yy - 6 + 7)
                            x = x + 23
                            y = y + 1
                        End If
                        st2 = st2.Remove(0, 1)
                    Next
                    ' The same end-based overline as in gyou2: from the last x minus 16 px per
                    ' inner character plus 10, to x + 5.
                    g3.DrawLine(pen1b, xx + x - sd.Length * 16 + 10, yy + 1, xx + x + 5, yy + 1)
                ElseIf Strings.Left(st, 1) = "@" Then     ' 累乗記号
                    st = st.Remove(0, 1) + "   "
                    ieq = st.IndexOf("@")
                    sd = Strings.Left(st, ieq)
                    se = ""
                    For ik = 1 To sd.Length + 2
                        se = se + " "
                    Next
                    st = st.Remove(0, ieq) + se
                    g3.DrawString(sd, fonttype1, Brushes.Black, xx + x + 3, yy)
                    x = x + sd.Length * 16
                    y = y + sd.Length
                ElseIf Strings.Left(st, 1) = "¢" Then     ' 累乗記号
                    st = st.Remove(0, 1) + "   "
                    ieq = st.IndexOf("¢")
                    sd = Strings.Left(st, ieq)
                    se = ""
                    For ik = 1 To sd.Length + 2
                        se = se + " "
                    Next
                    st = st.Remove(0, ieq) + se
                    g3.DrawString(sd, fonttype1, Brushes.Black, xx + x + 3, yy)
                    If sd.Length = 2 Then
                        g3.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                    Else
                        g3.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                    End If
                    x = x + sd.Length * 16
                    y = y + sd.Length
                ElseIf Strings.Left(st, 1) = "Æ" Then
                    g3.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                    g3.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                    x = x + 17
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "^" Then    ' 平方記号
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Ò" Then     ' 平方記号 
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then     ' 立方記号 
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "#" Then
                    st = st.Remove(0, 1) + "  "
                    ieq = st.IndexOf("/")
                    sd = Strings.Left(st, ieq)
                    st = st.Remove(0, ieq + 1) + "                   　  "
                    ieq = st.IndexOf("#")
                    se = Strings.Left(st, ieq)
                    st = st.Remove(0, ieq) + "                    　 "
                    x = x + 2
                    If sd = "0" Then
                        g3.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                        x = x + 15
                        y = y + 1
                    ElseIf se = "1" Then
                        g3.DrawString(sd, fonttype1, Brushes.Black, xx + x, yy)
                        x = x + sd.Length * 15
                        y = y + sd.ToString.Length
                    ElseIf sd.ToString.Length < se.ToString.Length Then
                        iki = (se.ToString.Length - sd.ToString.Length) * 7
                        iwa = xx + x + 5
                        va2 = 0
                        vaw = 0
                        va1 = 0
                        kh = 0
                        iwa2 = 0
                        For ip = 0 To sd.Length - 1
                            If sd.Substring(ip, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, iwa + iki, yy - 12)
                                vaw = iwa + 15 + 5
                                iwa = iwa + 15 + 2
                                va2 = 6
                                kh = 2
                                ib = iwa
                                va1 = sd.Length - sd.IndexOf("√")
                            ElseIf sd.Substring(ip, 1) = "Æ" Then        ' 積分記号、たすまいなす
                                g3.DrawString("+", fonttype1, Brushes.Black, iwa + iki, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, iwa + iki, yy - 4)
                                iwa = iwa + 14
                            ElseIf sd.Substring(ip, 1) = "^" Then       ' 平方記号
                                g3.DrawString("2", fonttype2, Brushes.Black, iwa + iki + 4, yy - 12)
                                iwa = iwa + 10
                            Else
                                If sd.Substring(ip, 1) >= "a" And sd.Substring(ip, 1) <= "z" Then
                                    g3.DrawString(sd.Substring(ip, 1), fonttype3, Brushes.Black, iwa + iki, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(sd.Substring(ip, 1), fonttype1, Brushes.Black, iwa + iki, yy - 12)
                                End If
                                iwa = iwa + 14
                            End If
                            If va2 = 6 Then
                                If sd.Substring(ip, 1) = "+" Or sd.Substring(ip, 1) = "-" Then
                                    iwa2 = iwa + 5 - 14
                                End If
                            End If
                        Next
                        If sd.IndexOf("√") >= 0 Then
                            ' The overline length is always estimated from va1, even when a sign
                            ' after the root set iwa2.
                            g3.DrawLine(pen1b, ib + iki, yy - 11, ib + iki + 15 * va1 - 7, yy - 11)
                        End If

                        ' The denominator is on the 15 px grid without a ten offset. Letters are
                        ' italic and the rest use fonttype1.
                        For ip = 0 To se.Length - 1
                            If se.Substring(ip, 1) >= "a" And se.Substring(ip, 1) <= "z" Then
                                g3.DrawString(se.Substring(ip, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * ip, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(se.Substring(ip, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * ip, 23 + yy - 12)
                            End If
                        Next
                        ieq = se.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + ieq + 13, 25 + yy - 12)

                        x = x + ieq + 7 + 5
                        y = y + se.ToString.Length + 1
                    Else
                        iki = (sd.ToString.Length - se.ToString.Length) * 7
                        iwa = xx + x + 5
                        va2 = 0
                        vaw = 0
                        va1 = 0
                        kh = 0
                        iwa2 = 0
                        For ip = 0 To sd.Length - 1
                            If sd.Substring(ip, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, iwa, yy - 12)
                                vaw = iwa + 15 + 5
                                iwa = iwa + 15 + 2
                                va2 = 6
                                kh = 2
                            ElseIf sd.Substring(ip, 1) = "Æ" Then        ' 積分記号、たすまいなす
                                g3.DrawString("+", fonttype1, Brushes.Black, iwa, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, iwa, yy - 4)
                                iwa = iwa + 14
                            ElseIf sd.Substring(ip, 1) = "^" Then       ' 平方記号
                                g3.DrawString("2", fonttype2, Brushes.Black, iwa + 4, yy - 12)
                                iwa = iwa + 10
                            Else
                                If sd.Substring(ip, 1) >= "a" And sd.Substring(ip, 1) <= "z" Then
                                    g3.DrawString(sd.Substring(ip, 1), fonttype3, Brushes.Black, iwa, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(sd.Substring(ip, 1), fonttype1, Brushes.Black, iwa, yy - 12)
                                End If
                                iwa = iwa + 14
                            End If
                            If va2 = 6 Then
                                If sd.Substring(ip, 1) = "+" Or sd.Substring(ip, 1) = "-" Then
                                    iwa2 = iwa + 5 - 14
                                End If
                            End If
                        Next
                        If va2 = 6 Then
                            va1 = iwa + 5
                            If va1 > iwa2 And iwa2 > 0 Then
                                g3.DrawLine(pen1b, vaw, yy - 11, iwa2, yy - 11)
                            Else
                                g3.DrawLine(pen1b, vaw, yy - 11, va1, yy - 11)
                            End If
                        End If
                        ' The denominator moves right by iki + kh as in gyou2, but ß and á get no
                        ' special treatment.
                        For ip = 0 To se.Length - 1
                            If se.Substring(ip, 1) >= "a" And se.Substring(ip, 1) <= "z" Then
                                g3.DrawString(se.Substring(ip, 1), fonttype3, Brushes.Black, xx + x + 5 + iki + kh + 15 * ip, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(se.Substring(ip, 1), fonttype1, Brushes.Black, xx + x + 5 + iki + kh + 15 * ip, 23 + yy - 12)
                            End If
                        Next
                        ieq = sd.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + ieq + 7 + va2, 25 + yy - 12)

                        x = x + ieq + 7 + 5 + va2 - 5
                        y = y + sd.ToString.Length + 1
                    End If
                Else
                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        x = x + 14
                        y = y + 1
                    ElseIf Strings.Left(st, 1) = "°" Then
                        x = x + 12
                        y = y + 2
                    Else
                        x = x + 28
                        y = y + 2
                    End If
                End If
            End If
            ' Same wrap rule and hanging punctuation as gyou2, with su * 2 units or 27 * su px.
            If y >= su * 2 Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                kh = x
                y = 0
                yy = yy + lineY
                x = 0
            End If
            st = st.Remove(0, 1)
        Next

        ' Only the scratch tile is released. g3 stays usable for further calls.
        g8.Dispose()
        img3.Dispose()
    End Sub
    ''' <summary>
    ''' This is the measuring twin of gyou2. It walks the same markup with the same advances and
    ''' wrapping but never draws on the sheet. It returns the width up to the last "," met, wrapped lines included, or 0 if
    ''' there was none. Its advances must stay in step with gyou2, or the one-row or two-row
    ''' decision in Form102_Load goes wrong.
    ''' </summary>
    Public Function GyouItiEnd(xx As Integer, yy As Integer, st As String, su As Integer) As Integer
        'xx,yy 、書き込み場所
        'su 一行の文字数
        'st 書きコメント
        Dim img3 As New Bitmap(50, 100)
        ' The scratch tile is painted in the bracket branches but never copied anywhere, so it
        ' does not affect the measured width.
        Dim g8 As Graphics = Graphics.FromImage(img3)
        Dim ten As Boolean
        ten = False
        Dim lineY As Integer = 40   '行間
        ' The yy arithmetic mirrors gyou2 but does not feed the returned value, which depends on
        ' x, y and xw alone.
        yy = 12 + yy
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim y2 As Integer
        ' xw sums the widths of finished lines, and y2 keeps the last width recorded at a comma.
        Dim xw As Integer = 0
        Dim st2 As String, st3 As String
        Dim va1 As Integer, va2 As Integer, vax As Integer, ieq As Integer
        Dim ii As Integer, ik As Integer, iw As Integer, iki As Integer
        Dim iwa As Integer, iwa2 As Integer, ip As Integer, ib As Integer
        Dim sd As String, se As String, st4 As String, st5 As String, st6 As String
        Dim vaw As Integer, kh As Integer
        ' As in gyou2, the pass count is the starting length, and span branches pad st so that it
        ' keeps up.
        va2 = st.Length
        For ii = 1 To va2
            If Strings.Left(st, 1) = "Þ" Then
                ten = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                ten = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, ii) < "{" Then
                ' Letters use the gyou2 advances of 22 px for m and w and 15 px otherwise, so a
                ' measured width matches the rendered one.
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                ' +_で英語の場合,随意にこの処理を入れると，0+7-3のところ0と+が干渉する
                y = y + 1 ' 通常は移動
            Else
                ' A comma records the width of everything before it, then adds 14 px and one
                ' unit as in gyou2. Callers append "," for exactly this purpose.
                If Strings.Left(st, 1) = "," Then
                    ' ,で終わったのを返す
                    y2 = xw + x
                    ' The comma is then counted as a narrow glyph, as gyou2 would draw it.
                    x = x + 14
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "$" Then
                    st = st.Remove(0, 1) + "   "
                    ieq = st.IndexOf("$")
                    sd = Strings.Left(st, ieq)
                    se = ""
                    For ik = 1 To sd.Length + 2
                        se = se + " "
                    Next
                    st = st.Remove(0, ieq) + se
                    ' The $...$ run is measured at 32 px per character, as gyou2 draws it.
                    x = x + sd.Length * 32
                    y = y + sd.Length
                ElseIf Strings.Left(st, 1) = "Ò" Then     ' 平方記号
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then     ' 立方記号
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "~" Then
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "¡" Then
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Í" Then
                    g8.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g8.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                    x = x + 11
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Ì" Then
                    g8.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g8.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                    x = x + 14 - 5 + 3
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Ú" Then
                    g8.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g8.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                    x = x + 11
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Ù" Then
                    g8.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g8.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                    x = x + 14 - 5 + 3
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "&" Then     ' 平方根処理
                    st = st.Remove(0, 1) + "   "
                    ieq = st.IndexOf("&")
                    sd = Strings.Left(st, ieq)
                    se = ""
                    For ik = 1 To sd.Length + 2
                        se = se + " "
                    Next
                    st = st.Remove(0, ieq) + se
                    ' Root contents: 19 px for the sign, then the same per-glyph advances as
                    ' gyou2's root loop. The overline adds no width.
                    x = x + 19
                    y = y + 1
                    st2 = sd
                    For iw = 1 To sd.Length
                        If Strings.Left(st2, 1) >= "a" And Strings.Left(st2, ii) < "{" Then
                            If Strings.Left(st2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                x = x + 18
                            Else
                                x = x + 18
                            End If
                            y = y + 1 ' 通常は移動
                        ElseIf Strings.Left(st2, 1) = "^" Then    ' 平方記号
                            x = x + 10
                            y = y + 1
                        ElseIf Strings.Left(st2, 1) >= "'" And Strings.Left(st2, 1) < ":" Then
                            x = x + 15
                            y = y + 1
                        Else
                            x = x + 23
                            y = y + 1
                        End If
                        st2 = st2.Remove(0, 1)
                    Next
                ElseIf Strings.Left(st, 1) = "@" Then     ' 累乗記号
                    st = st.Remove(0, 1) + "   "
                    ieq = st.IndexOf("@")
                    sd = Strings.Left(st, ieq)
                    se = ""
                    For ik = 1 To sd.Length + 2
                        se = se + " "
                    Next
                    st = st.Remove(0, ieq) + se
                    ' The @...@ and ¢...¢ runs are measured at 16 px per character, like gyou2.
                    ' The arc adds no width.
                    x = x + sd.Length * 16
                    y = y + sd.Length
                ElseIf Strings.Left(st, 1) = "¢" Then     ' 累乗記号
                    st = st.Remove(0, 1) + "   "
                    ieq = st.IndexOf("¢")
                    sd = Strings.Left(st, ieq)
                    se = ""
                    For ik = 1 To sd.Length + 2
                        se = se + " "
                    Next
                    st = st.Remove(0, ieq) + se
                    If sd.Length = 2 Then
                    Else
                    End If
                    x = x + sd.Length * 16
                    y = y + sd.Length
                ElseIf Strings.Left(st, 1) = "Æ" Then
                    x = x + 17
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "^" Then    ' 平方記号
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Ò" Then     ' 平方記号 
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then     ' 立方記号 
                    x = x + 12
                    y = y + 1
                ElseIf Strings.Left(st, 1) = "#" Then
                    st = st.Remove(0, 1) + "  "
                    ieq = st.IndexOf("/")
                    sd = Strings.Left(st, ieq)
                    st = st.Remove(0, ieq + 1) + "                   　  "
                    ieq = st.IndexOf("#")
                    se = Strings.Left(st, ieq)
                    st = st.Remove(0, ieq) + "                    　 "
                    ' Fractions advance x exactly as in gyou2. The numerator walk updates iwa,
                    ' iwa2 and va2; of these, va2 feeds into the advance in the longer-numerator
                    ' case.
                    x = x + 2
                    If sd = "0" Then
                        x = x + 15
                        y = y + 1
                    ElseIf se = "1" Then
                        x = x + sd.Length * 15
                        y = y + sd.ToString.Length
                    ElseIf sd.ToString.Length < se.ToString.Length Then
                        iki = (se.ToString.Length - sd.ToString.Length) * 7
                        iwa = xx + x + 5
                        va2 = 0
                        vaw = 0
                        va1 = 0
                        kh = 0
                        iwa2 = 0
                        For ip = 0 To sd.Length - 1
                            If sd.Substring(ip, 1) = "√" Then
                                vaw = iwa + 15 + 5
                                iwa = iwa + 15 + 2
                                va2 = 6
                                kh = 2
                                ib = iwa
                                va1 = sd.Length - sd.IndexOf("√")
                            ElseIf sd.Substring(ip, 1) = "Æ" Then        ' 積分記号、たすまいなす
                                iwa = iwa + 14
                            ElseIf sd.Substring(ip, 1) = "^" Then       ' 平方記号
                                iwa = iwa + 10
                            Else
                                If sd.Substring(ip, 1) >= "a" And sd.Substring(ip, 1) <= "z" Then
                                Else

                                End If
                                iwa = iwa + 14
                            End If
                            If va2 = 6 Then
                                If sd.Substring(ip, 1) = "+" Or sd.Substring(ip, 1) = "-" Then
                                    iwa2 = iwa + 5 - 14
                                End If
                            End If
                        Next
                        If sd.IndexOf("√") > 0 Then
                        End If

                        For ip = 0 To se.Length - 1
                            If se.Substring(ip, 1) >= "a" And se.Substring(ip, 1) <= "z" Then

                            ElseIf se.Substring(ip, 1) = "^" Then       ' 平方記号

                            ElseIf se.Substring(ip, 1) = "ß" Then       '　根号記号
                                ten = True
                            ElseIf se.Substring(ip, 1) = "á" Then       ' 合の集合根号1桁記号
                                ten = True
                            Else
                                If ten = False Then

                                Else

                                End If
                            End If
                        Next
                        ' Shorter numerator: the width comes from the denominator, 13 px per
                        ' character plus 17. Example se "12": 43 px.
                        ieq = se.ToString.Length * 13 + 5

                        x = x + ieq + 7 + 5
                        y = y + se.ToString.Length + 1
                    Else
                        iki = (sd.ToString.Length - se.ToString.Length) * 7
                        iwa = xx + x + 5
                        va2 = 0
                        vaw = 0
                        va1 = 0
                        kh = 0
                        iwa2 = 0
                        For ip = 0 To sd.Length - 1
                            If sd.Substring(ip, 1) = "√" Then
                                vaw = iwa + 15 + 5
                                iwa = iwa + 15 + 2
                                va2 = 6
                                kh = 2
                            ElseIf sd.Substring(ip, 1) = "Æ" Then        ' 積分記号、たすまいなす
                                iwa = iwa + 14
                            ElseIf sd.Substring(ip, 1) = "^" Then       ' 平方記号
                                iwa = iwa + 10
                            Else
                                If sd.Substring(ip, 1) >= "a" And sd.Substring(ip, 1) <= "z" Then

                                Else

                                End If
                                iwa = iwa + 14
                            End If
                            If va2 = 6 Then
                                If sd.Substring(ip, 1) = "+" Or sd.Substring(ip, 1) = "-" Then
                                    iwa2 = iwa + 5 - 14
                                End If
                            End If
                        Next
                        If va2 = 6 Then
                            va1 = iwa + 5
                            If va1 > iwa2 And iwa2 > 0 Then

                            Else

                            End If
                        End If
                        For ip = 0 To se.Length - 1
                            If se.Substring(ip, 1) >= "a" And se.Substring(ip, 1) <= "z" Then

                            ElseIf se.Substring(ip, 1) = "^" Then       ' 平方記号

                            ElseIf se.Substring(ip, 1) = "ß" Then       '　根号記号
                                ten = True

                            ElseIf se.Substring(ip, 1) = "á" Then       ' 合の集合根号1桁記号
                                ten = True

                            Else
                                If ten = False Then

                                Else

                                End If
                            End If
                        Next
                        ieq = sd.ToString.Length * 14 + 5


                        ' Longer numerator: 14 px per character plus 12, plus 6 when it holds a
                        ' root. Example sd "12": 40 px.
                        x = x + ieq + 7 + 5 + va2 - 5
                        y = y + sd.ToString.Length + 1
                    End If
                Else
                    ' Default glyph widths match gyou2: 14 px for a single Shift_JIS byte, 12 for
                    ' a degree sign, and 28 for other wide characters.
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        x = x + 14
                        y = y + 1
                    ElseIf Strings.Left(st, 1) = "°" Then
                        x = x + 12
                        y = y + 2
                    Else
                        x = x + 28
                        y = y + 2
                    End If
                End If
            End If
            ' Wrapping resets x to 0; xw keeps the widths of the finished lines so the value
            ' returned covers them too.
            If y >= su * 2 Or x > 27 * su Then
                ' Hanging punctuation is consumed here as in gyou2, so the pass count and later
                ' widths stay aligned.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                xw = xw + x
                kh = x
                y = 0
                yy = yy + lineY
                x = 0
            End If
            st = st.Remove(0, 1)
        Next
        g8.Dispose()
        img3.Dispose()
        ' y2 is the width before the last comma. Form102_Load appends "," to each item, so it gets
        ' the width of problem, "=" and answer together.
        Return y2
    End Function
    ''' <summary>
    ''' Picks the font set, copies the item strings from Form101, clears the sheet and lays out
    ''' three columns. Each item gets a 50 px row, and each column tracks its own extra offset in
    ''' iyasu.
    ''' </summary>
    Private Sub Form102_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The bold option swaps all four fonttype fields to bold variants. This must happen before
        ' any gyou2 or GyouItiEnd call below.
        If Form101.RadioButton1.Checked Then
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
        Dim mon1 As String
        Dim mon2 As String
        Dim mon3 As String
        Dim mon4 As String
        Dim ip As Integer
        Dim sita As Integer
        Dim x As Integer
        ip = 0
        Dim i As Integer
        Dim yy As Integer
        Dim su As Integer
        ' Copies indices 0 to 81 from Form101's arrays, so those arrays need at least 82 entries.
        For i = 0 To 81
            mondai(i) = Form101.mondai(i)
            moniti(i) = Form101.moniti(i)
            monstkota0(i) = Form101.monstkota0(i)
            monstkota1(i) = Form101.monstkota1(i)
            monstkota2(i) = Form101.monstkota2(i)
            monkotas(i) = Form101.monkotas(i)
        Next
        ' The sheet is cleared once per load. All later drawing adds to this white background.
        g.FillRectangle(Brushes.White, 0, 0, 1310, 1940)
        ' iyasu is the extra downward shift in the current column. Each item that needs a second
        ' row adds 50, and each new column resets it.
        Dim iyasu As Integer = 0

        ' Column 1 holds items 1 to 29 at x 0. Item i sits at 50 * (i - 1) + iyasu.
        For i = 1 To 29
            ' One-digit numbers (1 to 9) get a leading space so that their text lines up with
            ' items 10 and above.
            If i.ToString.Length = 1 Then
                ' Items 5 and 8 are laid out as a stacked block. Their mondai must contain two
                ' backslashes; with fewer, IndexOf returns -1 and Substring throws. Example
                ' "A\B\C" gives syou "A", bunsi "B" and bunbo "C".
                If i = 5 Or i = 8 Then
                    ' Only the item number is drawn on the first row. The parts below are placed
                    ' at x 50 and x 90 with 30 px steps.
                    gyou2(0, 50 * (i - 1) + iyasu, " " + i.ToString + ". ", 30)

                    Dim syou As String = ""
                    Dim bunsi As String = ""
                    Dim bunbo As String = ""
                    mon1 = mondai(i)
                    Dim ie As Integer = mon1.IndexOf("\")
                    syou = mon1.Substring(0, ie)
                    mon1 = mon1.Substring(ie + 1)
                    ie = mon1.IndexOf("\")
                    bunsi = mon1.Substring(0, ie)
                    bunbo = mon1.Substring(ie + 1)
                    gyou2(50, 50 * (i - 1) + iyasu + 30, bunsi, 15)
                    gyou2(90, 50 * (i - 1) + iyasu, syou, 15)
                    gyou2(90, 50 * (i - 1) + iyasu + 30, bunbo, 15)
                    ' The rule is drawn 72 px below the row top. sita is never assigned in Load,
                    ' so it stays 0 and the line always runs from x 50 to 260.
                    g.DrawLine(pen1b, 50, 50 * (i - 1) + iyasu + 72, 260 + sita, 50 * (i - 1) + iyasu + 72)
                    ' The answer goes 60 px down at x 90, so the block takes two rows and iyasu
                    ' grows by 50.
                    gyou2(90, 50 * (i - 1) + iyasu + 60, monkotas(i), 15)
                    iyasu = iyasu + 50
                Else
                    ' Measures problem, "=" and answer with su 35. That gives a wrap limit of 945
                    ' px or 70 units, wider than the su 30 used for drawing.
                    Dim bs As Integer = GyouItiEnd(0, 0, mondai(i) + "=" + monkotas(i) + ",", 35)
                    ' Above 350 px, the item is split: the problem on its row and "   =" plus the
                    ' answer 50 px lower. Example: 25 narrow glyphs measure 350 px and stay on one
                    ' row, while 26 measure 364 px and split.
                    If bs > 350 Then
                        gyou2(0, 50 * (i - 1) + iyasu, " " + i.ToString + ". " + mondai(i), 30)
                        gyou2(0, 50 * (i - 1) + iyasu + 50, "   =" + monkotas(i), 30)
                        iyasu = iyasu + 50
                    Else
                        gyou2(0, 50 * (i - 1) + iyasu, " " + i.ToString + ". " + mondai(i) + "=" + monkotas(i), 30)
                    End If
                End If
            Else
                ' Items 10 to 29 are measured and split exactly like the one-digit items, without
                ' the leading space.
                Dim bs As Integer = GyouItiEnd(0, 0, mondai(i) + "=" + monkotas(i) + ",", 35)
                If bs > 350 Then
                    gyou2(0, 50 * (i - 1) + iyasu, i.ToString + ". " + mondai(i), 30)
                    gyou2(0, 50 * (i - 1) + iyasu + 50, "   =" + monkotas(i), 30)
                    iyasu = iyasu + 50
                Else
                    gyou2(0, 50 * (i - 1) + iyasu, i.ToString + ". " + mondai(i) + "=" + monkotas(i), 30)
                End If
            End If
        Next

        ' Column 2 holds items 30 to 59 at x 435. Its offset restarts at 0 so that its rows begin
        ' at the sheet's top.
        iyasu = 0
        For i = 30 To 59
            ' Same 350 px measurement and two-row split as column 1.
            Dim bs As Integer = GyouItiEnd(0, 0, mondai(i) + "=" + monkotas(i) + ",", 35)
            If bs > 350 Then
                gyou2(435, 50 * (i - 30) + iyasu, i.ToString + ". " + mondai(i), 30)
                gyou2(435, 50 * (i - 30) + iyasu + 50, "   =" + monkotas(i), 30)
                iyasu = iyasu + 50
            Else
                gyou2(435, 50 * (i - 30) + iyasu, i.ToString + ". " + mondai(i) + "=" + monkotas(i), 30)
            End If

        Next
        ' Column 3 holds items 60 to 81 at x 870, again from the top with a fresh offset.
        iyasu = 0
        For i = 60 To 81
            If i.ToString.Length = 2 Then
                Dim bs As Integer = GyouItiEnd(0, 0, mondai(i) + "=" + monkotas(i) + ",", 35)
                If bs > 350 Then
                    ' Items in this column are drawn with a leading space before the number.
                    gyou2(870, 50 * (i - 60) + iyasu, " " + i.ToString + ". " + mondai(i), 30)
                    gyou2(870, 50 * (i - 60) + iyasu + 50, "   =" + monkotas(i), 30)
                    iyasu = iyasu + 50
                Else
                    gyou2(870, 50 * (i - 60) + iyasu, " " + i.ToString + ". " + mondai(i) + "=" + monkotas(i), 30)
                End If
            Else
                gyou2(870, 50 * (i - 60), i.ToString + ". " + mondai(i) + "=" + monkotas(i), 30)
            End If
        Next
        ' The finished sheet is shown. Printing and clipboard copy both read it back from
        ' PictureBox1.Image.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks before copying. Only a Yes answer copies the image, and then the confirmation appears.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim btn1 As DialogResult =
    MessageBox.Show("クリックボードにコピーしますか？", "",
        MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If btn1 = DialogResult.Yes Then
            With PictureBox1
                'クリップボードに設定
                If Not (.Image Is Nothing) Then
                    ' Passing True to SetDataObject keeps the image on the clipboard after this
                    ' application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

End Class
