' Draws a worksheet of nineteen numbered entries into a bitmap for printing or copying. On load
' the form reads text arrays from Form105, picks a bold or regular font set, and calls gyou2 per
' line; gyou2 turns marker characters into fractions, roots, superscripts and tall brackets and
' wraps lines onto the shared Graphics g over img. PictureBox1 then shows img, and printing and
' copying both work from that image. GyouItiEnd repeats gyou2's width arithmetic without drawing;
' gyou23 and kakko draw onto img3 through g3. The fonttype fields stay Nothing until the load
' handler sets them.
Imports System.Text
Imports System.Drawing.Printing

Public Class Form106
    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS; the layout routines compare this with the
    ''' character count, so a character giving 1 byte is treated as half-width and one giving 2
    ''' bytes as full-width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is larger than its
    ''' length; for "abcde" and 2 it returns "de", and a negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        'nullや長さ0は想定していない
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(stTarget.Length - iLength)
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength exceeds its length;
    ''' for "abcde" and 2 it returns "ab", and a negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        'nullや長さ0は想定していない
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(0, iLength)
        End If
    End Function
    Private memoryImage As Bitmap

    ''' <summary>
    ''' Prints whatever PictureBox1 shows: the print dialog picks the printer, the page-setup dialog
    ''' adjusts the same PrintDocument, and pd_PrintPage draws the image once Print runs.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim pd As New PrintDocument()
        ' イベントハンドラを追加
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        '[プリント]ダイアログを作成
        Dim pdlg As New PrintDialog()
        pdlg.Document = pd
        '[ページ設定]ダイアログを作成
        Dim psdlg As New PageSetupDialog()
        ' プリントするドキュメント
        psdlg.Document = pd

        ' PageSettings margins are in hundredths of an inch, so 150 preloads 1.5-inch margins on
        ' every side before the page-setup dialog opens; the user can still change them there.
        psdlg.PageSettings.Margins.Top = 150
        psdlg.PageSettings.Margins.Bottom = 150
        psdlg.PageSettings.Margins.Right = 150
        psdlg.PageSettings.Margins.Left = 150

        ' Printing happens only when both dialogs return OK; cancelling either one skips Print and
        ' falls through to the disposals.
        If pdlg.ShowDialog() = DialogResult.OK Then
            'ページ設定画面の表示
            If psdlg.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        Else
        End If
        ' The dialogs and the document are disposed on every path, and a new PrintDocument is
        ' built on each click, so nothing from one print carries over to the next.
        psdlg.Dispose()
        pdlg.Dispose()
        pd.Dispose()

    End Sub
    ''' <summary>
    ''' Arrays of 121 slots each; Form106_Load fills only indices 0 through 19 from Form105, and the
    ''' layout reads mondai and monkotas at indices 1 through 19.
    ''' </summary>
    Public moniti(120) As Integer
    Public monkotas(120), mondai(120), monstkota0(120), monstkota1(120), monstkota2(120) As String
    ''' <summary>
    ''' Draws all of PictureBox1.Image on one page, anchored at the top-left corner of the margin
    ''' bounds; the image must already be set, since its Width and Height are read without a Nothing
    ''' check.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)

        ' The image is scaled to fit the margin bounds, keeping its own proportions.
        Dim rect As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' The smaller ratio wins so neither side overflows; for margin bounds 650×900 and a
        ' 1300×1940 image the ratios are 0.5 and about 0.464, so the image is drawn about 603×900.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        e.Graphics.DrawImage(PictureBox1.Image, rect)
        ' Only one page is produced per print job.
        e.HasMorePages = False

    End Sub


    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the sheet that Form106_Load draws on through g and then hands to PictureBox1; gyou2
    ''' and gkakko both draw through this g.
    ''' </summary>
    Dim img As New Bitmap(1300, 1940), g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600), g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 with its Graphics g3 is the target of kakko and gyou23, separate from the sheet shown
    ''' in PictureBox1.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600), g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600), pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Candidate fonts; the layout code draws mostly through fonttype1 to fonttype3, which
    ''' Form106_Load points at either the bold or the regular members of this list.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23), fnts As New Font("ＭＳ Ｐ明朝", 16), fnt As New Font("ＭＳ 明朝", 20), fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold), fntTaitol1 As New Font("ＭＳ 明朝", 40), fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold), fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic), fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic), fntc As New Font("Times New Roman", 26), fntcc As New Font("Times New Roman", 22, FontStyle.Italic), fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic), fntg As New Font("ＭＳ 明朝", 16), fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic), fntge As New Font("Times New Roman", 16, FontStyle.Italic), fnt1 As New Font("ＭＳ Ｐゴシック", 20), fntt As New Font("ＭＳ Ｐゴシック", 12), fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold), fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    Dim pen1b As New Pen(Color.Black, 1), pen2b As New Pen(Color.Black, 2), pen3b As New Pen(Color.Black, 3), pen4b As New Pen(Color.Black, 4), hpen As New Pen(Color.Black, 1), npen As New Pen(Color.Black, 1), pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random()
    ''' <summary>
    ''' Nothing until Form106_Load runs, so calling gyou2 or gyou23 earlier would pass DrawString a
    ''' Nothing font.
    ''' </summary>
    Dim fonttype1, fonttype2, fonttype3, fonttype4 As Font
    ''' <summary>
    ''' Draws a "{" onto a 30×60 white scratch bitmap and stretches it onto g3 as a 30-pixel-wide,
    ''' bai-pixel-tall copy placed 10 px left of and 13 px above (xx, yy); a larger bai gives a
    ''' taller brace, and the white background is stretched with it.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)

        Dim img As Bitmap, g As Graphics
        img = New Bitmap(30, 60)
        g = Graphics.FromImage(img) '新しいGraphicsオブジェクトの作成 ()
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Stretching is what sizes the brace: with bai = 150 the 60-pixel glyph cell is drawn 2.5
        ' times as tall.
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()


    End Sub
    ''' <summary>
    ''' Same as kakko, but the stretched brace lands on the sheet img through the field g;
    ''' Form106_Load uses it to open each entry's brace.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)

        Dim img As Bitmap, g As Graphics
        img = New Bitmap(30, 60)
        g = Graphics.FromImage(img) '新しいGraphicsオブジェクトの作成 ()
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The local g declared above shadows the field, so Me.g is needed to reach the sheet; an
        ' unqualified g here would draw the scratch bitmap onto itself.
        Me.g.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()


    End Sub
    ''' <summary>
    ''' Lays out st from (xx, yy + 12), one character or marked token per pass: hp is the pen offset
    ''' in pixels from xx on the current line and gp a width count in half-width units. Markers
    ''' switch to special drawing: runs between paired "$", "@" or "¢", a root between paired
    ''' "&amp;", a fraction "#numerator/denominator#", superscripts, tall brackets and a
    ''' plus-over-minus sign; anything else is drawn as it is.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim imgT As Bitmap, gT As Graphics
        imgT = New Bitmap(50, 100)
        gT = Graphics.FromImage(imgT) '新しいGraphicsオブジェクトの作成 ()
        Dim mFlg As Boolean = False

        ' row is the line pitch in pixels; hp and gp are reset to 0 at each wrap, so they describe
        ' the current line only.
        Dim row As Integer = 40
        ' After this shift, items drawn at yy - 12 (raised exponents, fraction numerators) start
        ' at the caller's yy.
        yy = 12 + yy
        Dim hp = 0
        Dim gp = 0
        Dim nb = 0
        Dim nb3, kp, n2, i, jp, lz As Integer
        Dim bp, bp2 As String
        Dim tp, rp, sp As String
        Dim spp, spp2, spw, kakkop, sqp As Integer
        ' The upper bound is read once from the original length, and every pass ends by removing
        ' the first character at the bottom of the loop; tokens that swallow several characters in
        ' one pass append spaces so st keeps enough characters for the passes still to come, and
        ' those spaces are drawn as blanks.
        For r As Integer = 1 To st.Length
            ' "Þ" sets and "Ý" clears mFlg without drawing or advancing; while it is set, plain
            ' characters in a fraction's denominator are drawn 4 px lower than usual.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then mFlg = True : GoTo tugi

            If Microsoft.VisualBasic.Left(st, 1) = "Ý" Then mFlg = False : GoTo tugi

            ' Characters passing this range test are drawn in fonttype3 4 px above the baseline;
            ' "m" and "w" advance 22 px, other such letters 15 px, and each counts as one
            ' half-width unit.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, r) < "{" Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + hp, yy - 6 + 2)

                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    hp = hp + 22

                Else
                    hp = hp + 15
                End If

                gp = gp + 1
                GoTo tugi
            End If

            ' Text between two "$" marks is drawn as one run in the italic fnti font and advances
            ' 32 px per character, twice the 16 px of an "@" run.
            If Microsoft.VisualBasic.Left(st, 1) = "$" Then '正誤問題のリスト20191104
                ' Trace for "$ab$x": dropping the opening mark and padding gives "ab$x   ", so kp
                ' = 2 and rp = "ab"; removing rp leaves "$x   " plus four spaces, and the bottom
                ' of the loop then drops the closing "$". Each opening mark needs a closing one
                ' later in st.
                st = st.Remove(0, 1) + "   "
                kp = st.IndexOf("$")
                rp = Microsoft.VisualBasic.Left(st, kp)
                tp = ""

                For i = 1 To rp.Length + 2
                    tp = tp + " "
                Next
                st = st.Remove(0, kp) + tp
                g.DrawString(rp, fnti, Brushes.Black, xx + hp + 3, yy)
                hp = hp + rp.Length * 32
                gp = gp + rp.Length
                GoTo tugi
            End If
            ' "Ò" and "Ó" draw a raised 2 or 3 at yy - 12 in the smaller fonttype2, advancing 12
            ' px and one half-width unit.
            If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then '2乗は4/   20181106
                g.DrawString("2", fonttype2, Brushes.Black, xx + hp + 3, yy - 12)
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then '3乗は5/   20181106
                g.DrawString("3", fonttype2, Brushes.Black, xx + hp + 3, yy - 12)
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If

            ' "~" and "¡" draw a 3 or 4 at the baseline instead of raised, with the same 12-pixel
            ' advance.
            If Microsoft.VisualBasic.Left(st, 1) = "~" Then '3乗は5/   20181106
                g.DrawString("3", fonttype2, Brushes.Black, xx + hp + 3, yy)
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "¡" Then '4乗は6/   20181106
                g.DrawString("4", fonttype2, Brushes.Black, xx + hp + 3, yy)
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If

            ' Each bracket marker draws its glyph onto the 50×100 scratch imgT, cleared to white
            ' first so the previous glyph is gone, then stretches it to 50×200 on the sheet for a
            ' double-height bracket; the white fill is stretched too and covers that whole 50×200
            ' area.
            If Microsoft.VisualBasic.Left(st, 1) = "Í" Then '(
                gT.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gT.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                ' Opening brackets sit 5 px right of hp and advance 11 px; closing ones sit 3 px
                ' right and advance 12 px (14 - 5 + 3).
                g.DrawImage(imgT, xx + hp + 5, yy - 12, 50, 200)
                hp = hp + 11
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ì" Then ')
                gT.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gT.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(imgT, xx + hp + 3, yy - 12, 50, 200)
                hp = hp + 14 - 5 + 3
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ú" Then '{
                gT.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gT.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(imgT, xx + hp + 5, yy - 12, 50, 200)
                hp = hp + 11
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ù" Then '}
                gT.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gT.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(imgT, xx + hp + 3, yy - 12, 50, 200)
                hp = hp + 14 - 5 + 3
                gp = gp + 1
                GoTo tugi
            End If

            ' A root runs between two "&": the √ sign in fnt takes 19 px, then each enclosed
            ' character is drawn and advanced by its own rule, and finally an overline is drawn at
            ' yy + 1.
            If Microsoft.VisualBasic.Left(st, 1) = "&" Then 'ルート  20220922
                st = st.Remove(0, 1) + "   "
                kp = st.IndexOf("&")
                rp = Microsoft.VisualBasic.Left(st, kp)
                tp = ""

                For i = 1 To rp.Length + 2
                    tp = tp + " "
                Next
                st = st.Remove(0, kp) + tp
                g.DrawString("√", fnt, Brushes.Black, xx + hp + 3, yy)
                hp = hp + 19
                gp = gp + 1

                sp = rp
                For i = 1 To rp.Length
                    ' Inside a root every letter advances 18 px whatever the letter, and "^" gives
                    ' a small 2 in fntt with a 10-pixel advance.
                    If Microsoft.VisualBasic.Left(sp, 1) >= "a" And Microsoft.VisualBasic.Left(sp, r) < "{" Then
                        g.DrawString(Microsoft.VisualBasic.Left(sp, 1), fonttype3, Brushes.Black, xx + hp, yy - 6 + 3)

                        If Microsoft.VisualBasic.Left(sp, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            hp = hp + 18
                        Else
                            hp = hp + 18
                        End If

                        gp = gp + 1

                    Else
                        If Microsoft.VisualBasic.Left(sp, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, xx + hp, yy)
                            hp = hp + 10
                            gp = gp + 1
                        Else
                            ' Other enclosed characters sit 1 px below the plain-text baseline;
                            ' those from "'" through "9" by string comparison advance 15 px,
                            ' everything else 23 px.
                            If Microsoft.VisualBasic.Left(sp, 1) >= "'" And Microsoft.VisualBasic.Left(sp, 1) < ":" Then '1,2,3,(,），, ｡ 1行 ", ", 1, ". " のときは
                                g.DrawString(Microsoft.VisualBasic.Left(sp, 1), fonttype1, Brushes.Black, xx + hp, yy - 6 + 7)
                                hp = hp + 15
                                gp = gp + 1
                            Else
                                g.DrawString(Microsoft.VisualBasic.Left(sp, 1), fonttype1, Brushes.Black, xx + hp, yy - 6 + 7)
                                hp = hp + 23
                                gp = gp + 1
                            End If
                        End If
                    End If

                    sp = sp.Remove(0, 1)
                Next
                ' The overline ends 5 px past the pen position and starts rp.Length * 16 - 10 px
                ' before it; for rp = "2" it runs from hp - 6 to hp + 5, counted from xx.
                g.DrawLine(pen1b, xx + hp - rp.Length * 16 + 10, yy + 1, xx + hp + 5, yy + 1)
                GoTo tugi
            End If
            ' Text between two "@" is drawn as one run in fonttype1 and advances 16 px per
            ' character, with the same padding as the "$" case.
            If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                kp = st.IndexOf("@")
                rp = Microsoft.VisualBasic.Left(st, kp)
                tp = ""

                For i = 1 To rp.Length + 2
                    tp = tp + " "
                Next
                st = st.Remove(0, kp) + tp
                g.DrawString(rp, fonttype1, Brushes.Black, xx + hp + 3, yy)
                hp = hp + rp.Length * 16
                gp = gp + rp.Length
                GoTo tugi
            End If
            ' Text between two "¢" is drawn like an "@" run and gets an arc above it.
            If Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                kp = st.IndexOf("¢")
                rp = Microsoft.VisualBasic.Left(st, kp)
                tp = ""

                For i = 1 To rp.Length + 2
                    tp = tp + " "
                Next
                st = st.Remove(0, kp) + tp
                g.DrawString(rp, fonttype1, Brushes.Black, xx + hp + 3, yy)
                ' The arc is 24 px wide for a two-character run and 36 px otherwise; starting at
                ' 185° and sweeping 170°, it is the upper half of a 10-pixel-tall ellipse
                ' beginning 8 px into the run at yy - 2.
                If rp.Length = 2 Then
                    g.DrawArc(pen1b, xx + hp + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + hp + 8, yy - 2, 36, 10, 185, 170)

                End If

                hp = hp + rp.Length * 16
                gp = gp + rp.Length
                GoTo tugi
            End If

            ' Builds a plus-minus sign from "+" at yy - 2 and "-" at yy + 8 in one column,
            ' advancing 17 px.
            If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then '±プラスマイナス
                g.DrawString("+", fonttype1, Brushes.Black, xx + hp + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + hp + 3, yy + 8)
                hp = hp + 17
                gp = gp + 1
                GoTo tugi
            End If
            ' "^" draws a small 2 in fonttype2 at the baseline and advances 12 px.
            If Microsoft.VisualBasic.Left(st, 1) = "^" Then '2
                g.DrawString("2", fonttype2, Brushes.Black, xx + hp + 3, yy)
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then '2乗は4/   20181106
                g.DrawString("2", fonttype2, Brushes.Black, xx + hp + 3, yy - 12)
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then '3乗は5/   20181106
                g.DrawString("3", fonttype2, Brushes.Black, xx + hp + 3, yy - 12)
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If


            ' Trace for "#12/5#x": after the leading "#" goes, nb = 2 gives bp = "12"; the
            ' remainder starts "5#x", so nb = 1 gives bp2 = "5"; st is left starting with the
            ' closing "#", which the bottom of the loop removes. The appended spaces keep st long
            ' enough for the passes that remain.
            If Microsoft.VisualBasic.Left(st, 1) = "#" Then '分数 20220914

                st = st.Remove(0, 1) + "  "
                nb = st.IndexOf("/")
                bp = Microsoft.VisualBasic.Left(st, nb)
                st = st.Remove(0, nb + 1) + "                   　  "
                nb = st.IndexOf("#")
                bp2 = Microsoft.VisualBasic.Left(st, nb)
                st = st.Remove(0, nb) + "                    　 "
                hp = hp + 2
                ' A numerator of exactly "0" is drawn alone, with no bar and no denominator.
                If bp = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + hp, yy)
                    hp = hp + 15
                    gp = gp + 1
                    GoTo tugi
                End If
                ' A denominator of exactly "1" prints only the numerator at the baseline, 15 px
                ' per character, with no bar.
                If bp2 = "1" Then
                    g.DrawString(bp, fonttype1, Brushes.Black, xx + hp, yy)
                    hp = hp + bp.Length * 15
                    gp = gp + bp.ToString.Length
                    GoTo tugi
                End If

                ' When the denominator has more characters, the numerator is shifted right by spw
                ' over the bar; otherwise the other branch shifts the denominator instead.
                If bp.ToString.Length < bp2.ToString.Length Then
                    ' Seven pixels per character of difference is half the roughly 14-pixel
                    ' character step; for "1" over "123" the numerator moves 14 px right.
                    spw = (bp2.ToString.Length - bp.ToString.Length) * 7

                    spp = xx + hp + 5
                    spp2 = 0
                    kakkop = 0

                    lz = 0
                    jp = 0
                    kp = 0
                    For n2 = 0 To bp.Length - 1
                        ' A "√" inside the numerator starts a root: sqp records where its radicand
                        ' begins and nb3 counts characters from the sign to the numerator's end,
                        ' which sizes the overline when no "+" or "-" follows.
                        If bp.Substring(n2, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, spp + spw, yy - 12)
                            kakkop = spp + 15 + 5
                            spp = spp + 15 + 2
                            spp2 = 6
                            jp = 2
                            sqp = spp
                            nb3 = bp.Length - bp.IndexOf("√")
                        ElseIf bp.Substring(n2, 1) = "Æ" Then '±プラスマイナス
                            g.DrawString("+", fonttype1, Brushes.Black, spp + spw, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, spp + spw, yy - 4)
                            spp = spp + 14
                        ElseIf bp.Substring(n2, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, spp + spw + 4, yy - 12)
                            spp = spp + 10
                        Else
                            If bp.Substring(n2, 1) >= "a" And bp.Substring(n2, 1) <= "z" Then
                                g.DrawString(bp.Substring(n2, 1), fonttype3, Brushes.Black, spp + spw, yy - 12 - 5 + 2)
                            Else
                                g.DrawString(bp.Substring(n2, 1), fonttype1, Brushes.Black, spp + spw, yy - 12)
                            End If
                            spp = spp + 14
                        End If

                        ' After a root, each "+" or "-" sets kp to 5 px past that sign's left edge
                        ' (its advanced position minus 14, plus 5), so the root's overline stops
                        ' at the last such sign instead of the numerator's end.
                        If spp2 = 6 Then If bp.Substring(n2, 1) = "+" Or bp.Substring(n2, 1) = "-" Then kp = spp + 5 - 14

                    Next
                    If bp.IndexOf("√") >= 0 Then
                        ' The overline runs at yy - 11 from sqp to kp when a sign was found, else
                        ' 15 * nb3 - 7 px; both ends carry the spw shift.
                        g.DrawLine(pen1b, sqp + spw, yy - 11, If(kp > 0, kp + spw, sqp + spw + 15 * nb3 - 7), yy - 11)
                    End If
                    For n2 = 0 To bp2.Length - 1
                        If (bp2.Substring(n2, 1) >= "a" And bp2.Substring(n2, 1) <= "z") Then
                            g.DrawString(bp2.Substring(n2, 1), fonttype3, Brushes.Black, xx + hp + 5 + 15 * n2, 23 + yy - 12 - 5 + 2)
                        ElseIf bp2.Substring(n2, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + hp + 5 + 15 * n2, 23 + yy - 12 + 2)
                        ElseIf bp2.Substring(n2, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + hp + 5 + 15 * n2, 23 + yy - 8)
                            mFlg = True
                            g.DrawLine(pen1b, xx + hp + 15 + 15 * (n2 + 1), 25 + yy - 9, xx + hp + 15 + 15 * (n2 + 1) + 10, 25 + yy - 9)
                        ElseIf bp2.Substring(n2, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + hp + 5 + 15 * n2, 23 + yy - 8)
                            mFlg = True
                            g.DrawLine(pen1b, xx + hp + 15 + 15 * (n2 + 1), 25 + yy - 9, xx + hp + 15 + 15 * (n2 + 1) + 25, 25 + yy - 9)
                        Else
                            If mFlg = False Then
                                g.DrawString(bp2.Substring(n2, 1), fonttype1, Brushes.Black, xx + hp + 5 + 15 * n2, 23 + yy - 12)
                            Else
                                g.DrawString(bp2.Substring(n2, 1), fonttype1, Brushes.Black, xx + hp + 5 + 15 * n2, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' The bar at yy + 13 runs from xx + hp + 5 to xx + hp + i + 13; for a
                    ' three-character denominator i = 44, so the bar is 52 px, hp grows by 56 and
                    ' gp by 4.
                    i = bp2.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + hp + 5, 25 + yy - 12, xx + hp + i + 13, 25 + yy - 12)
                    hp = hp + i + 7 + 5
                    gp = gp + bp2.ToString.Length + 1
                Else
                    spw = (bp.ToString.Length - bp2.ToString.Length) * 7

                    spp = xx + hp + 5
                    spp2 = 0
                    kakkop = 0
                    lz = 0
                    jp = 0
                    kp = 0
                    For n2 = 0 To bp.Length - 1
                        If bp.Substring(n2, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, spp, yy - 12)
                            kakkop = spp + 15 + 5
                            spp = spp + 15 + 2
                            spp2 = 6
                            jp = 2
                        ElseIf bp.Substring(n2, 1) = "Æ" Then '±プラスマイナス
                            g.DrawString("+", fonttype1, Brushes.Black, spp, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, spp, yy - 4)
                            spp = spp + 14
                        ElseIf bp.Substring(n2, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, spp + 4, yy - 12)
                            spp = spp + 10
                        Else
                            If bp.Substring(n2, 1) >= "a" And bp.Substring(n2, 1) <= "z" Then
                                g.DrawString(bp.Substring(n2, 1), fonttype3, Brushes.Black, spp, yy - 12 - 5)
                            Else
                                g.DrawString(bp.Substring(n2, 1), fonttype1, Brushes.Black, spp, yy - 12)
                            End If
                            spp = spp + 14
                        End If

                        If spp2 = 6 Then If bp.Substring(n2, 1) = "+" Or bp.Substring(n2, 1) = "-" Then kp = spp + 5 - 14
                    Next
                    ' With a root in the numerator, the overline at yy - 11 runs from 5 px past
                    ' the sign (kakkop) to the last "+" or "-" after it when one exists, else to 5
                    ' px past the numerator's end.
                    If spp2 = 6 Then
                        lz = spp + 5
                        If lz > kp And kp > 0 Then
                            g.DrawLine(pen1b, kakkop, yy - 11, kp, yy - 11)
                        Else
                            g.DrawLine(pen1b, kakkop, yy - 11, lz, yy - 11)
                        End If

                    End If
                    ' Denominator characters step 15 px from xx + hp + 5 + spw + jp, with letters
                    ' in fonttype3 and the "ß" and "á" root forms handled as in the other branch.
                    For n2 = 0 To bp2.Length - 1
                        If bp2.Substring(n2, 1) >= "a" And bp2.Substring(n2, 1) <= "z" Then
                            g.DrawString(bp2.Substring(n2, 1), fonttype3, Brushes.Black, xx + hp + 5 + spw + jp + 15 * n2, 23 + yy - 12 - 5 + 2)
                        ElseIf bp2.Substring(n2, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + hp + 5 + spw + jp + 15 * n2, 23 + yy - 12 + 2)
                        ElseIf bp2.Substring(n2, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + hp + 5 + spw + jp + 15 * n2, 23 + yy - 8)
                            mFlg = True
                            g.DrawLine(pen1b, xx + hp + 15 + spw + jp + 15 * (n2 + 1), 25 + yy - 9, xx + hp + 15 + spw + jp + 15 * (n2 + 1) + 10, 25 + yy - 9)
                        ElseIf bp2.Substring(n2, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + hp + 5 + spw + jp + 15 * n2, 23 + yy - 8)
                            mFlg = True
                            g.DrawLine(pen1b, xx + hp + 15 + spw + jp + 15 * (n2 + 1), 25 + yy - 9, xx + hp + 15 + spw + jp + 15 * (n2 + 1) + 25, 25 + yy - 9)
                        Else
                            If mFlg = False Then
                                g.DrawString(bp2.Substring(n2, 1), fonttype1, Brushes.Black, xx + hp + 5 + spw + jp + 15 * n2, 23 + yy - 12)
                            Else
                                g.DrawString(bp2.Substring(n2, 1), fonttype1, Brushes.Black, xx + hp + 5 + spw + jp + 15 * n2, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' Trace for "12" over "5": spw = 7 shifts the 5; i = 2 * 14 + 5 = 33, so the
                    ' bar runs from xx + hp + 5 to xx + hp + 40 and hp grows by 40, or by 46 when
                    ' a root widened the numerator (spp2 = 6).
                    i = bp.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + hp + 5, 25 + yy - 12, xx + hp + i + 7 + spp2, 25 + yy - 12)
                    hp = hp + i + 7 + 5 + spp2 - 5
                    gp = gp + bp.ToString.Length + 1
                End If
                GoTo tugi
            End If
            ' Any character no marker claimed is drawn in fonttype1 at the baseline.
            g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + hp, yy)

            ' Equal character and byte counts mean a single-byte character: 14 px and one unit;
            ' otherwise 28 px and two units, except "°" at 12 px. "A" gives 1 and 1, a kanji 1 and
            ' 2.
            If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                hp = hp + 14
                gp = gp + 1
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                    hp = hp + 12
                Else
                    hp = hp + 28
                End If
                gp = gp + 2
            End If
tugi:

            ' Wraps once the line is full by either measure; with su = 20 that is 40 half-width
            ' units (20 full-width characters) or more than 540 px. Only the pass that crosses the
            ' limit triggers it, so a wide token can reach past that width.
            If gp >= su * 2 Or hp > 27 * su Then
                ' When the next character is a comma or full stop it is drawn at the end of this
                ' line instead of opening the next; the shift below drops the current character,
                ' so the removal at the bottom of the loop then consumes the punctuation, and the
                ' added space keeps the length unchanged.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + hp, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                nb = hp
                gp = 0
                yy = yy + row

                hp = 0
            End If
            ' Consumes the character or closing marker handled in this pass.
            st = st.Remove(0, 1)
        Next
        ' Only the scratch bitmap is released; the sheet and its Graphics stay alive for later
        ' calls.
        gT.Dispose()
        imgT.Dispose()

    End Sub
    ''' <summary>
    ''' Lays out st as gyou2 does but onto img3 through g3. It has no "Þ"/"Ý" markers or mFlg, tests
    ''' letters by their first character only, draws root contents in fntcc and fnt instead of the
    ''' fonttype fonts, and reads no root markers in a fraction's denominator.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim imgT As Bitmap, gT As Graphics
        imgT = New Bitmap(50, 100)
        gT = Graphics.FromImage(imgT) '新しいGraphicsオブジェクトの作成 ()
        Dim row As Integer = 40
        yy = 12 + yy
        Dim hp = 0
        Dim gp = 0
        Dim nb = 0
        Dim kp, n2, i, jp, lz As Integer
        Dim bp, bp2 As String
        Dim tp, rp, sp As String
        Dim spp, spp2, spw, kakkop As Integer
        For r As Integer = 1 To st.Length
            ' Only characters from "a" to "z" by string comparison land here, drawn in fonttype3 4
            ' px up; "m" and "w" take 22 px, others 15.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + hp, yy - 6 + 2)

                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    hp = hp + 22

                Else
                    hp = hp + 15
                End If

                gp = gp + 1
                GoTo tugi
            End If

            If Microsoft.VisualBasic.Left(st, 1) = "$" Then '正誤問題のリスト20191104
                st = st.Remove(0, 1) + "   "
                kp = st.IndexOf("$")
                rp = Microsoft.VisualBasic.Left(st, kp)
                tp = ""

                For i = 1 To rp.Length + 2
                    tp = tp + " "
                Next
                st = st.Remove(0, kp) + tp
                g3.DrawString(rp, fnti, Brushes.Black, xx + hp + 3, yy)
                hp = hp + rp.Length * 32
                gp = gp + rp.Length
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then '2乗は4/   20181106
                g3.DrawString("2", fonttype2, Brushes.Black, xx + hp + 3, yy - 12)
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then '3乗は5/   20181106
                g3.DrawString("3", fonttype2, Brushes.Black, xx + hp + 3, yy - 12)
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If

            If Microsoft.VisualBasic.Left(st, 1) = "~" Then '3乗は5/   20181106
                g3.DrawString("3", fonttype2, Brushes.Black, xx + hp + 3, yy)
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "¡" Then '4乗は6/   20181106
                g3.DrawString("4", fonttype2, Brushes.Black, xx + hp + 3, yy)
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If

            If Microsoft.VisualBasic.Left(st, 1) = "Í" Then '(
                gT.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gT.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(imgT, xx + hp + 5, yy - 12, 50, 200)
                hp = hp + 11
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ì" Then ')
                gT.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gT.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(imgT, xx + hp + 3, yy - 12, 50, 200)
                hp = hp + 14 - 5 + 3
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ú" Then '{
                gT.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gT.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(imgT, xx + hp + 5, yy - 12, 50, 200)
                hp = hp + 11
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ù" Then '}
                gT.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gT.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(imgT, xx + hp + 3, yy - 12, 50, 200)
                hp = hp + 14 - 5 + 3
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "&" Then 'ルート  20220922
                st = st.Remove(0, 1) + "   "
                kp = st.IndexOf("&")
                rp = Microsoft.VisualBasic.Left(st, kp)
                tp = ""

                For i = 1 To rp.Length + 2
                    tp = tp + " "
                Next
                st = st.Remove(0, kp) + tp
                g3.DrawString("√", fnt, Brushes.Black, xx + hp + 3, yy)
                hp = hp + 19
                gp = gp + 1

                sp = rp
                For i = 1 To rp.Length
                    ' Inside a root, letters use fntcc and advance 18 px, and other characters use
                    ' fnt, so this root text does not follow the bold setting.
                    If Microsoft.VisualBasic.Left(sp, 1) >= "a" And Microsoft.VisualBasic.Left(sp, r) < "{" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(sp, 1), fntcc, Brushes.Black, xx + hp, yy - 6 + 3)

                        If Microsoft.VisualBasic.Left(sp, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            hp = hp + 18
                        Else
                            hp = hp + 18
                        End If

                        gp = gp + 1

                    Else
                        If Microsoft.VisualBasic.Left(sp, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + hp, yy)
                            hp = hp + 10
                            gp = gp + 1
                        Else
                            If Microsoft.VisualBasic.Left(sp, 1) >= "'" And Microsoft.VisualBasic.Left(sp, 1) < ":" Then '1,2,3,(,），, ｡ 1行 ", ", 1, ". " のときは
                                g3.DrawString(Microsoft.VisualBasic.Left(sp, 1), fnt, Brushes.Black, xx + hp, yy - 6 + 7)
                                hp = hp + 15
                                gp = gp + 1
                            Else
                                g3.DrawString(Microsoft.VisualBasic.Left(sp, 1), fnt, Brushes.Black, xx + hp, yy - 6 + 7)
                                hp = hp + 23
                                gp = gp + 1
                            End If
                        End If
                    End If

                    sp = sp.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + hp - rp.Length * 16 + 10, yy + 1, xx + hp + 5, yy + 1)
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                kp = st.IndexOf("@")
                rp = Microsoft.VisualBasic.Left(st, kp)
                tp = ""

                For i = 1 To rp.Length + 2
                    tp = tp + " "
                Next
                st = st.Remove(0, kp) + tp
                g3.DrawString(rp, fonttype1, Brushes.Black, xx + hp + 3, yy)
                hp = hp + rp.Length * 16
                gp = gp + rp.Length
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                kp = st.IndexOf("¢")
                rp = Microsoft.VisualBasic.Left(st, kp)
                tp = ""

                For i = 1 To rp.Length + 2
                    tp = tp + " "
                Next
                st = st.Remove(0, kp) + tp
                g3.DrawString(rp, fonttype1, Brushes.Black, xx + hp + 3, yy)
                If rp.Length = 2 Then
                    g3.DrawArc(pen1b, xx + hp + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + hp + 8, yy - 2, 36, 10, 185, 170)

                End If

                hp = hp + rp.Length * 16
                gp = gp + rp.Length
                GoTo tugi
            End If

            If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then '±プラスマイナス
                g3.DrawString("+", fonttype1, Brushes.Black, xx + hp + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + hp + 3, yy + 8)
                hp = hp + 17
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "^" Then '2
                g3.DrawString("2", fonttype2, Brushes.Black, xx + hp + 3, yy)
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then '2乗は4/   20181106
                g3.DrawString("2", fonttype2, Brushes.Black, xx + hp + 3, yy - 12)
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then '3乗は5/   20181106
                g3.DrawString("3", fonttype2, Brushes.Black, xx + hp + 3, yy - 12)
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If

            If Microsoft.VisualBasic.Left(st, 1) = "#" Then '分数 20220914

                st = st.Remove(0, 1) + "  "
                nb = st.IndexOf("/")
                bp = Microsoft.VisualBasic.Left(st, nb)
                st = st.Remove(0, nb + 1) + "                   　  "
                nb = st.IndexOf("#")
                bp2 = Microsoft.VisualBasic.Left(st, nb)
                st = st.Remove(0, nb) + "                    　 "
                hp = hp + 2
                If bp = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + hp, yy)
                    hp = hp + 15
                    gp = gp + 1
                    GoTo tugi
                End If
                If bp2 = "1" Then
                    g3.DrawString(bp, fonttype1, Brushes.Black, xx + hp, yy)
                    hp = hp + bp.Length * 15
                    gp = gp + bp.ToString.Length
                    GoTo tugi
                End If

                If bp.ToString.Length < bp2.ToString.Length Then
                    spw = (bp2.ToString.Length - bp.ToString.Length) * 7

                    spp = xx + hp + 5
                    spp2 = 0
                    kakkop = 0

                    lz = 0
                    jp = 0
                    kp = 0
                    For n2 = 0 To bp.Length - 1
                        If bp.Substring(n2, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, spp + spw, yy - 12)
                            kakkop = spp + 15 + 5
                            spp = spp + 15 + 2
                            spp2 = 6
                            jp = 2
                        ElseIf bp.Substring(n2, 1) = "Æ" Then '±プラスマイナス
                            g3.DrawString("+", fonttype1, Brushes.Black, spp + spw, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, spp + spw, yy - 4)
                            spp = spp + 14
                        ElseIf bp.Substring(n2, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, spp + spw + 4, yy - 12)
                            spp = spp + 10
                        Else
                            If bp.Substring(n2, 1) >= "a" And bp.Substring(n2, 1) <= "z" Then
                                g3.DrawString(bp.Substring(n2, 1), fonttype3, Brushes.Black, spp + spw, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(bp.Substring(n2, 1), fonttype1, Brushes.Black, spp + spw, yy - 12)
                            End If
                            spp = spp + 14
                        End If

                        If spp2 = 6 Then If bp.Substring(n2, 1) = "+" Or bp.Substring(n2, 1) = "-" Then kp = spp + 5 - 14

                    Next
                    ' With a root in a shorter numerator, the overline runs from kakkop to the
                    ' last "+" or "-" after the sign, else to 5 px past the numerator's end, both
                    ' ends shifted by spw.
                    If spp2 = 6 Then g3.DrawLine(pen1b, kakkop + spw, yy - 11, If(kp > 0, kp, spp + 5) + spw, yy - 11)
                    ' Denominator characters are drawn from xx + hp + 5 in 15-pixel steps, letters
                    ' in fonttype3 and everything else in fonttype1.
                    For n2 = 0 To bp2.Length - 1
                        If bp2.Substring(n2, 1) >= "a" And bp2.Substring(n2, 1) <= "z" Then
                            g3.DrawString(bp2.Substring(n2, 1), fonttype3, Brushes.Black, xx + hp + 5 + 15 * n2, 23 + yy - 12 - 5 + 2)

                        Else
                            g3.DrawString(bp2.Substring(n2, 1), fonttype1, Brushes.Black, xx + hp + 5 + 15 * n2, 23 + yy - 12)

                        End If
                    Next
                    i = bp2.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + hp + 5, 25 + yy - 12, xx + hp + i + 13, 25 + yy - 12)
                    hp = hp + i + 7 + 5
                    gp = gp + bp2.ToString.Length + 1
                Else
                    spw = (bp.ToString.Length - bp2.ToString.Length) * 7

                    spp = xx + hp + 5
                    spp2 = 0
                    kakkop = 0
                    lz = 0
                    jp = 0
                    kp = 0
                    For n2 = 0 To bp.Length - 1
                        If bp.Substring(n2, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, spp, yy - 12)
                            kakkop = spp + 15 + 5
                            spp = spp + 15 + 2
                            spp2 = 6
                            jp = 2
                        ElseIf bp.Substring(n2, 1) = "Æ" Then '±プラスマイナス
                            g3.DrawString("+", fonttype1, Brushes.Black, spp, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, spp, yy - 4)
                            spp = spp + 14
                        ElseIf bp.Substring(n2, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, spp + 4, yy - 12)
                            spp = spp + 10
                        Else
                            If bp.Substring(n2, 1) >= "a" And bp.Substring(n2, 1) <= "z" Then
                                g3.DrawString(bp.Substring(n2, 1), fonttype3, Brushes.Black, spp, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(bp.Substring(n2, 1), fonttype1, Brushes.Black, spp, yy - 12)
                            End If
                            spp = spp + 14
                        End If

                        If spp2 = 6 Then If bp.Substring(n2, 1) = "+" Or bp.Substring(n2, 1) = "-" Then kp = spp + 5 - 14
                    Next
                    If spp2 = 6 Then
                        lz = spp + 5
                        If lz > kp And kp > 0 Then
                            g3.DrawLine(pen1b, kakkop, yy - 11, kp, yy - 11)
                        Else
                            g3.DrawLine(pen1b, kakkop, yy - 11, lz, yy - 11)
                        End If

                    End If
                    For n2 = 0 To bp2.Length - 1
                        If bp2.Substring(n2, 1) >= "a" And bp2.Substring(n2, 1) <= "z" Then
                            g3.DrawString(bp2.Substring(n2, 1), fonttype3, Brushes.Black, xx + hp + 5 + spw + jp + 15 * n2, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(bp2.Substring(n2, 1), fonttype1, Brushes.Black, xx + hp + 5 + spw + jp + 15 * n2, 23 + yy - 12)

                        End If
                    Next
                    i = bp.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + hp + 5, 25 + yy - 12, xx + hp + i + 7 + spp2, 25 + yy - 12)
                    hp = hp + i + 7 + 5 + spp2 - 5
                    gp = gp + bp.ToString.Length + 1
                End If
                GoTo tugi
            End If
            g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + hp, yy)

            If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                hp = hp + 14
                gp = gp + 1
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                    hp = hp + 12
                Else
                    hp = hp + 28
                End If
                gp = gp + 2
            End If
tugi:

            ' Same wrap rule as gyou2: su * 2 half-width units or more than 27 * su px, with a
            ' following comma or full stop pulled onto the ending line.
            If gp >= su * 2 Or hp > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + hp, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                nb = hp
                gp = 0
                yy = yy + row

                hp = 0
            End If
            st = st.Remove(0, 1)
        Next
        gT.Dispose()
        imgT.Dispose()

    End Sub
    ''' <summary>
    ''' Walks st with the same advances as gyou2 without drawing on the page. gT only touches the
    ''' scratch bitmap. Returns hp at the last "," seen, measured from the start of the line it fell
    ''' on, since hp resets at each wrap. Returns 0 when there is no comma. A comma then adds 14 px
    ''' as in gyou2.
    ''' </summary>
    Public Function GyouItiEnd(xx As Integer, yy As Integer, st As String, su As Integer) As Integer
        Dim imgT As Bitmap, gT As Graphics
        imgT = New Bitmap(50, 100)
        gT = Graphics.FromImage(imgT) '新しいGraphicsオブジェクトの作成 ()
        Dim mFlg As Boolean = False

        Dim row As Integer = 40
        yy = 12 + yy
        Dim hp = 0
        Dim gp = 0
        Dim nb = 0
        Dim nb2, nb3, kp, n2, i, jp, lz As Integer
        Dim bp, bp2 As String
        Dim tp, rp, sp As String
        Dim spp, spp2, spw, kakkop, sqp As Integer
        ' The passes, padding and wrap checks follow gyou2 step for step, so hp here tracks the
        ' pen offset gyou2 reaches for the same st and su; an advance changed in gyou2 needs the
        ' same change here.
        For r As Integer = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then mFlg = True : GoTo tugi

            If Microsoft.VisualBasic.Left(st, 1) = "Ý" Then mFlg = False : GoTo tugi

            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, r) < "{" Then
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    hp = hp + 22

                Else
                    hp = hp + 15
                End If

                gp = gp + 1
                GoTo tugi
            End If

            ' nb2 takes hp before the comma's own 14 px, so it holds the comma's left edge; a
            ' later comma overwrites it. For "ab,c" the letters give 15 + 15, so 30 is returned.
            If Microsoft.VisualBasic.Left(st, 1) = "," Then
                nb2 = hp
                hp = hp + 14
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "$" Then '正誤問題のリスト20191104
                st = st.Remove(0, 1) + "   "
                kp = st.IndexOf("$")
                rp = Microsoft.VisualBasic.Left(st, kp)
                tp = ""

                For i = 1 To rp.Length + 2
                    tp = tp + " "
                Next
                st = st.Remove(0, kp) + tp
                hp = hp + rp.Length * 32
                gp = gp + rp.Length
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then '2乗は4/   20181106
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then '3乗は5/   20181106
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If

            If Microsoft.VisualBasic.Left(st, 1) = "~" Then '3乗は5/   20181106
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "¡" Then '4乗は6/   20181106
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If

            If Microsoft.VisualBasic.Left(st, 1) = "Í" Then '(
                gT.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gT.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                hp = hp + 11
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ì" Then ')
                gT.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gT.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                hp = hp + 14 - 5 + 3
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ú" Then '{
                gT.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gT.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                hp = hp + 11
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ù" Then '}
                gT.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gT.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                hp = hp + 14 - 5 + 3
                gp = gp + 1
                GoTo tugi
            End If

            If Microsoft.VisualBasic.Left(st, 1) = "&" Then 'ルート  20220922
                st = st.Remove(0, 1) + "   "
                kp = st.IndexOf("&")
                rp = Microsoft.VisualBasic.Left(st, kp)
                tp = ""

                For i = 1 To rp.Length + 2
                    tp = tp + " "
                Next
                st = st.Remove(0, kp) + tp
                hp = hp + 19
                gp = gp + 1

                sp = rp
                For i = 1 To rp.Length
                    If Microsoft.VisualBasic.Left(sp, 1) >= "a" And Microsoft.VisualBasic.Left(sp, r) < "{" Then
                        If Microsoft.VisualBasic.Left(sp, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            hp = hp + 18
                        Else
                            hp = hp + 18
                        End If
                        gp = gp + 1
                    Else
                        If Microsoft.VisualBasic.Left(sp, 1) = "^" Then
                            hp = hp + 10
                            gp = gp + 1
                        Else
                            If Microsoft.VisualBasic.Left(sp, 1) >= "'" And Microsoft.VisualBasic.Left(sp, 1) < ":" Then '1,2,3,(,），, ｡ 1行 ", ", 1, ". " のときは
                                hp = hp + 15
                                gp = gp + 1
                            Else
                                hp = hp + 23
                                gp = gp + 1
                            End If
                        End If
                    End If

                    sp = sp.Remove(0, 1)
                Next
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                kp = st.IndexOf("@")
                rp = Microsoft.VisualBasic.Left(st, kp)
                tp = ""

                For i = 1 To rp.Length + 2
                    tp = tp + " "
                Next
                st = st.Remove(0, kp) + tp
                hp = hp + rp.Length * 16
                gp = gp + rp.Length
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                kp = st.IndexOf("¢")
                rp = Microsoft.VisualBasic.Left(st, kp)
                tp = ""

                For i = 1 To rp.Length + 2
                    tp = tp + " "
                Next
                st = st.Remove(0, kp) + tp
                If rp.Length = 2 Then
                Else
                End If
                hp = hp + rp.Length * 16
                gp = gp + rp.Length
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then '±プラスマイナス
                hp = hp + 17
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "^" Then '2
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then '2乗は4/   20181106
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then '3乗は5/   20181106
                hp = hp + 12
                gp = gp + 1
                GoTo tugi
            End If

            ' The fraction arithmetic matches gyou2's, so hp grows by the same amounts here; mFlg
            ' is still tracked but changes no width.
            If Microsoft.VisualBasic.Left(st, 1) = "#" Then '分数 20220914

                st = st.Remove(0, 1) + "  "
                nb = st.IndexOf("/")
                bp = Microsoft.VisualBasic.Left(st, nb)
                st = st.Remove(0, nb + 1) + "                   　  "
                nb = st.IndexOf("#")
                bp2 = Microsoft.VisualBasic.Left(st, nb)
                st = st.Remove(0, nb) + "                    　 "
                hp = hp + 2
                If bp = "0" Then
                    hp = hp + 15
                    gp = gp + 1
                    GoTo tugi
                End If
                If bp2 = "1" Then
                    hp = hp + bp.Length * 15
                    gp = gp + bp.ToString.Length
                    GoTo tugi
                End If

                If bp.ToString.Length < bp2.ToString.Length Then
                    spw = (bp2.ToString.Length - bp.ToString.Length) * 7

                    spp = xx + hp + 5
                    spp2 = 0
                    kakkop = 0

                    lz = 0
                    jp = 0
                    kp = 0
                    For n2 = 0 To bp.Length - 1
                        If bp.Substring(n2, 1) = "√" Then
                            kakkop = spp + 15 + 5
                            spp = spp + 15 + 2
                            spp2 = 6
                            jp = 2
                            sqp = spp
                            nb3 = bp.Length - bp.IndexOf("√")
                        ElseIf bp.Substring(n2, 1) = "Æ" Then '±プラスマイナス
                            spp = spp + 14
                        ElseIf bp.Substring(n2, 1) = "^" Then
                            spp = spp + 10
                        Else
                            If bp.Substring(n2, 1) >= "a" And bp.Substring(n2, 1) <= "z" Then

                            Else

                            End If
                            spp = spp + 14
                        End If

                        If spp2 = 6 Then If bp.Substring(n2, 1) = "+" Or bp.Substring(n2, 1) = "-" Then kp = spp + 5 - 14

                    Next
                    If bp.IndexOf("√") > 0 Then
                    End If
                    For n2 = 0 To bp2.Length - 1
                        If (bp2.Substring(n2, 1) >= "a" And bp2.Substring(n2, 1) <= "z") Then
                        ElseIf bp2.Substring(n2, 1) = "^" Then
                        ElseIf bp2.Substring(n2, 1) = "ß" Then
                            mFlg = True
                        ElseIf bp2.Substring(n2, 1) = "á" Then
                            mFlg = True
                        Else
                            If mFlg = False Then
                            Else
                            End If
                        End If
                    Next
                    ' A longer denominator widens the line by bp2.Length * 13 + 17 px on top of
                    ' the 2 px added earlier; "1" over "23" adds 43.
                    i = bp2.ToString.Length * 13 + 5
                    hp = hp + i + 7 + 5
                    gp = gp + bp2.ToString.Length + 1
                Else
                    spw = (bp.ToString.Length - bp2.ToString.Length) * 7

                    spp = xx + hp + 5
                    spp2 = 0
                    kakkop = 0
                    lz = 0
                    jp = 0
                    kp = 0
                    For n2 = 0 To bp.Length - 1
                        If bp.Substring(n2, 1) = "√" Then
                            kakkop = spp + 15 + 5
                            spp = spp + 15 + 2
                            spp2 = 6
                            jp = 2
                        ElseIf bp.Substring(n2, 1) = "Æ" Then '±プラスマイナス
                            spp = spp + 14
                        ElseIf bp.Substring(n2, 1) = "^" Then
                            spp = spp + 10
                        Else
                            If bp.Substring(n2, 1) >= "a" And bp.Substring(n2, 1) <= "z" Then

                            Else

                            End If
                            spp = spp + 14
                        End If

                        If spp2 = 6 Then If bp.Substring(n2, 1) = "+" Or bp.Substring(n2, 1) = "-" Then kp = spp + 5 - 14
                    Next
                    If spp2 = 6 Then
                        lz = spp + 5
                        If lz > kp And kp > 0 Then
                        Else
                        End If

                    End If
                    For n2 = 0 To bp2.Length - 1
                        If bp2.Substring(n2, 1) >= "a" And bp2.Substring(n2, 1) <= "z" Then

                        ElseIf bp2.Substring(n2, 1) = "^" Then

                        ElseIf bp2.Substring(n2, 1) = "ß" Then
                            mFlg = True
                        ElseIf bp2.Substring(n2, 1) = "á" Then
                            mFlg = True
                        Else
                            If mFlg = False Then

                            Else

                            End If
                        End If
                    Next
                    i = bp.ToString.Length * 14 + 5
                    hp = hp + i + 7 + 5 + spp2 - 5
                    gp = gp + bp.ToString.Length + 1
                End If
                GoTo tugi
            End If

            If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                hp = hp + 14
                gp = gp + 1
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                    hp = hp + 12
                Else
                    hp = hp + 28
                End If
                gp = gp + 2
            End If
tugi:

            ' A comma pulled back onto the ending line is skipped by the shift below without
            ' passing the comma branch, so nb2 does not record it.
            If gp >= su * 2 Or hp > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                nb = hp
                gp = 0
                yy = yy + row

                hp = 0
            End If
            st = st.Remove(0, 1)
        Next
        gT.Dispose()
        imgT.Dispose()
        Return nb2

    End Function
    ''' <summary>
    ''' Runs once when the form opens and builds the whole sheet. Form105 must already hold the
    ''' entries, and each of mondai(1) to mondai(19) must contain a "\", since a missing one makes
    ''' IndexOf return -1 and Substring(0, -1) throw.
    ''' </summary>
    Private Sub Form106_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The radio button chooses between the bold and the regular font set for all later layout
        ' on this form.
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
        Dim st1, st2, st3 As String
        Dim i, kp As Integer

        ' Index 0 is read as well, though the layout starts at entry 1.
        For i = 0 To 19
            mondai(i) = Form105.mondai(i)
            moniti(i) = Form105.moniti(i)
            monstkota0(i) = Form105.monstkota0(i)
            monstkota1(i) = Form105.monstkota1(i)
            monstkota2(i) = Form105.monstkota2(i)
            monkotas(i) = Form105.monkotas(i)
        Next
        ' Clears the sheet to white before any entry is drawn; most of gyou2 draws only glyphs, so
        ' the background comes from this fill.
        g.FillRectangle(Brushes.White, 0, 0, 1310, 1940)
        Dim sp, lp As Integer
        sp = 0
        lp = 0
        ''''''''''1～7問目'''''''''''''''''''''''''''''''''
        For i = 1 To 7
            ' Each entry holds two lines split at its first "\": st1 is drawn at the entry's top
            ' and st2 55 px lower.
            st3 = mondai(i)
            kp = st3.IndexOf("\")
            st1 = st3.Substring(0, kp)
            st2 = st3.Substring(kp + 1)

            ' Single-digit numbers get a leading space, so "1. " to "9. " take the same 14-pixel
            ' steps as "10. " onward.
            If i.ToString.Length = 1 Then
                gyou2(0, 200 * (i - 1) + sp, " " + i.ToString + ". ", 30)
            Else
                gyou2(0, 200 * (i - 1) + sp, i.ToString + ". ", 30)
            End If


            ' A 150-pixel-tall brace opens each entry at x = 60 + lp, 3 px above its top, since
            ' gkakko shifts by -10 and -13.
            gkakko(70 + lp, 200 * (i - 1) + sp + 10, 150)
            ' Both lines wrap at su = 20, that is 40 half-width units or more than 540 px.
            gyou2(86 + lp, 200 * (i - 1) + sp, st1, 20)

            gyou2(86 + lp, 200 * (i - 1) + sp + 55, st2, 20)
            ' monkotas(i) is drawn 120 px below the entry top and 30 px further right, with each
            ' "\" shown as ",".
            gyou2(86 + lp + 30, 200 * (i - 1) + sp + 120, monkotas(i).Replace("\", ","), 20)


        Next
        ''''''''''8～14問目'''''''''''''''''''''''''''''''''
        sp = -1400
        ' The second column starts 430 px to the right; sp = -1400 cancels 200 * 7, so entry 8
        ' starts at y = 0 like entry 1, each later entry 200 px lower.
        lp = 430
        For i = 8 To 14
            st3 = mondai(i)
            kp = st3.IndexOf("\")
            st1 = st3.Substring(0, kp)
            st2 = st3.Substring(kp + 1)

            If i.ToString.Length = 1 Then
                gyou2(0 + lp, 200 * (i - 1) + sp, " " + i.ToString + ". ", 30)
            Else
                gyou2(0 + lp, 200 * (i - 1) + sp, i.ToString + ". ", 30)
            End If
            gkakko(70 + lp, 200 * (i - 1) + sp + 10, 150)
            gyou2(86 + lp, 200 * (i - 1) + sp, st1, 20)
            gyou2(86 + lp, 200 * (i - 1) + sp + 55, st2, 20)
            gyou2(86 + lp + 30, 200 * (i - 1) + sp + 120, monkotas(i).Replace("\", ","), 20)


        Next

        ''''''''''15～19問目'''''''''''''''''''''''''''''''''
        sp = -2800
        ' The third column sits at x = 860 and holds entries 15 to 19; sp = -2800 brings entry 15
        ' back to y = 0.
        lp = 860
        For i = 15 To 19
            st3 = mondai(i)
            kp = st3.IndexOf("\")
            st1 = st3.Substring(0, kp)
            st2 = st3.Substring(kp + 1)

            If i.ToString.Length = 1 Then
                gyou2(0 + lp, 200 * (i - 1) + sp, " " + i.ToString + ". ", 30)
            Else
                gyou2(0 + lp, 200 * (i - 1) + sp, i.ToString + ". ", 30)
            End If
            gkakko(70 + lp, 200 * (i - 1) + sp + 10, 150)
            gyou2(86 + lp, 200 * (i - 1) + sp, st1, 20)
            gyou2(86 + lp, 200 * (i - 1) + sp + 55, st2, 20)
            gyou2(86 + lp + 30, 200 * (i - 1) + sp + 120, monkotas(i).Replace("\", ","), 20)


        Next
        ' Shows the finished sheet; the print and clipboard handlers both read it back from
        ' PictureBox1.Image.
        PictureBox1.Image = img
    End Sub
    'コピー実行
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        ' Asks before copying; answering No leaves the clipboard untouched.
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
                    MessageBoxButtons.YesNo,
                    MessageBoxIcon.Asterisk)

        If result = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    ' The True argument keeps the image on the clipboard after the application
                    ' exits; the confirmation below appears even when there was no image to copy.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        Else
        End If


    End Sub
End Class
