' Renders a numbered list of up to eight math problems and their answers as text onto an in-memory
' page bitmap, shows it in PictureBox1, and lets the user print it or copy it to the clipboard. On
' Load, font choices and problem strings are copied from Form104. Each string then goes through
' gyou2, a one-character-at-a-time layout engine. Marker characters and delimited segments in the
' string switch to italics, superscripts, roots, arcs, stretched brackets and stacked fractions.
' Lines wrap by a fixed pixel or unit budget. gyou23 runs the same engine against a smaller
' scratch surface, and GyouItiEnd runs it without drawing to measure where the last comma fell.
Imports System.Drawing.Printing

Public Class Form108
    Dim memoryImage As Bitmap
    ''' <summary>
    ''' Public 1310 x 1940 bitmap paired with its Graphics object gc; both are created with the form
    ''' and stay bound to each other for its lifetime.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The page surface: Load fills it white, gyou2 and gkakko draw on its Graphics g, and Load
    ''' hands it to PictureBox1, whose Image printing and clipboard copy later read back.
    ''' </summary>
    Dim img As New Bitmap(1300, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' 600 x 600 bitmap with its Graphics g2, created with the form alongside the other drawing
    ''' surfaces.
    ''' </summary>
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' 300 x 600 surface that gyou23 and kakko draw on through g3; anything placed beyond its width
    ''' or height falls outside the bitmap and is lost.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    ''' <summary>
    ''' Another 600 x 600 bitmap with its Graphics pg, sized like img2.
    ''' </summary>
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' The layout code advances the pen by fixed pixel steps (14, 15, 22, 28 and others) tuned to
    ''' these point sizes rather than measuring strings, so changing a size here moves glyphs
    ''' without moving the spacing.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    ''' <summary>
    ''' Large regular and bold title fonts; Load picks one of them into fonttype4 according to the
    ''' same radio button that chooses the other font set.
    ''' </summary>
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
    ''' Black pens of widths 1 to 4 and a red one; pen1b draws every root overline, arc and fraction
    ''' bar in the layout routines.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1) '黒、線の太さ１
    Dim pen2b As New Pen(Color.Black, 2) '黒、線の太さ２
    Dim pen3b As New Pen(Color.Black, 3) '黒、線の太さ３
    Dim pen4b As New Pen(Color.Black, 4) '黒、線の太さ４
    Dim hpen As New Pen(Color.Black, 1) '黒、線の太さ１
    Dim npen As New Pen(Color.Black, 1) '黒、線の太さ１
    Dim pen1r As New Pen(Color.Red, 1) '赤、線の太さ１
    Dim rnd As New Random
    ''' <summary>
    ''' Each array holds 121 slots (indices 0 to 120); Load copies only indices 0 through 8 from
    ''' Form104 and draws only 1 through 8.
    ''' </summary>
    Public moniti(120) As Integer
    Public monkotas(120) As String
    Public mondai(120) As String
    Public monstkota0(120) As String
    Public monstkota1(120) As String
    Public monstkota2(120) As String

    ''' <summary>
    ''' Set in Load from either the bold or the regular font group; gyou2, gyou23 and GyouItiEnd
    ''' read them, so they must run after Load, because DrawString throws on a Nothing font.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS; the layout code compares this with the
    ''' character count, so "A" (1 byte, 1 char) is treated as half-width and a full-width kana (2
    ''' bytes, 1 char) as full-width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer '文字列のバイト数を返す関数
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length;
    ''' for example sRight("abcd", 2) gives "cd", and a negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(stTarget.Length - iLength)
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength exceeds its length;
    ''' sLeft("abcd", 2) gives "ab", and a negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(0, iLength)
        End If
    End Function
    ''' <summary>
    ''' Builds one PrintDocument whose PrintPage handler draws the picture box image, then shows the
    ''' print dialog and the page setup dialog in turn; printing only starts if both return OK.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'PrintDocumentオブジェクトを作成
        Dim pd As New PrintDocument()
        'PrintPageイベントハンドラを追加
        AddHandler pd.PrintPage, New PrintPageEventHandler(AddressOf pd_PrintPage)
        'PrintDialogオブジェクトを作成
        Dim dlg As New PrintDialog()
        ' The print dialog and the page setup dialog share the same PrintDocument, so the printer
        ' chosen in the first and the margins chosen in the second both apply to pd.Print.
        dlg.Document = pd
        '印刷ページの設定
        Dim psd As New PageSetupDialog()
        psd.Document = pd
        ' Margins are in hundredths of an inch, so 150 gives 1.5 inches on each side; they are set
        ' before the page setup dialog opens, so it shows these values as its starting point.
        psd.PageSettings.Margins.Top = 150
        psd.PageSettings.Margins.Bottom = 150
        psd.PageSettings.Margins.Right = 150
        psd.PageSettings.Margins.Left = 150
        '印刷ダイアログを表示し、ユーザーが印刷を指定した時は
        '印刷ページの設定ダイアログを表示する
        If dlg.ShowDialog() = DialogResult.OK Then
            ' Cancelling either dialog skips pd.Print, so nothing is queued.
            If psd.ShowDialog() = DialogResult.OK Then
                '印刷する
                pd.Print()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scales the whole image to fit MarginBounds, keeping its 1300:1940 ratio. On A4 portrait
    ''' (827 x 1169 hundredths) with 150 margins, the area is 527 x 869, so the sheet fills its
    ''' width. HasMorePages = False always limits the job to this one page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, _
        ByVal e As PrintPageEventArgs)
        'e.MarginBoundsで印刷可能範囲が取得できる
        Dim area As Rectangle = e.MarginBounds
        ' Reads the bitmap Load assigned to PictureBox1; if the image were Nothing, pimg.Width
        ' would throw here.
        Dim pimg As Image = Me.PictureBox1.Image
        ' With the A4 figures in the summary, 527 / 1300 is about 0.405 and 869 / 1940 about
        ' 0.448, so the smaller width ratio becomes the scale.
        Dim scale As Double = Math.Min(area.Width / pimg.Width, area.Height / pimg.Height)
        ' CInt rounds each scaled side: 1300 x 0.4054 gives 527 and 1940 x 0.4054 gives about
        ' 786.4, which rounds to 786, so the printed image is 527 x 786 and leaves space below it.
        area = New Rectangle(area.X, area.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        'PictureBoxのイメージを印刷ページに描画する
        e.Graphics.DrawImage(Me.PictureBox1.Image, area)
        '印刷ページの続きが無いことを通知
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a tall curly brace onto g3 by rendering "{" into a private 30 x 60 white bitmap and
    ''' stretching it into a 30-wide rectangle of height bai; bai = 120, for example, doubles the
    ''' glyph's height.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer) '***{ } 角括弧
        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The -10 and -13 offsets pull the glyph's top-left padding back so the brace lines up
        ' with the caller's point; the white background of the small bitmap also covers whatever
        ' was already in that rectangle.
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        ' The temporary Graphics and bitmap are released on every call; only the page surface
        ' keeps the stretched copy.
        g.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Same stretched-brace drawing as kakko, but the target is the page Graphics g, so the brace
    ''' appears in the image shown and printed.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer) '***{ } 角括弧
        Dim img As New Bitmap(30, 60)
        Dim gb As Graphics = Graphics.FromImage(img)
        gb.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gb.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img, xx - 10, yy - 13, 30, bai)
        gb.Dispose()
        img.Dispose()
    End Sub

    ''' <summary>
    ''' Lays out one text string on the page from (xx, yy), consuming it one character per loop pass
    ''' and keeping a horizontal offset at and a unit count ct for wrapping. Lowercase letters go
    ''' italic, and marker characters draw superscripts, stretched brackets or a plus-minus. Paired
    ''' markers ($, &amp;, @, ¢, #) mark segments that are drawn as a unit: italic runs, square
    ''' roots, plain runs, arcs and stacked fractions. Full-width characters add 2 to ct and
    ''' half-width ones add 1, and su sets the line budget.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer) '文字サイズ　小で台形表示
        Dim i, ii, yy1, ll, lu, l, hh As Integer, at, mm, ct, zz, jj, ixx, yyy As Integer
        Dim ii1 As Integer
        Dim s1, s2, s4, s3, s0 As String
        Dim img As New Bitmap(50, 100)
        Dim gt As Graphics = Graphics.FromImage(img)
        Dim ct2 As Integer
        Dim iimax As Integer
        ' Set by the Þ and Ý markers and by ß or á in a denominator; while True, plain denominator
        ' characters sit 4 pixels lower (yy - 8 instead of yy - 12).
        Dim hyou As Boolean = False

        yyy = yy
        ' Vertical step between wrapped lines; each wrap adds 40 pixels to yy.
        yy1 = 40
        ' Every drawing position below is relative to this shifted yy, so text starts 12 pixels
        ' under the caller's y.
        yy = 12 + yy
        at = 0
        ct = 0
        ' The loop runs a fixed number of passes equal to the original length. Segment handlers
        ' consume extra characters and pad st with spaces so the Remove at the bottom of each pass
        ' never hits an empty string. The leftover passes then lay out those trailing blanks as
        ' half-width characters.
        iimax = st.Length
        For ii = 1 To iimax
            ' The toggle markers draw nothing and do not advance at or ct, but the wrap test below
            ' still runs for them.
            If Strings.Left(st, 1) = "Þ" Then
                hyou = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                hyou = False
            Else
                ' Lowercase letters are drawn in the italic fonttype3 and 2 pixels lower; m and w
                ' get 22 pixels of advance and the rest 15.
                If (Strings.Left(st, 1) >= "a" And Strings.Left(st, ii) < "{") Then
                    g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + at, yy - 6 + 2)
                    If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                        at = at + 22
                    Else
                        at = at + 15
                    End If
                    ct = ct + 1
                Else
                    ' A $...$ segment is drawn as one italic string. For "$ab$c", removing the
                    ' first "$" and padding gives "ab$c   ", i is 2, s1 is "ab", and the rest
                    ' becomes "$c" plus padding, whose "$" the pass-end Remove drops.
                    If Strings.Left(st, 1) = "$" Then
                        st = st.Remove(0, 1) & "   "
                        i = st.IndexOf("$")
                        s1 = Strings.Left(st, i)
                        s2 = ""
                        For ix = 1 To s1.Length + 2
                            s2 = s2 & " "
                        Next
                        ' Padding with s1.Length + 2 spaces restores the characters this pass took
                        ' beyond the one the loop expects, which keeps st long enough for the
                        ' remaining fixed passes.
                        st = st.Remove(0, i) & s2
                        g.DrawString(s1, fnti, Brushes.Black, xx + at + 3, yy)
                        ' Italic runs advance 32 pixels per character, far wider than plain text,
                        ' leaving room for the larger slanted glyphs.
                        at = at + s1.Length * 32
                        ct = ct + s1.Length

                    ElseIf Strings.Left(st, 1) = "Ò" Then
                        ' Ò and Ó draw a small "2" or "3" raised 12 pixels, as superscripts, with
                        ' a 12-pixel advance.
                        g.DrawString("2", fonttype2, Brushes.Black, xx + at + 3, yy - 12)
                        at = at + 12
                        ct = ct + 1


                    ElseIf Strings.Left(st, 1) = "Ó" Then
                        g.DrawString("3", fonttype2, Brushes.Black, xx + at + 3, yy - 12)
                        at = at + 12
                        ct = ct + 1


                    ElseIf Strings.Left(st, 1) = "~" Then
                        ' ~ and ¡ draw a small "3" or "4" on the normal baseline rather than
                        ' raised.
                        g.DrawString("3", fonttype2, Brushes.Black, xx + at + 3, yy)
                        at = at + 12
                        ct = ct + 1

                    ElseIf Strings.Left(st, 1) = "¡" Then
                        g.DrawString("4", fonttype2, Brushes.Black, xx + at + 3, yy)
                        at = at + 12
                        ct = ct + 1

                    ElseIf Strings.Left(st, 1) = "Í" Then
                        ' Parentheses and braces are rendered into the 50 x 100 scratch bitmap and
                        ' drawn at 50 x 200, doubling their height. The white refill clears the
                        ' previous glyph first, and the opaque image also whitens a 50 x 200 block
                        ' of the page at that spot.
                        gt.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        gt.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                        g.DrawImage(img, xx + at + 5, yy - 12, 50, 200)
                        at = at + 11
                        ct = ct + 1
                    ElseIf Strings.Left(st, 1) = "Ì" Then
                        gt.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        gt.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                        g.DrawImage(img, xx + at + 3, yy - 12, 50, 200)
                        ' Closing brackets advance 12 pixels (14 - 5 + 3), one more than the 11
                        ' used for opening ones.
                        at = at + 14 - 5 + 3
                        ct = ct + 1
                    ElseIf Strings.Left(st, 1) = "Ú" Then
                        gt.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        gt.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                        g.DrawImage(img, xx + at + 5, yy - 12, 50, 200)
                        at = at + 11
                        ct = ct + 1
                    ElseIf Strings.Left(st, 1) = "Ù" Then
                        gt.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        gt.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                        g.DrawImage(img, xx + at + 3, yy - 12, 50, 200)
                        at = at + 14 - 5 + 3
                        ct = ct + 1

                    ElseIf Strings.Left(st, 1) = "&" Then
                        st = st.Remove(0, 1) & "   "
                        i = st.IndexOf("&")
                        s1 = Strings.Left(st, i)
                        s2 = ""
                        For ix = 1 To s1.Length + 2
                            s2 = s2 & " "
                        Next
                        st = st.Remove(0, i) & s2
                        g.DrawString("√", fnt, Brushes.Black, xx + at + 3, yy)
                        at = at + 19
                        ct = ct + 1
                        s3 = s1
                        For ix = 1 To s1.Length
                            ' Inside the root, lowercase letters use fonttype3 and advance 18
                            ' pixels whichever branch runs; "^" becomes a small "2" with 10
                            ' pixels; characters from "'" to "9" advance 15; anything else
                            ' advances 23.
                            If (Strings.Left(s3, 1) >= "a" And Strings.Left(s3, ii) < "{") Then

                                g.DrawString(Strings.Left(s3, 1), fonttype3, Brushes.Black, xx + at, yy - 6 + 3)
                                If Strings.Left(s3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                    at = at + 18
                                Else
                                    at = at + 18
                                End If
                                ct = ct + 1
                            Else
                                If Strings.Left(s3, 1) = "^" Then
                                    g.DrawString("2", fntt, Brushes.Black, xx + at, yy)
                                    at = at + 10
                                    ct = ct + 1

                                ElseIf (Strings.Left(s3, 1) >= "'" And Strings.Left(s3, 1) < ":") Then
                                    g.DrawString(Strings.Left(s3, 1), fonttype1, Brushes.Black, xx + at, yy - 6 + 7)
                                    at = at + 15
                                    ct = ct + 1
                                Else
                                    g.DrawString(Strings.Left(s3, 1), fonttype1, Brushes.Black, xx + at, yy - 6 + 7)
                                    at = at + 23
                                    ct = ct + 1
                                End If
                            End If
                            s3 = s3.Remove(0, 1)
                        Next
                        ' The overline's start is estimated as 16 pixels per character back from
                        ' the current offset. For s1 = "12", at grows by 19 + 15 + 15 = 49, so the
                        ' line runs from xx + at0 + 27 to xx + at0 + 54.
                        g.DrawLine(pen1b, xx + at - s1.Length * 16 + 10, yy + 1, xx + at + 5, yy + 1)

                    ElseIf Strings.Left(st, 1) = "@" Then
                        st = st.Remove(0, 1) & "   "
                        i = st.IndexOf("@")
                        s1 = Strings.Left(st, i)
                        s2 = ""
                        For ix = 1 To s1.Length + 2
                            s2 = s2 & " "
                        Next
                        st = st.Remove(0, i) & s2
                        g.DrawString(s1, fonttype1, Brushes.Black, xx + at + 3, yy)
                        at = at + s1.Length * 16
                        ct = ct + s1.Length

                    ElseIf Strings.Left(st, 1) = "¢" Then
                        st = st.Remove(0, 1) & "   "
                        i = st.IndexOf("¢")
                        s1 = Strings.Left(st, i)
                        s2 = ""
                        For ix = 1 To s1.Length + 2
                            s2 = s2 & " "
                        Next
                        st = st.Remove(0, i) & s2
                        g.DrawString(s1, fonttype1, Brushes.Black, xx + at + 3, yy)
                        If s1.Length = 2 Then
                            g.DrawArc(pen1b, xx + at + 8, yy - 2, 24, 10, 185, 170)
                        Else
                            g.DrawArc(pen1b, xx + at + 8, yy - 2, 36, 10, 185, 170)
                        End If
                        at = at + s1.Length * 16
                        ct = ct + s1.Length
                    ElseIf Strings.Left(st, 1) = "Æ" Then
                        g.DrawString("+", fonttype1, Brushes.Black, xx + at + 3, yy - 2)
                        g.DrawString("-", fonttype1, Brushes.Black, xx + at + 3, yy + 8)
                        at = at + 17
                        ct = ct + 1
                    ElseIf Strings.Left(st, 1) = "^" Then
                        g.DrawString("2", fonttype2, Brushes.Black, xx + at + 3, yy)
                        at = at + 12
                        ct = ct + 1
                    ElseIf Strings.Left(st, 1) = "Ò" Then
                        g.DrawString("2", fonttype2, Brushes.Black, xx + at + 3, yy - 12)
                        at = at + 12
                        ct = ct + 1
                    ElseIf Strings.Left(st, 1) = "Ó" Then
                        g.DrawString("3", fonttype2, Brushes.Black, xx + at + 3, yy - 12)
                        at = at + 12
                        ct = ct + 1


                    ElseIf Strings.Left(st, 1) = "#" Then ' 分数の処理
                        st = st.Remove(0, 1) & "  "
                        i = st.IndexOf("/")
                        s1 = Strings.Left(st, i)

                        ' Each cut appends about twenty spaces so st stays long enough for the
                        ' fixed number of loop passes after the whole fraction is consumed.
                        st = st.Remove(0, i + 1) & "                   　  "
                        i = st.IndexOf("#")
                        s2 = Strings.Left(st, i)
                        st = st.Remove(0, i) & "                    　 "
                        at = at + 2
                        ' A numerator of exactly "0" prints a single 0 and skips the denominator
                        ' entirely.
                        If s1 = "0" Then
                            g.DrawString("0", fonttype1, Brushes.Black, xx + at, yy)
                            at = at + 15
                            ct = ct + 1
                        Else
                            ' A denominator of exactly "1" prints the numerator inline as a whole
                            ' number at 15 pixels per character, with no bar.
                            If s2 = "1" Then
                                g.DrawString(s1, fonttype1, Brushes.Black, xx + at, yy)
                                at = at + s1.Length * 15
                                ct = ct + s1.ToString.Length

                            Else
                                ' When the numerator is shorter, hh shifts it right by 7 pixels
                                ' per extra denominator character, half the 14-pixel advance, to
                                ' center it. For "#1/12#" hh is 7.
                                If s1.ToString.Length < s2.ToString.Length Then
                                    hh = (s2.ToString.Length - s1.ToString.Length) * 7
                                    ixx = xx + at + 5
                                    l = 0
                                    lu = 0
                                    ll = 0
                                    zz = 0
                                    mm = 0
                                    For ik = 0 To s1.Length - 1
                                        ' A √ in the numerator records where its overline starts
                                        ' (lu), sets l to 6 so the bar is wider, and zz to 2. It
                                        ' also stores ii1 and jj, the count of characters from the
                                        ' √ to the end, to size the overline below.
                                        If s1.Substring(ik, 1) = "√" Then
                                            g.DrawString("√", fonttype1, Brushes.Black, ixx + hh, yy - 12)
                                            lu = ixx + 15 + 5
                                            ixx = ixx + 15 + 2
                                            l = 6
                                            zz = 2
                                            ii1 = ixx
                                            jj = s1.Length - s1.IndexOf("√")
                                        ElseIf s1.Substring(ik, 1) = "Æ" Then
                                            g.DrawString("+", fonttype1, Brushes.Black, ixx + hh, yy - 14)
                                            g.DrawString("-", fonttype1, Brushes.Black, ixx + hh, yy - 4)
                                            ixx = ixx + 14
                                        ElseIf s1.Substring(ik, 1) = "^" Then
                                            g.DrawString("2", fonttype2, Brushes.Black, ixx + hh + 4, yy - 12)
                                            ixx = ixx + 10
                                        ElseIf (s1.Substring(ik, 1) >= "a" And s1.Substring(ik, 1) <= "z") Then
                                            g.DrawString(s1.Substring(ik, 1), fonttype3, Brushes.Black, ixx + hh, yy - 12 - 5 + 2)
                                            ixx = ixx + 14
                                        Else
                                            g.DrawString(s1.Substring(ik, 1), fonttype1, Brushes.Black, ixx + hh, yy - 12)
                                            ixx = ixx + 14
                                        End If
                                        ' Once a root has been seen, each following "+" or "-"
                                        ' sets mm to that sign's left edge + 5. The overline then
                                        ' stops before the sign instead of covering the whole
                                        ' remainder; the last sign wins.
                                        If l = 6 Then
                                            If s1.Substring(ik, 1) = "+" Or s1.Substring(ik, 1) = "-" Then
                                                mm = ixx + 5 - 14
                                            End If
                                        End If
                                    Next
                                    If s1.IndexOf("√") >= 0 Then
                                        ' The overline runs at yy - 11 from just after the √
                                        ' either to mm or, when no sign followed, to 15 pixels per
                                        ' character across jj characters minus 7.
                                        g.DrawLine(pen1b, ii1 + hh, yy - 11, If(mm > 0, mm + hh, ii1 + hh + 15 * jj - 7), yy - 11)
                                    End If
                                    ' Denominator characters sit at yy + 11 (23 + yy - 12), 15
                                    ' pixels apart from the fraction's left edge; ß and á draw a √
                                    ' there with a 10- or 25-pixel overline.
                                    For ik = 0 To s2.Length - 1
                                        If (s2.Substring(ik, 1) >= "a" And s2.Substring(ik, 1) <= "z") Then
                                            g.DrawString(s2.Substring(ik, 1), fonttype3, Brushes.Black, xx + at + 5 + (15) * ik, 23 + yy - 12 - 5 + 2)
                                        ElseIf s2.Substring(ik, 1) = "^" Then
                                            g.DrawString("2", fonttype2, Brushes.Black, xx + at + 5 + (15) * ik, 23 + yy - 12 + 2)
                                        ElseIf s2.Substring(ik, 1) = "ß" Then
                                            g.DrawString("√", fonttype1, Brushes.Black, xx + at + 5 + (15) * ik, 23 + yy - 8)
                                            hyou = True
                                            g.DrawLine(pen1b, xx + at + 15 + 15 * (ik + 1), 25 + yy - 9, xx + at + 15 + 15 * (ik + 1) + 10, 25 + yy - 9)
                                        ElseIf s2.Substring(ik, 1) = "á" Then
                                            g.DrawString("√", fonttype1, Brushes.Black, xx + at + 5 + (15) * ik, 23 + yy - 8)
                                            hyou = True
                                            g.DrawLine(pen1b, xx + at + 15 + 15 * (ik + 1), 25 + yy - 9, xx + at + 15 + 15 * (ik + 1) + 25, 25 + yy - 9)
                                        Else
                                            If hyou = False Then
                                                g.DrawString(s2.Substring(ik, 1), fonttype1, Brushes.Black, (xx + at + 5 + (15) * ik), (23 + yy - 12))
                                                g.DrawString(s2.Substring(ik, 1), fonttype1, Brushes.Black, xx + at + 5 + (15) * ik, 23 + yy - 12)

                                            Else
                                                g.DrawString(s2.Substring(ik, 1), fonttype1, Brushes.Black, xx + at + 5 + (15) * ik, 23 + yy - 8)
                                            End If
                                        End If
                                    Next
                                    ' The bar is sized from the denominator. For a two-character
                                    ' denominator ct2 is 2 x 13 + 5 = 31, the bar spans xx + at +
                                    ' 5 to xx + at + 44, and at then grows by 31 + 12 = 43.
                                    ct2 = s2.ToString.Length * 13 + 5
                                    g.DrawLine(pen1b, xx + at + 5, 25 + yy - 12, xx + at + ct2 + 13, 25 + yy - 12)
                                    at = at + ct2 + 7 + 5

                                    ' The stacked fraction counts as the longer part's length plus
                                    ' one unit toward the wrap budget.
                                    ct = ct + s2.ToString.Length + 1
                                Else
                                    ' Numerator at least as long as the denominator: the numerator
                                    ' starts at the left edge and the denominator is shifted right
                                    ' by hh plus zz.
                                    hh = (s1.ToString.Length - s2.ToString.Length) * 7
                                    ixx = xx + at + 5
                                    l = 0
                                    lu = 0
                                    ll = 0
                                    zz = 0
                                    mm = 0
                                    For ik = 0 To s1.Length - 1
                                        If s1.Substring(ik, 1) = "√" Then
                                            g.DrawString("√", fonttype1, Brushes.Black, ixx, yy - 12)
                                            lu = ixx + 15 + 5
                                            ixx = ixx + 15 + 2
                                            l = 6
                                            zz = 2
                                        ElseIf s1.Substring(ik, 1) = "Æ" Then
                                            g.DrawString("+", fonttype1, Brushes.Black, ixx, yy - 14)
                                            g.DrawString("-", fonttype1, Brushes.Black, ixx, yy - 4)
                                            ixx = ixx + 14
                                        ElseIf s1.Substring(ik, 1) = "^" Then
                                            g.DrawString("2", fonttype2, Brushes.Black, ixx + 4, yy - 12)
                                            ixx = ixx + 10
                                        ElseIf (s1.Substring(ik, 1) >= "a" And s1.Substring(ik, 1) <= "z") Then
                                            g.DrawString(s1.Substring(ik, 1), fonttype3, Brushes.Black, ixx, yy - 12 - 5)
                                            ixx = ixx + 14
                                        Else
                                            g.DrawString(s1.Substring(ik, 1), fonttype1, Brushes.Black, ixx, yy - 12)
                                            ixx = ixx + 14
                                        End If
                                        If l = 6 Then
                                            If s1.Substring(ik, 1) = "+" Or s1.Substring(ik, 1) = "-" Then
                                                mm = ixx + 5 - 14
                                            End If
                                        End If
                                    Next

                                    ' For "√3+1", lu is ixx0 + 20, mm is ixx0 + 36 and ll is ixx0
                                    ' + 64. Since ll > mm and mm > 0, the overline covers only the
                                    ' "3" under the root.
                                    If l = 6 Then
                                        ll = ixx + 5
                                        If ll > mm And mm > 0 Then
                                            g.DrawLine(pen1b, lu, yy - 11, mm, yy - 11)
                                        Else
                                            g.DrawLine(pen1b, lu, yy - 11, ll, yy - 11)
                                        End If
                                    End If
                                    For ik = 0 To s2.Length - 1
                                        If (s2.Substring(ik, 1) >= "a" And s2.Substring(ik, 1) <= "z") Then
                                            ' zz adds 2 pixels to every denominator position when
                                            ' the numerator holds a root.
                                            g.DrawString(s2.Substring(ik, 1), fonttype3, Brushes.Black, xx + at + 5 + hh + zz + 15 * ik, 23 + yy - 12 - 5 + 2)
                                        ElseIf s2.Substring(ik, 1) = "^" Then
                                            g.DrawString("2", fonttype2, Brushes.Black, xx + at + 5 + hh + zz + 15 * ik, 23 + yy - 12 + 2)
                                        ElseIf s2.Substring(ik, 1) = "ß" Then
                                            g.DrawString("√", fonttype1, Brushes.Black, xx + at + 5 + hh + zz + 15 * ik, 23 + yy - 8)
                                            hyou = True
                                            g.DrawLine(pen1b, xx + at + 15 + hh + zz + 15 * (ik + 1), 25 + yy - 9, xx + at + 15 + hh + zz + 15 * (ik + 1) + 10, 25 + yy - 9)
                                        ElseIf s2.Substring(ik, 1) = "á" Then
                                            g.DrawString("√", fonttype1, Brushes.Black, xx + at + 5 + hh + zz + 15 * ik, 23 + yy - 8)
                                            hyou = True
                                            g.DrawLine(pen1b, xx + at + 15 + hh + zz + 15 * (ik + 1), 25 + yy - 9, xx + at + 15 + hh + zz + 15 * (ik + 1) + 25, 25 + yy - 9)
                                        Else
                                            If hyou = False Then
                                                g.DrawString(s2.Substring(ik, 1), fonttype1, Brushes.Black, xx + at + 5 + hh + zz + 15 * ik, 23 + yy - 12)
                                            Else
                                                g.DrawString(s2.Substring(ik, 1), fonttype1, Brushes.Black, xx + at + 5 + hh + zz + 15 * ik, 23 + yy - 8)
                                            End If
                                        End If
                                    Next
                                    ' For "#3/4#", ct2 is 1 x 14 + 5 = 19, the bar runs from xx +
                                    ' at + 5 to xx + at + 26, and at grows by 19 + 7 + 5 + 0 - 5 =
                                    ' 26. A root in the numerator makes l = 6, which lengthens
                                    ' both.
                                    ct2 = s1.ToString.Length * 14 + 5

                                    g.DrawLine(pen1b, xx + at + 5, 25 + yy - 12, xx + at + ct2 + 7 + l, 25 + yy - 12)

                                    at = at + ct2 + 7 + 5 + l - 5

                                    ct = ct + s1.ToString.Length + 1
                                End If
                            End If

                        End If
                    Else
                        ' Any other character is drawn upright in fonttype1, and its advance
                        ' depends on whether Shift_JIS stores it in one byte.
                        g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + at, yy)
                        If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                            at = at + 14
                            ct = ct + 1
                        ElseIf Strings.Left(st, 1) = "°" Then
                            at = at + 12
                            ct = ct + 2

                        Else
                            ' Full-width characters take 28 pixels and 2 units.
                            at = at + 14 + 14
                            ct = ct + 2
                        End If
                    End If
                End If
            End If
            ' Wraps when the unit count reaches twice su or the offset passes 27 x su. With su =
            ' 30, 29 full-width characters reach 812 > 810 pixels first, while 58 half-width ones
            ' reach 812 pixels with ct still at 58.
            If ct >= su * 2 Or at > 27 * su Then
                ' If the next character is a full- or half-width period or comma, it is drawn at
                ' the end of the current line and consumed. The padded space and the extra Remove
                ' drop it, so punctuation never starts the next line.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + at, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                hh = at
                ct = 0
                yy = yy + yy1
                at = 0
            End If
            ' Consumes the character handled in this pass; multi-character segments have already
            ' removed the rest of their span.
            st = st.Remove(0, 1)
        Next

        ' Only the scratch bitmap for brackets is local; the page Graphics g is shared and stays
        ' open.
        gt.Dispose()
        img.Dispose()
    End Sub

    ''' <summary>
    ''' Same layout engine as gyou2, drawing on the smaller g3 surface. It has no Þ/Ý toggle, and
    ''' lowercase letters are tested against the full a to z range. Inside a root the characters use
    ''' the fixed fntcc and fnt fonts instead of the bold-aware font types. Denominators here have
    ''' no ß/á roots and no lowering.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer) '文字サイズ　小で台形表示
        Dim i, ii, yy1, ll, lu, l, hh As Integer, at, mm, ct, zz, jj, ixx, yyy As Integer
        Dim s1, s2, s4, s3, s0 As String
        Dim img As New Bitmap(50, 100)
        Dim gt As Graphics = Graphics.FromImage(img)
        Dim ct2 As Integer
        Dim iimax As Integer

        yy1 = 40
        yy = 12 + yy
        at = 0
        ct = 0
        iimax = st.Length
        For ii = 1 To iimax
            ' Lowercase letters draw in fonttype3 with 22 pixels for m and w and 15 for the
            ' others, as in gyou2.
            If (Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z") Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + at, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    at = at + 22
                Else
                    at = at + 15
                End If
                ct = ct + 1
            Else
                ' $...$ segments and their padding follow the same cut-and-pad steps as in gyou2,
                ' so the fixed loop count still holds.
                If Strings.Left(st, 1) = "$" Then
                    st = st.Remove(0, 1) & "   "
                    i = st.IndexOf("$")
                    s1 = Strings.Left(st, i)
                    s2 = ""
                    For ix = 1 To s1.Length + 2
                        s2 = s2 & " "
                    Next
                    st = st.Remove(0, i) & s2
                    g3.DrawString(s1, fnti, Brushes.Black, xx + at + 3, yy)
                    at = at + s1.Length * 32
                    ct = ct + s1.Length

                ElseIf Strings.Left(st, 1) = "Ò" Then
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + at + 3, yy - 12)
                    at = at + 12
                    ct = ct + 1


                ElseIf Strings.Left(st, 1) = "Ó" Then
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + at + 3, yy - 12)
                    at = at + 12
                    ct = ct + 1


                ElseIf Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + at + 3, yy)
                    at = at + 12
                    ct = ct + 1

                ElseIf Strings.Left(st, 1) = "¡" Then
                    g3.DrawString("4", fonttype2, Brushes.Black, xx + at + 3, yy)
                    at = at + 12
                    ct = ct + 1

                ElseIf Strings.Left(st, 1) = "Í" Then
                    ' Brackets use the same scratch bitmap stretched to double height, now placed
                    ' on g3.
                    gt.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    gt.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                    g3.DrawImage(img, xx + at + 5, yy - 12, 50, 200)
                    at = at + 11
                    ct = ct + 1
                ElseIf Strings.Left(st, 1) = "Ì" Then
                    gt.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    gt.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                    g3.DrawImage(img, xx + at + 3, yy - 12, 50, 200)
                    at = at + 14 - 5 + 3
                    ct = ct + 1
                ElseIf Strings.Left(st, 1) = "Ú" Then
                    gt.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    gt.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                    g3.DrawImage(img, xx + at + 5, yy - 12, 50, 200)
                    at = at + 11
                    ct = ct + 1
                ElseIf Strings.Left(st, 1) = "Ù" Then
                    gt.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    gt.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                    g3.DrawImage(img, xx + at + 3, yy - 12, 50, 200)
                    at = at + 14 - 5 + 3
                    ct = ct + 1

                ElseIf Strings.Left(st, 1) = "&" Then
                    st = st.Remove(0, 1) & "   "
                    i = st.IndexOf("&")
                    s1 = Strings.Left(st, i)
                    s2 = ""
                    For ix = 1 To s1.Length + 2
                        s2 = s2 & " "
                    Next
                    st = st.Remove(0, i) & s2
                    ' The root sign and radicand here use fixed fonts, so they do not turn bold
                    ' when Load selects the bold set.
                    g3.DrawString("√", fnt, Brushes.Black, xx + at + 3, yy)
                    at = at + 19
                    ct = ct + 1
                    s3 = s1
                    For ix = 1 To s1.Length
                        If (Strings.Left(s3, 1) >= "a" And Strings.Left(s3, ii) < "{") Then

                            g3.DrawString(Strings.Left(s3, 1), fntcc, Brushes.Black, xx + at, yy - 6 + 3)
                            If Strings.Left(s3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                at = at + 18
                            Else
                                at = at + 18
                            End If
                            ct = ct + 1
                        Else
                            If Strings.Left(s3, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, xx + at, yy)
                                at = at + 10
                                ct = ct + 1

                            ElseIf (Strings.Left(s3, 1) >= "'" And Strings.Left(s3, 1) < ":") Then
                                g3.DrawString(Strings.Left(s3, 1), fnt, Brushes.Black, xx + at, yy - 6 + 7)
                                at = at + 15
                                ct = ct + 1
                            Else
                                g3.DrawString(Strings.Left(s3, 1), fnt, Brushes.Black, xx + at, yy - 6 + 7)
                                at = at + 23
                                ct = ct + 1
                            End If
                        End If
                        s3 = s3.Remove(0, 1)
                    Next
                    ' Same estimated overline as gyou2: 16 pixels per radicand character back from
                    ' the current offset, ending 5 pixels past it.
                    g3.DrawLine(pen1b, xx + at - s1.Length * 16 + 10, yy + 1, xx + at + 5, yy + 1)

                ElseIf Strings.Left(st, 1) = "@" Then
                    st = st.Remove(0, 1) & "   "
                    i = st.IndexOf("@")
                    s1 = Strings.Left(st, i)
                    s2 = ""
                    For ix = 1 To s1.Length + 2
                        s2 = s2 & " "
                    Next
                    st = st.Remove(0, i) & s2
                    g3.DrawString(s1, fonttype1, Brushes.Black, xx + at + 3, yy)
                    at = at + s1.Length * 16
                    ct = ct + s1.Length

                ElseIf Strings.Left(st, 1) = "¢" Then
                    st = st.Remove(0, 1) & "   "
                    i = st.IndexOf("¢")
                    s1 = Strings.Left(st, i)
                    s2 = ""
                    For ix = 1 To s1.Length + 2
                        s2 = s2 & " "
                    Next
                    st = st.Remove(0, i) & s2
                    g3.DrawString(s1, fonttype1, Brushes.Black, xx + at + 3, yy)
                    If s1.Length = 2 Then
                        g3.DrawArc(pen1b, xx + at + 8, yy - 2, 24, 10, 185, 170)
                    Else
                        g3.DrawArc(pen1b, xx + at + 8, yy - 2, 36, 10, 185, 170)
                    End If
                    at = at + s1.Length * 16
                    ct = ct + s1.Length
                ElseIf Strings.Left(st, 1) = "Æ" Then
                    g3.DrawString("+", fonttype1, Brushes.Black, xx + at + 3, yy - 2)
                    g3.DrawString("-", fonttype1, Brushes.Black, xx + at + 3, yy + 8)
                    at = at + 17
                    ct = ct + 1
                ElseIf Strings.Left(st, 1) = "^" Then
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + at + 3, yy)
                    at = at + 12
                    ct = ct + 1

                ElseIf Strings.Left(st, 1) = "Ò" Then
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + at + 3, yy - 12)
                    at = at + 12
                    ct = ct + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + at + 3, yy - 12)
                    at = at + 12
                    ct = ct + 1


                ElseIf Strings.Left(st, 1) = "#" Then ' 分数の処理
                    st = st.Remove(0, 1) & "  "
                    i = st.IndexOf("/")
                    s1 = Strings.Left(st, i)

                    st = st.Remove(0, i + 1) & "                   　  "
                    i = st.IndexOf("#")
                    s2 = Strings.Left(st, i)
                    st = st.Remove(0, i) & "                    　 "
                    at = at + 2
                    If s1 = "0" Then
                        g3.DrawString("0", fonttype1, Brushes.Black, xx + at, yy)
                        at = at + 15
                        ct = ct + 1
                    Else
                        If s2 = "1" Then
                            g3.DrawString(s1, fonttype1, Brushes.Black, xx + at, yy)
                            at = at + s1.Length * 15
                            ct = ct + s1.ToString.Length

                        Else
                            If s1.ToString.Length < s2.ToString.Length Then
                                hh = (s2.ToString.Length - s1.ToString.Length) * 7
                                ixx = xx + at + 5
                                l = 0
                                lu = 0
                                ll = 0
                                zz = 0
                                mm = 0
                                For ik = 0 To s1.Length - 1
                                    If s1.Substring(ik, 1) = "√" Then
                                        g3.DrawString("√", fonttype1, Brushes.Black, ixx + hh, yy - 12)
                                        lu = ixx + 15 + 5
                                        ixx = ixx + 15 + 2
                                        l = 6
                                        zz = 2
                                    ElseIf s1.Substring(ik, 1) = "Æ" Then
                                        g3.DrawString("+", fonttype1, Brushes.Black, ixx + hh, yy - 14)
                                        g3.DrawString("-", fonttype1, Brushes.Black, ixx + hh, yy - 4)
                                        ixx = ixx + 14
                                    ElseIf s1.Substring(ik, 1) = "^" Then
                                        g3.DrawString("2", fonttype2, Brushes.Black, ixx + hh + 4, yy - 12)
                                        ixx = ixx + 10
                                    ElseIf (s1.Substring(ik, 1) >= "a" And s1.Substring(ik, 1) <= "z") Then
                                        g3.DrawString(s1.Substring(ik, 1), fonttype3, Brushes.Black, ixx + hh, yy - 12 - 5 + 2)
                                        ixx = ixx + 14
                                    Else
                                        g3.DrawString(s1.Substring(ik, 1), fonttype1, Brushes.Black, ixx + hh, yy - 12)
                                        ixx = ixx + 14
                                    End If
                                    If l = 6 Then
                                        If s1.Substring(ik, 1) = "+" Or s1.Substring(ik, 1) = "-" Then
                                            mm = ixx + 5 - 14
                                        End If
                                    End If
                                Next
                                ' When the numerator is shorter and holds a root, the overline
                                ' runs from lu to mm (or to ixx + 5 without a sign), with both
                                ' ends shifted by the centering offset hh.
                                If l = 6 Then g3.DrawLine(pen1b, lu + hh, yy - 11, If(mm > 0, mm, ixx + 5) + hh, yy - 11)
                                ' The denominator loop here only distinguishes lowercase letters
                                ' from other characters and keeps every character at yy + 11.
                                For ik = 0 To s2.Length - 1
                                    If (s2.Substring(ik, 1) >= "a" And s2.Substring(ik, 1) <= "z") Then
                                        g3.DrawString(s2.Substring(ik, 1), fonttype3, Brushes.Black, xx + at + 5 + (15) * ik, 23 + yy - 12 - 5 + 2)
                                    Else
                                        g3.DrawString(s2.Substring(ik, 1), fonttype1, Brushes.Black, xx + at + 5 + (15) * ik, 23 + yy - 12)
                                    End If
                                Next
                                ct2 = s2.ToString.Length * 13 + 5
                                g3.DrawLine(pen1b, xx + at + 5, 25 + yy - 12, xx + at + ct2 + 13, 25 + yy - 12)
                                at = at + ct2 + 7 + 5

                                ct = ct + s2.ToString.Length + 1
                            Else
                                hh = (s1.ToString.Length - s2.ToString.Length) * 7
                                ixx = xx + at + 5
                                l = 0
                                lu = 0
                                ll = 0
                                zz = 0
                                mm = 0
                                For ik = 0 To s1.Length - 1
                                    If s1.Substring(ik, 1) = "√" Then
                                        g3.DrawString("√", fonttype1, Brushes.Black, ixx, yy - 12)
                                        lu = ixx + 15 + 5
                                        ixx = ixx + 15 + 2
                                        l = 6
                                        zz = 2
                                    ElseIf s1.Substring(ik, 1) = "Æ" Then
                                        g3.DrawString("+", fonttype1, Brushes.Black, ixx, yy - 14)
                                        g3.DrawString("-", fonttype1, Brushes.Black, ixx, yy - 4)
                                        ixx = ixx + 14
                                    ElseIf s1.Substring(ik, 1) = "^" Then
                                        g3.DrawString("2", fonttype2, Brushes.Black, ixx + 4, yy - 12)
                                        ixx = ixx + 10
                                    ElseIf (s1.Substring(ik, 1) >= "a" And s1.Substring(ik, 1) <= "z") Then
                                        g3.DrawString(s1.Substring(ik, 1), fonttype3, Brushes.Black, ixx, yy - 12 - 5 + 2)
                                        ixx = ixx + 14
                                    Else
                                        g3.DrawString(s1.Substring(ik, 1), fonttype1, Brushes.Black, ixx, yy - 12)
                                        ixx = ixx + 14
                                    End If
                                    If l = 6 Then
                                        If s1.Substring(ik, 1) = "+" Or s1.Substring(ik, 1) = "-" Then
                                            mm = ixx + 5 - 14
                                        End If
                                    End If
                                Next

                                If l = 6 Then
                                    ll = ixx + 5
                                    If ll > mm And mm > 0 Then
                                        g3.DrawLine(pen1b, lu, yy - 11, mm, yy - 11)
                                    Else
                                        g3.DrawLine(pen1b, lu, yy - 11, ll, yy - 11)
                                    End If
                                End If
                                For ik = 0 To s2.Length - 1
                                    If (s2.Substring(ik, 1) >= "a" And s2.Substring(ik, 1) <= "z") Then
                                        g3.DrawString(s2.Substring(ik, 1), fonttype3, Brushes.Black, xx + at + 5 + hh + zz + 15 * ik, 23 + yy - 12 - 5 + 2)
                                    Else
                                        g3.DrawString(s2.Substring(ik, 1), fonttype1, Brushes.Black, xx + at + 5 + hh + zz + 15 * ik, 23 + yy - 12)
                                    End If
                                Next
                                ' The bar and the advance are computed as in gyou2: 14 pixels per
                                ' numerator character plus 5, widened by l when the numerator has
                                ' a root.
                                ct2 = s1.ToString.Length * 14 + 5
                                g3.DrawLine(pen1b, xx + at + 5, 25 + yy - 12, xx + at + ct2 + 7 + l, 25 + yy - 12)

                                at = at + ct2 + 7 + 5 + l - 5

                                ct = ct + s1.ToString.Length + 1
                            End If

                        End If

                    End If
                Else
                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + at, yy)
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        at = at + 14
                        ct = ct + 1
                    ElseIf Strings.Left(st, 1) = "°" Then
                        at = at + 12
                        ct = ct + 2

                    Else
                        at = at + 14 + 14
                        ct = ct + 2
                    End If
                End If
            End If
            If ct >= su * 2 Or at > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + at, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                hh = at
                ct = 0
                yy = yy + yy1
                at = 0
            End If
            st = st.Remove(0, 1)
        Next

        gt.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Runs the same per-character advance rules as gyou2 without drawing on the page. It returns
    ''' kugiten, the horizontal offset at the last comma it passed. The width steps must stay in
    ''' step with gyou2, or the returned offset will not match where gyou2 actually draws the comma.
    ''' </summary>
    Public Function GyouItiEnd(xx As Integer, yy As Integer, st As String, su As Integer) As Integer '文字サイズ　小で台形表示
        Dim i, ii, yy1, ll, lu, l, hh As Integer, at, mm, ct, zz, jj, ixx, yyy As Integer
        Dim ii1 As Integer
        ' Holds 0 until a comma is seen, so a string without commas returns 0.
        Dim kugiten As Integer
        Dim s1, s2, s4, s3, s0 As String
        Dim img As New Bitmap(50, 100)
        Dim gt As Graphics = Graphics.FromImage(img)
        Dim ct2 As Integer
        Dim iimax As Integer

        Dim hyou As Boolean = False
        yy1 = 40
        yy = 12 + yy
        at = 0
        ct = 0
        iimax = st.Length
        For ii = 1 To iimax
            If Strings.Left(st, 1) = "Þ" Then
                hyou = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                hyou = False
            Else
                ' Lowercase letters add 22 pixels for m and w and 15 for others, matching gyou2 so
                ' the measured offsets agree.
                If (Strings.Left(st, 1) >= "a" And Strings.Left(st, ii) < "{") Then
                    If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                        at = at + 22
                    Else
                        at = at + 15
                    End If
                    ct = ct + 1
                Else
                    ' A comma records the current offset, then adds width and count like any
                    ' half-width character.
                    If Strings.Left(st, 1) = "," Then
                        kugiten = at
                        at = at + 14
                        ct = ct + 1
                    ElseIf Strings.Left(st, 1) = "$" Then
                        ' $ segments are cut and padded exactly as gyou2 does; only the width and
                        ' count change.
                        st = st.Remove(0, 1) & "   "
                        i = st.IndexOf("$")
                        s1 = Strings.Left(st, i)
                        s2 = ""
                        For ix = 1 To s1.Length + 2
                            s2 = s2 & " "
                        Next
                        st = st.Remove(0, i) & s2
                        at = at + s1.Length * 32
                        ct = ct + s1.Length

                    ElseIf Strings.Left(st, 1) = "Ò" Then
                        at = at + 12
                        ct = ct + 1


                    ElseIf Strings.Left(st, 1) = "Ó" Then
                        at = at + 12
                        ct = ct + 1


                    ElseIf Strings.Left(st, 1) = "~" Then
                        at = at + 12
                        ct = ct + 1

                    ElseIf Strings.Left(st, 1) = "¡" Then
                        at = at + 12
                        ct = ct + 1

                    ElseIf Strings.Left(st, 1) = "Í" Then
                        ' The scratch glyph is rendered but not placed anywhere, so only the at
                        ' and ct updates affect the result.
                        gt.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        gt.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                        at = at + 11
                        ct = ct + 1
                    ElseIf Strings.Left(st, 1) = "Ì" Then
                        gt.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        gt.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                        at = at + 14 - 5 + 3
                        ct = ct + 1
                    ElseIf Strings.Left(st, 1) = "Ú" Then
                        gt.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        gt.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                        at = at + 11
                        ct = ct + 1
                    ElseIf Strings.Left(st, 1) = "Ù" Then
                        gt.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        gt.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                        at = at + 14 - 5 + 3
                        ct = ct + 1

                    ElseIf Strings.Left(st, 1) = "&" Then
                        ' Root segments add 19 for the sign and the same per-character advances as
                        ' gyou2's radicand loop, without drawing the overline.
                        st = st.Remove(0, 1) & "   "
                        i = st.IndexOf("&")
                        s1 = Strings.Left(st, i)
                        s2 = ""
                        For ix = 1 To s1.Length + 2
                            s2 = s2 & " "
                        Next
                        st = st.Remove(0, i) & s2
                        at = at + 19
                        ct = ct + 1
                        s3 = s1
                        For ix = 1 To s1.Length
                            If (Strings.Left(s3, 1) >= "a" And Strings.Left(s3, ii) < "{") Then
                                If Strings.Left(s3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                    at = at + 18
                                Else
                                    at = at + 18
                                End If
                                ct = ct + 1
                            Else
                                If Strings.Left(s3, 1) = "^" Then
                                    at = at + 10
                                    ct = ct + 1

                                ElseIf (Strings.Left(s3, 1) >= "'" And Strings.Left(s3, 1) < ":") Then
                                    at = at + 15
                                    ct = ct + 1
                                Else
                                    at = at + 23
                                    ct = ct + 1
                                End If
                            End If
                            s3 = s3.Remove(0, 1)
                        Next


                    ElseIf Strings.Left(st, 1) = "@" Then
                        st = st.Remove(0, 1) & "   "
                        i = st.IndexOf("@")
                        s1 = Strings.Left(st, i)
                        s2 = ""
                        For ix = 1 To s1.Length + 2
                            s2 = s2 & " "
                        Next
                        st = st.Remove(0, i) & s2
                        at = at + s1.Length * 16
                        ct = ct + s1.Length

                    ElseIf Strings.Left(st, 1) = "¢" Then
                        st = st.Remove(0, 1) & "   "
                        i = st.IndexOf("¢")
                        s1 = Strings.Left(st, i)
                        s2 = ""
                        For ix = 1 To s1.Length + 2
                            s2 = s2 & " "
                        Next
                        st = st.Remove(0, i) & s2
                        ' The arc size choice has no effect here because nothing is drawn; only
                        ' the 16-pixel per-character width counts.
                        If s1.Length = 2 Then
                        Else
                        End If
                        at = at + s1.Length * 16
                        ct = ct + s1.Length
                    ElseIf Strings.Left(st, 1) = "Æ" Then
                        at = at + 17
                        ct = ct + 1
                    ElseIf Strings.Left(st, 1) = "^" Then
                        at = at + 12
                        ct = ct + 1

                    ElseIf Strings.Left(st, 1) = "Ò" Then
                        at = at + 12
                        ct = ct + 1
                    ElseIf Strings.Left(st, 1) = "Ó" Then
                        at = at + 12
                        ct = ct + 1


                    ElseIf Strings.Left(st, 1) = "#" Then ' 分数の処理
                        st = st.Remove(0, 1) & "  "
                        i = st.IndexOf("/")
                        s1 = Strings.Left(st, i)

                        st = st.Remove(0, i + 1) & "                   　  "
                        i = st.IndexOf("#")
                        s2 = Strings.Left(st, i)
                        st = st.Remove(0, i) & "                    　 "
                        at = at + 2
                        If s1 = "0" Then
                            at = at + 15
                            ct = ct + 1
                        Else
                            If s2 = "1" Then
                                at = at + s1.Length * 15
                                ct = ct + s1.ToString.Length

                            Else
                                If s1.ToString.Length < s2.ToString.Length Then
                                    hh = (s2.ToString.Length - s1.ToString.Length) * 7
                                    ixx = xx + at + 5
                                    l = 0
                                    lu = 0
                                    ll = 0
                                    zz = 0
                                    mm = 0
                                    For ik = 0 To s1.Length - 1
                                        If s1.Substring(ik, 1) = "√" Then
                                            lu = ixx + 15 + 5
                                            ixx = ixx + 15 + 2
                                            l = 6
                                            zz = 2
                                            ii1 = ixx
                                            jj = s1.Length - s1.IndexOf("√")
                                        ElseIf s1.Substring(ik, 1) = "Æ" Then
                                            ixx = ixx + 14
                                        ElseIf s1.Substring(ik, 1) = "^" Then
                                            ixx = ixx + 10
                                        ElseIf (s1.Substring(ik, 1) >= "a" And s1.Substring(ik, 1) <= "z") Then
                                            ixx = ixx + 14
                                        Else
                                            ixx = ixx + 14
                                        End If
                                        If l = 6 Then
                                            If s1.Substring(ik, 1) = "+" Or s1.Substring(ik, 1) = "-" Then
                                                mm = ixx + 5 - 14
                                            End If
                                        End If
                                    Next
                                    If s1.IndexOf("√") > 0 Then
                                    End If
                                    For ik = 0 To s2.Length - 1
                                        If (s2.Substring(ik, 1) >= "a" And s2.Substring(ik, 1) <= "z") Then
                                        ElseIf s2.Substring(ik, 1) = "^" Then
                                        ElseIf s2.Substring(ik, 1) = "ß" Then
                                            hyou = True
                                        ElseIf s2.Substring(ik, 1) = "á" Then
                                            hyou = True
                                        Else
                                            If hyou = False Then
                                            Else
                                            End If
                                        End If
                                    Next
                                    ct2 = s2.ToString.Length * 13 + 5


                                    ' Shorter numerator: at grows by the denominator-based bar
                                    ' width plus 12, as in gyou2.
                                    at = at + ct2 + 7 + 5

                                    ct = ct + s2.ToString.Length + 1
                                Else
                                    hh = (s1.ToString.Length - s2.ToString.Length) * 7
                                    ixx = xx + at + 5
                                    l = 0
                                    lu = 0
                                    ll = 0
                                    zz = 0
                                    mm = 0
                                    For ik = 0 To s1.Length - 1
                                        If s1.Substring(ik, 1) = "√" Then
                                            lu = ixx + 15 + 5
                                            ixx = ixx + 15 + 2
                                            l = 6
                                            zz = 2
                                        ElseIf s1.Substring(ik, 1) = "Æ" Then
                                            ixx = ixx + 14
                                        ElseIf s1.Substring(ik, 1) = "^" Then
                                            ixx = ixx + 10
                                        ElseIf (s1.Substring(ik, 1) >= "a" And s1.Substring(ik, 1) <= "z") Then
                                            ixx = ixx + 14
                                        Else
                                            ixx = ixx + 14
                                        End If
                                        If l = 6 Then
                                            If s1.Substring(ik, 1) = "+" Or s1.Substring(ik, 1) = "-" Then
                                                mm = ixx + 5 - 14
                                            End If
                                        End If
                                    Next

                                    If l = 6 Then
                                        ll = ixx + 5
                                        If ll > mm And mm > 0 Then
                                        Else
                                        End If
                                    End If
                                    For ik = 0 To s2.Length - 1
                                        If (s2.Substring(ik, 1) >= "a" And s2.Substring(ik, 1) <= "z") Then
                                        ElseIf s2.Substring(ik, 1) = "^" Then
                                        ElseIf s2.Substring(ik, 1) = "ß" Then
                                            hyou = True
                                        ElseIf s2.Substring(ik, 1) = "á" Then
                                            hyou = True
                                        Else
                                            If hyou = False Then
                                            Else
                                            End If
                                        End If
                                    Next
                                    ct2 = s1.ToString.Length * 14 + 5

                                    ' Longer or equal numerator: at grows by the numerator-based
                                    ' bar width, plus l when a root is present.
                                    at = at + ct2 + 7 + 5 + l - 5

                                    ct = ct + s1.ToString.Length + 1
                                End If

                            End If
                        End If
                    Else
                        ' Half-width characters add 14, the degree sign 12, and full-width
                        ' characters 28, so commas counted above line up with gyou2's default
                        ' spacing.
                        If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                            at = at + 14
                            ct = ct + 1
                        ElseIf Strings.Left(st, 1) = "°" Then
                            at = at + 12
                            ct = ct + 2

                        Else
                            at = at + 14 + 14
                            ct = ct + 2
                        End If
                    End If
                End If
            End If
            ' On wrap at returns to 0 but kugiten does not, so the value returned is measured from
            ' the start of whichever wrapped line held the last comma.
            If ct >= su * 2 Or at > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                hh = at
                ct = 0
                yy = yy + yy1
                at = 0
            End If
            st = st.Remove(0, 1)
        Next
        ' Assigning to the function name sets the return value; the disposal lines after it still
        ' run before the function exits.
        GyouItiEnd = kugiten

        gt.Dispose()
        img.Dispose()
    End Function
    ''' <summary>
    ''' Picks the font set, copies the problem and answer strings from Form104, clears the page,
    ''' lays out eight numbered rows with gyou2, and shows the page in PictureBox1. The font choice
    ''' has to come first, because gyou2 reads fonttype1 to fonttype3.
    ''' </summary>
    Private Sub Form108_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' A checked RadioButton1 on Form104 selects the bold fonts for normal text, small digits,
        ' italic letters and titles; otherwise the regular ones.
        If Form104.RadioButton1.Checked = True Then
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
        Dim x, x1 As Integer
        ' Copies slots 0 through 8 of each array; slot 0 is copied although the drawing loop below
        ' starts at 1.
        For ii = 0 To 8
            mondai(ii) = Form104.mondai(ii)
            moniti(ii) = Form104.moniti(ii)
            monstkota0(ii) = Form104.monstkota0(ii)
            monstkota1(ii) = Form104.monstkota1(ii)
            monstkota2(ii) = Form104.monstkota2(ii)
            monkotas(ii) = Form104.monkotas(ii)
        Next
        ' The white fill makes the page opaque, so the printed and copied image has a white
        ' background rather than transparency.
        g.FillRectangle(Brushes.White, 0, 0, 1310, 1940)
        x = 0
        ' Row ii sits at y = 50 x (ii - 1), so row 1 is at 0 and row 8 at 350. The problem starts
        ' at x = 0 and its answer at x = 400, each with a 30-unit line budget (60 half-width units
        ' or 810 pixels).
        For ii = 1 To 8
            ' Single-digit numbers get a leading space, so " 1. " lines up with a two-digit "10. "
            ' prefix.
            If ii.ToString.Length = 1 Then
                gyou2(0, 50 * (ii - 1) + x, " " & ii.ToString & ". " & mondai(ii), 30)
                gyou2(400, 50 * (ii - 1) + x, monkotas(ii), 30)
            Else
                gyou2(0, 50 * (ii - 1) + x, ii.ToString & ". " & mondai(ii), 30)
                gyou2(400, 50 * (ii - 1) + x, monkotas(ii), 30)
            End If

        Next
        ' The PictureBox shows the same bitmap g draws on, and printing and the clipboard copy
        ' read it from here.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then copies the displayed page image to the clipboard if one is set.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim btn As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)

        '何が選択されたか調べる 
        If btn = DialogResult.Yes Then
            'PictureBoxコントロールのイメージをクリップボードに入れる
            With PictureBox1
                'PictureBoxコントロールにイメージがセットされているか調べる 
                If .Image IsNot Nothing Then
                    'イメージをクリップボードにコピーする 
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With

            ' This confirmation is shown whenever the user answered Yes, even if the image was
            ' Nothing and nothing was copied.
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

End Class
