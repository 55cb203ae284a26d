' Builds a printable two-half worksheet image from problem data that Form132_Load copies out of
' Form131: the top half holds the questions and the bottom half, 1040 px lower, repeats them with
' their answers. Text goes through gyou2, which walks a string carrying inline markup for powers,
' roots, fractions, tall brackets and italic runs, advancing a pixel cursor and breaking rows by
' column width; gyou23 applies the same layout to img3, and GyouItiEnd2 repeats the width
' arithmetic without drawing to report where a marker character falls. Load first puts a font set
' into fonttype1–fonttype4, which the layout methods need. It then draws titles, places Form131's
' bitmaps, lays out text for the problem type in moniti(1) and shows the sheet in PictureBox1.
' Button1 prints that image scaled to one page, and clicking the picture copies it to the
' clipboard.
Imports System.Drawing
Imports System.Drawing.Font
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Drawing.Imaging

Public Class Form132
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940), gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the worksheet itself: gyou2, gkakko and Load's own title, box and image calls all
    ''' draw on it through g, and Load hands it to PictureBox1, from which printing and the
    ''' clipboard copy read it. Its 1940 px height holds the question half from y 0 and the answer
    ''' half from y 1040.
    ''' </summary>
    Dim img As New Bitmap(1300, 1940), g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' img2, img4 and pic are replaced in Load by Form131's bitmaps, but g2, g4 and pg were created
    ''' from the 600 by 610 bitmaps allocated here and stay bound to those, so drawing through them
    ''' does not reach the images Load places on the sheet.
    ''' </summary>
    Dim img2 As New Bitmap(600, 610), g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is the surface for gyou23 and kakko, which draw through g3; Load never places img3 on
    ''' the sheet.
    ''' </summary>
    Dim img3 As New Bitmap(600, 610), g3 As Graphics = Graphics.FromImage(img3)
    Dim img4 As New Bitmap(600, 610), g4 As Graphics = Graphics.FromImage(img4)
    Dim pic As New Bitmap(600, 610), pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fixed fonts; Load copies either the bold set (fntb, fnttb, fntccb, fntTaitol2) or the
    ''' regular set (fnt, fntt, fntcc, fntTaitol1) into fonttype1–fonttype4, while some layout
    ''' branches still use fnt, fnti, fntt or fntcc directly whatever the choice.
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
    ''' pen1b draws every overline, fraction bar and arc in the layout methods as well as the name
    ''' box in Load; widths are in pixels on the bitmap.
    ''' </summary>
    Dim pen1b As Pen = New Pen(Color.Black, 1 / 1)
    Dim pen2b As Pen = New Pen(Color.Black, 2 / 1)
    Dim pen3b As Pen = New Pen(Color.Black, 3 / 1)
    Dim pen4b As Pen = New Pen(Color.Black, 4 / 1)
    Dim hpen As Pen = New Pen(Color.Black, 1 / 1)
    Dim npen As Pen = New Pen(Color.Black, 1 / 1)
    Dim pen1r As Pen = New Pen(Color.Red, 1 / 1)
    Dim rnd As New Random()
    ''' <summary>
    ''' Arrays run from index 0 to 120; Load copies entries 0 to 100 of mondai, moniti and monkotas
    ''' from Form131 and then reads moniti(1) to pick the layout, mondai(1) and mondai(2) for the
    ''' questions and monkotas(1) to monkotas(10) for answer pieces.
    ''' </summary>
    Public moniti(120) As Integer
    Public monkotas(120) As String, mondai(120) As String
    Public monstkota0(120) As String, monstkota1(120) As String, monstkota2(120) As String

    ''' <summary>
    ''' fonttype1 is the body font, fonttype2 the small font for raised or small digits, fonttype3
    ''' the font for lowercase letters and fonttype4 the title font; all stay Nothing until
    ''' Form132_Load assigns them, so no layout method may draw before Load has run.
    ''' </summary>
    Dim fonttype1 As Font, fonttype2 As Font, fonttype3 As Font, fonttype4 As Font

    ''' <summary>
    ''' Counts bytes under the Shift_JIS encoding: 1 for a half-width character such as "A", 2 for a
    ''' full-width one such as "あ", so the test LenB(c) = c.Length in the layout methods picks out
    ''' half-width characters.
    ''' </summary>
    Public Shared Function LenB(stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length:
    ''' sRight("abc", 2) = "bc", sRight("abc", 5) = "abc", sRight("abc", 0) = "". A negative iLength
    ''' makes Substring throw, and stTarget must not be Nothing.
    ''' </summary>
    Shared Function sRight(stTarget As String, iLength As Integer) As String
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is larger:
    ''' sLeft("abc", 2) = "ab", sLeft("abc", 0) = ""; a negative length makes Substring throw.
    ''' </summary>
    Shared Function sLeft(stTarget As String, iLength As Integer) As String
        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If
    End Function

    ''' <summary>
    ''' Builds a PrintDocument whose single PrintPage handler draws the picture box image; the print
    ''' dialog is shown first and the page-setup dialog second, and only when both return OK is
    ''' anything printed.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New Printing.PrintDocument
        AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage
        Dim pdDlg As New PrintDialog
        pdDlg.Document = pd
        Dim psDlg As New PageSetupDialog
        psDlg.Document = pd
        ' Margins are in hundredths of an inch, so 150 gives 1.5 inches on each side; because
        ' psDlg is bound to pd, these become the document's default margins, shown in the
        ' page-setup dialog and returned as e.MarginBounds in pd_PrintPage.
        psDlg.PageSettings.Margins.Top = 150
        psDlg.PageSettings.Margins.Bottom = 150
        psDlg.PageSettings.Margins.Right = 150
        psDlg.PageSettings.Margins.Left = 150
        If pdDlg.ShowDialog() = DialogResult.OK Then
            If psDlg.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The whole sheet is scaled to fit the margin rectangle, keeping its aspect ratio, and is
    ''' always printed on a single page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
        Dim rect As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' Example with 550 by 800 margin bounds and the 1300 by 1940 sheet: 550/1300 ≈ 0.423 and
        ' 800/1940 ≈ 0.412, so 0.412 is used and the sheet prints about 536 by 800, anchored at
        ' the top-left corner of the margins.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        e.Graphics.DrawImage(PictureBox1.Image, rect)
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a tall opening brace on img3 through g3: the glyph is rendered in fntc on a white 30
    ''' by 60 scratch bitmap, then stretched into a 30 px wide box of height bai placed 10 px left
    ''' of and 13 px above (xx, yy), so it spans rows that start near yy.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img6 As New Bitmap(30, 60)
        Dim g6 As Graphics = Graphics.FromImage(img6)
        ' The white fill makes the scratch background opaque, so the stretched box also blanks
        ' whatever lies beneath it on the target.
        g6.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g6.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img6, xx - 10, yy - 13, 30, bai)
        g6.Dispose()
        img6.Dispose()
    End Sub

    ''' <summary>
    ''' Same brace as kakko but drawn on the worksheet img through g; Load's case 4 calls it with
    ''' bai 150 at y 1370, so the brace covers y 1357 to 1507, beside the two gyou2 rows given y
    ''' 1360 and 1410.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img6 As New Bitmap(30, 60)
        Dim g6 As Graphics = Graphics.FromImage(img6)
        g6.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g6.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img6, xx - 10, yy - 13, 30, bai)
        g6.Dispose()
        img6.Dispose()
    End Sub

    ''' <summary>
    ''' Lays out st on img from (xx, yy): each pass reads the first character of st, draws it or the
    ''' markup run it opens, advances the pixel cursor H and the column count l, then removes it. su
    ''' is the row width in full-width characters and rows are h2 = 40 px apart. Markup: $…$ italic
    ''' run, &amp;…&amp; square root, @…@ plain run, ¢…¢ run with an arc, #num/den# fraction, Í Ì Ú
    ''' Ù tall brackets, ^ Ò Ó ~ ¡ small digits, Æ plus-minus, Þ and Ý switching the lowered
    ''' denominator baseline.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim H As Integer, l As Integer, h2 As Integer, K2 As Integer, K3 As Integer, B As Integer, neno As Integer, ten As Integer
        Dim sa As Integer, sa2 As Integer, sb As Integer, sc As Integer, sd As Integer
        Dim keisan As String, kansu As String, va As String, kansu2 As String, backs As String, buff As String, s As String, aa As String, bb As String
        Dim Show1 As Integer, Show2 As Integer, Show3 As Integer, Show1var As Integer, Show1end As Integer, ss As Integer, ww As Integer
        Dim img6 As New Bitmap(50, 100)
        Dim g6 As Graphics = Graphics.FromImage(img6)
        ' flgf lowers non-letter denominator characters by 4 px; it is set by Þ or by a ß or á
        ' root inside a denominator, cleared only by Ý, and stays in force for the rest of the
        ' call, including later fractions.
        Dim flgf As Boolean = False
        Dim hikari As Integer, hikaridouki As Integer
        h2 = 40
        ' The 12 px shift sets the body-text line; numerators are drawn 12 px above it,
        ' denominators 11 px below it and fraction bars 13 px below it.
        yy = 12 + yy
        H = 0 '文字列カウント
        l = 0   '文字列カウント
        ' The For bound is the starting length of st and is not re-read, while markup branches
        ' consume several characters in one pass; those branches pad st with spaces so that the
        ' Left calls and the Remove at the end of each pass still find characters until the pass
        ' count runs out, the padding being laid out as trailing blanks.
        For K2 = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                flgf = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                flgf = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, K2) < "{" Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + H, yy - 6 + 2)  'ひらがなは1/4小さくしておく
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    H = H + 22
                Else
                    H = H + 15
                End If
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then  '英数文字だったら
                st = st.Remove(0, 1) + "   "
                K3 = st.IndexOf("$")
                keisan = Microsoft.VisualBasic.Left(st, K3)
                buff = ""
                For ss = 1 To keisan.Length + 2
                    buff = buff + " "
                Next
                st = st.Remove(0, K3) + buff
                g.DrawString(keisan, fnti, Brushes.Black, xx + H + 3, yy)  'ふつうの大きさは小さくしておく
                H = H + keisan.Length * 32
                l = l + keisan.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a 2 or 3 in fonttype2 raised 12 px, while ~ and ¡ below draw 3 and
                ' 4 on the text line; each takes 12 px and one column.
                g.DrawString("2", fonttype2, Brushes.Black, xx + H + 3, yy - 12)
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + H + 3, yy - 12)
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + H + 3, yy)
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + H + 3, yy)
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                ' Brackets are drawn into the 50 by 100 scratch bitmap, of which the top 50 by 35
                ' is whitened each time, then stretched to 50 by 200, doubling the glyph height so
                ' one bracket spans a stacked fraction; opening forms advance 11 px and closing
                ' ones 12 px (14 - 5 + 3).
                g6.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g6.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img6, xx + H + 5, yy - 12, 50, 200)
                H = H + 11
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g6.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img6, xx + H + 3, yy - 12, 50, 200)
                H = H + 14 - 5 + 3
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g6.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img6, xx + H + 5, yy - 12, 50, 200)
                H = H + 11
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 35)
                g6.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img6, xx + H + 3, yy - 12, 50, 200)
                H = H + 14 - 5 + 3
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then   '平方根なら
                ' The radicand between the two ampersands is cut out as for $ runs, a √ is drawn
                ' in the regular fnt, adding 19 px and one column, and the radicand characters are
                ' then placed one by one with their own widths.
                st = st.Remove(0, 1) + "   "
                K3 = st.IndexOf("&")
                keisan = Microsoft.VisualBasic.Left(st, K3)
                buff = ""
                For ss = 1 To keisan.Length + 2
                    buff = buff + " "
                Next
                st = st.Remove(0, K3) + buff
                g.DrawString("√", fnt, Brushes.Black, xx + H + 3, yy)
                H = H + 19
                l = l + 1
                kansu = keisan
                ' Radicand widths: lowercase letters 18 px in fonttype3, ^ a small 2 in fntt at 10
                ' px, then the two branches below; kansu loses its first character at the end of
                ' each pass.
                For ss = 1 To kansu.Length
                    If Microsoft.VisualBasic.Left(kansu, 1) >= "a" And Microsoft.VisualBasic.Left(kansu, K2) < "{" Then 'ひらがなは1/4小さくしておく
                        g.DrawString(Microsoft.VisualBasic.Left(kansu, 1), fonttype3, Brushes.Black, xx + H, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(kansu, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            H = H + 18
                        Else
                            H = H + 18
                        End If
                        l = l + 1
                    ElseIf Microsoft.VisualBasic.Left(kansu, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + H, yy) 'ふつうの大きさは小さくしておく
                        H = H + 10
                        l = l + 1
                    ElseIf Microsoft.VisualBasic.Left(kansu, 1) >= "'" And Microsoft.VisualBasic.Left(kansu, 1) < ":" Then
                        g.DrawString(Microsoft.VisualBasic.Left(kansu, 1), fonttype1, Brushes.Black, xx + H, yy - 6 + 7)
                        H = H + 15
                        l = l + 1
                    Else
                        g.DrawString(Microsoft.VisualBasic.Left(kansu, 1), fonttype1, Brushes.Black, xx + H, yy - 6 + 7)
                        H = H + 23
                        l = l + 1
                    End If
                    kansu = kansu.Remove(0, 1)
                Next
                ' The overline starts keisan.Length × 16 - 10 px left of the cursor and ends 5 px
                ' past it; for &12& the digits add 30 px, so the line starts 22 px left of the
                ' cursor and is 27 px long, sitting 1 px below the text line.
                g.DrawLine(pen1b, xx + H - keisan.Length * 16 + 10, yy + 1, xx + H + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then   '割り算なら
                ' @ runs are cut out like $ runs but drawn as one fonttype1 string at 16 px per
                ' character.
                st = st.Remove(0, 1) + "   "
                K3 = st.IndexOf("@")
                keisan = Microsoft.VisualBasic.Left(st, K3)
                buff = ""
                For ss = 1 To keisan.Length + 2
                    buff = buff + " "
                Next
                st = st.Remove(0, K3) + buff
                g.DrawString(keisan, fonttype1, Brushes.Black, xx + H + 3, yy)
                H = H + keisan.Length * 16
                l = l + keisan.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                ' ¢ runs are drawn like @ runs with an arc over them: start 185° and sweep 170°
                ' give the upper half of an ellipse, since GDI+ measures angles clockwise in a
                ' y-down space; the arc is 24 px wide for two characters and 36 px otherwise,
                ' starting 8 px into the run.
                st = st.Remove(0, 1) + "   "
                K3 = st.IndexOf("¢")
                keisan = Microsoft.VisualBasic.Left(st, K3)
                buff = ""
                For ss = 1 To keisan.Length + 2
                    buff = buff + " "
                Next
                st = st.Remove(0, K3) + buff
                g.DrawString(keisan, fonttype1, Brushes.Black, xx + H + 3, yy)
                If keisan.Length = 2 Then
                    g.DrawArc(pen1b, xx + H + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + H + 8, yy - 2, 36, 10, 185, 170)
                End If
                H = H + keisan.Length * 16
                l = l + keisan.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then  'プルマイ
                ' A plus drawn 2 px up and a minus 8 px down stack into a plus-minus sign 17 px
                ' wide.
                g.DrawString("+", fonttype1, Brushes.Black, xx + H + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + H + 3, yy + 8)
                H = H + 17
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                ' ^ gives a 2 in fonttype2 on the text line, 12 px wide and one column.
                g.DrawString("2", fonttype2, Brushes.Black, xx + H + 3, yy)
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + H + 3, yy - 12)
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + H + 3, yy - 12)
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then      '分数なら
                ' The leading # is dropped, aa takes everything up to the first /, bb everything
                ' after it up to the next #, and the closing # is left first for the Remove at the
                ' end of the pass; both separators must be present, or IndexOf gives -1 and Left
                ' throws. For #3/4#, aa = "3" and bb = "4".
                st = st.Remove(0, 1) + "  "
                K3 = st.IndexOf("/")
                aa = Microsoft.VisualBasic.Left(st, K3)
                st = st.Remove(0, K3 + 1) + "                   　  "
                K3 = st.IndexOf("#")
                bb = Microsoft.VisualBasic.Left(st, K3)
                st = st.Remove(0, K3) + "                    　 "
                H = H + 2
                ' After a 2 px gap, a numerator of "0" prints just 0, and a denominator of "1"
                ' prints the numerator inline at 15 px per character with no bar.
                If aa = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + H, yy)
                    H = H + 15
                    l = l + 1
                ElseIf bb = "1" Then
                    g.DrawString(aa, fonttype1, Brushes.Black, xx + H, yy)
                    H = H + aa.Length * 15
                    l = l + aa.ToString.Length
                Else
                    ' The shorter part is centred by sb, 7 px per character of length difference;
                    ' for #1/12#, sb = 7, so the numerator starts 7 px further right.
                    If aa.ToString.Length < bb.ToString.Length Then
                        sb = (bb.ToString.Length - aa.ToString.Length) * 7
                        ' hikari is the absolute x of the next numerator character: it grows by 17
                        ' after a √, by 10 after ^ and by 14 otherwise; lowercase numerator
                        ' letters use fonttype3 and sit 3 px higher than other numerator
                        ' characters.
                        hikari = xx + H + 5 'hikariはルートの内容が終わりルートの範囲を示す横ぼう
                        hikaridouki = 0 'ルートの内容が始まったらhikaridoukiを１にすることで、ルートのマイナスの記号などが横棒に表示されないようにする
                        sc = 0
                        ww = 0
                        sa2 = 0
                        Show3 = 0
                        For Show1 = 0 To aa.Length - 1
                            If aa.Substring(Show1, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, hikari + sb, yy - 12)
                                sc = hikari + 15 + 5 'ルートの範囲の横棒の記号を表示するとこ
                                hikari = hikari + 15 + 2 '下の●は関係ない
                                hikaridouki = 6 'hikaridoukiを１にすることで、この表示を境に、数式が横線にかかるようにする
                                sa2 = 2
                                Show1end = hikari
                                Show1var = aa.Length - aa.IndexOf("√")
                            ElseIf aa.Substring(Show1, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, hikari + sb, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, hikari + sb, yy - 4)
                                hikari = hikari + 14
                            ElseIf aa.Substring(Show1, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, hikari + sb + 4, yy - 12) ',小数点指数は2/3の大きさで表示
                                hikari = hikari + 10
                            Else
                                If aa.Substring(Show1, 1) >= "a" And aa.Substring(Show1, 1) <= "z" Then
                                    g.DrawString(aa.Substring(Show1, 1), fonttype3, Brushes.Black, hikari + sb, yy - 12 - 5 + 2) '●●
                                Else
                                    g.DrawString(aa.Substring(Show1, 1), fonttype1, Brushes.Black, hikari + sb, yy - 12)
                                End If
                                hikari = hikari + 14
                            End If
                            ' Once a root has been seen, each later + or - sets Show3 to 5 px
                            ' right of where that sign was drawn, so the root's overline ends at
                            ' the last such sign instead of running over it.
                            If hikaridouki = 6 Then
                                If aa.Substring(Show1, 1) = "+" Or aa.Substring(Show1, 1) = "-" Then  'hikaridouki=6はルートの範囲の横棒がひかれているときで
                                    Show3 = hikari + 5 - 14
                                End If 'qの位置でプラスマイナスが指定されている場合横線が書かれないことを保証している・Show3はマイナスの手前で止まることを保証
                            End If
                        Next
                        ' Here the overline is drawn whenever the numerator contains a root,
                        ' including as its first character. It runs 15 px per character from the root to the end of
                        ' the numerator, less 7, or to Show3 when a sign follows the root. Example:
                        ' "2√3" has 2 such characters, so the line is 23 px long.
                        If aa.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, Show1end + sb, yy - 11, If(Show3 > 0, Show3 + sb, Show1end + sb + 15 * Show1var - 7), yy - 11)
                        End If
                        ' Denominator characters sit on a fixed 15 px pitch from xx + H + 5, 11 px
                        ' below the text line or 15 px with flgf set; ß and á draw a √ with an
                        ' overline of 10 or 25 px starting 10 px into the next slot, and switch
                        ' flgf on for what follows.
                        For Show1 = 0 To bb.Length - 1
                            If bb.Substring(Show1, 1) >= "a" And bb.Substring(Show1, 1) <= "z" Then
                                g.DrawString(bb.Substring(Show1, 1), fonttype3, Brushes.Black, xx + H + 5 + 15 * Show1, 23 + yy - 12 - 5 + 2) '●●
                            ElseIf bb.Substring(Show1, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + H + 5 + 15 * Show1, 23 + yy - 12 + 2) ',小数点指数は2/3の大きさで表示
                            ElseIf bb.Substring(Show1, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + H + 5 + 15 * Show1, 23 + yy - 8)
                                flgf = True
                                g.DrawLine(pen1b, xx + H + 15 + 15 * (Show1 + 1), 25 + yy - 9, xx + H + 15 + 15 * (Show1 + 1) + 10, 25 + yy - 9)
                            ElseIf bb.Substring(Show1, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + H + 5 + 15 * Show1, 23 + yy - 8)
                                flgf = True
                                g.DrawLine(pen1b, xx + H + 15 + 15 * (Show1 + 1), 25 + yy - 9, xx + H + 15 + 15 * (Show1 + 1) + 25, 25 + yy - 9)
                            Else
                                If flgf = False Then
                                    g.DrawString(bb.Substring(Show1, 1), fonttype1, Brushes.Black, xx + H + 5 + 15 * Show1, 23 + yy - 12)
                                Else
                                    g.DrawString(bb.Substring(Show1, 1), fonttype1, Brushes.Black, xx + H + 5 + 15 * Show1, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' Bar and advance follow the denominator length: for two characters Show2
                        ' = 31, the bar runs from 5 to 44 px past the cursor and H grows by 43; l
                        ' grows by one more than the denominator length.
                        Show2 = bb.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + H + 5, 25 + yy - 12, xx + H + Show2 + 13, 25 + yy - 12)
                        H = H + Show2 + 7 + 5
                        l = l + bb.ToString.Length + 1
                    Else
                        ' With a numerator at least as long, the numerator starts at the cursor
                        ' and the denominator is the part shifted right, by sb plus sa2, 2 px more
                        ' when the numerator holds a root.
                        sb = (aa.ToString.Length - bb.ToString.Length) * 7
                        hikari = xx + H + 5 'hikariはルートの内容が終わりルートの範囲を示す横ぼう
                        hikaridouki = 0 'ルートの内容が始まったらhikaridoukiを１にすることで、ルートのマイナスの記号などが横棒に表示されないようにする
                        sc = 0
                        ww = 0
                        sa2 = 0
                        Show3 = 0
                        For Show1 = 0 To aa.Length - 1
                            If aa.Substring(Show1, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, hikari, yy - 12)
                                sc = hikari + 15 + 5 'ルートの範囲の横棒の記号を表示するとこ
                                hikari = hikari + 15 + 2 '下の●は関係ない
                                hikaridouki = 6 'hikaridoukiを１にすることで、この表示を境に、数式が横線にかかるようにする
                                sa2 = 2
                            ElseIf aa.Substring(Show1, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, hikari, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, hikari, yy - 4)
                                hikari = hikari + 14
                            ElseIf aa.Substring(Show1, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, hikari + 4, yy - 12) ',小数点指数は2/3の大きさで表示
                                hikari = hikari + 10
                            Else
                                If aa.Substring(Show1, 1) >= "a" And aa.Substring(Show1, 1) <= "z" Then
                                    g.DrawString(aa.Substring(Show1, 1), fonttype3, Brushes.Black, hikari, yy - 12 - 5)  '●●
                                Else
                                    g.DrawString(aa.Substring(Show1, 1), fonttype1, Brushes.Black, hikari, yy - 12)
                                End If
                                hikari = hikari + 14
                            End If
                            If hikaridouki = 6 Then
                                If aa.Substring(Show1, 1) = "+" Or aa.Substring(Show1, 1) = "-" Then  'hikaridouki=6はルートの範囲の横棒がひかれているときで
                                    Show3 = hikari + 5 - 14
                                End If
                            End If
                        Next
                        ' The overline of a numerator root runs from sc, 20 px right of the √, to
                        ' ww, 5 px past the last numerator character, unless a sign after the root
                        ' set Show3, which then ends it earlier.
                        If hikaridouki = 6 Then
                            ww = hikari + 5
                            If ww > Show3 And Show3 > 0 Then
                                g.DrawLine(pen1b, sc, yy - 11, Show3, yy - 11)
                            Else
                                g.DrawLine(pen1b, sc, yy - 11, ww, yy - 11)
                            End If
                        End If
                        For Show1 = 0 To bb.Length - 1
                            If bb.Substring(Show1, 1) >= "a" And bb.Substring(Show1, 1) <= "z" Then
                                g.DrawString(bb.Substring(Show1, 1), fonttype3, Brushes.Black, xx + H + 5 + sb + sa2 + 15 * Show1, 23 + yy - 12 - 5 + 2)  '●●
                            ElseIf bb.Substring(Show1, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + H + 5 + sb + sa2 + 15 * Show1, 23 + yy - 12 + 2) ',小数点指数は2/3の大きさで表示
                            ElseIf bb.Substring(Show1, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + H + 5 + sb + sa2 + 15 * Show1, 23 + yy - 8)
                                flgf = True
                                g.DrawLine(pen1b, xx + H + 15 + sb + sa2 + 15 * (Show1 + 1), 25 + yy - 9, xx + H + 15 + sb + sa2 + 15 * (Show1 + 1) + 10, 25 + yy - 9)
                            ElseIf bb.Substring(Show1, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + H + 5 + sb + sa2 + 15 * Show1, 23 + yy - 8)
                                flgf = True
                                g.DrawLine(pen1b, xx + H + 15 + sb + sa2 + 15 * (Show1 + 1), 25 + yy - 9, xx + H + 15 + sb + sa2 + 15 * (Show1 + 1) + 25, 25 + yy - 9)
                            Else
                                If flgf = False Then
                                    g.DrawString(bb.Substring(Show1, 1), fonttype1, Brushes.Black, xx + H + 5 + sb + sa2 + 15 * Show1, 23 + yy - 12)
                                Else
                                    g.DrawString(bb.Substring(Show1, 1), fonttype1, Brushes.Black, xx + H + 5 + sb + sa2 + 15 * Show1, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' For #12/5# with no root, Show2 = 33, the bar spans 5 to 40 px past the
                        ' cursor and H grows by 40; a root adds hikaridouki, 6 px, to both the bar
                        ' end and the advance.
                        Show2 = aa.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + H + 5, 25 + yy - 12, xx + H + Show2 + 7 + hikaridouki, 25 + yy - 12)
                        H = H + Show2 + 7 + 5 + hikaridouki - 5
                        l = l + aa.ToString.Length + 1
                    End If
                End If
            Else '$記号以外の英数文字だったら
                ' Any other character is drawn in fonttype1; half-width ones advance 14 px and one
                ' column, full-width ones 28 px and two columns, except the degree sign, two bytes
                ' in Shift_JIS, which advances 12 px but still counts two columns.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + H, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then '半角なら
                    H = H + 14
                    l = l + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        H = H + 12
                    Else
                        H = H + 28
                    End If
                    l = l + 2
                End If
            End If
            ' A row ends once l reaches 2 × su columns or H passes 27 × su px; with su = 20,
            ' twenty full-width characters reach l = 40 and H = 560, so the row breaks after the
            ' twentieth and the next one starts 40 px lower at H = 0.
            If l >= su * 2 Or H > 27 * su Then
                ' A comma or full stop that would open the new row is drawn at the end of the
                ' finished one; the extra Remove here plus the one at the end of the pass consume
                ' both characters, with a space appended to hold the length.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + H, yy)  '次の文字も桁の最後における文字かどうかを判断
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                sd = H
                l = 0
                yy = yy + h2
                H = 0
            End If
            st = st.Remove(0, 1)
        Next
        g6.Dispose()
        img6.Dispose()
    End Sub

    ''' <summary>
    ''' Lays out the same markup as gyou2, with the same widths, but has no Þ/Ý and no roots in
    ''' denominators. Its drawing calls target g3.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim H As Integer, l As Integer, h2 As Integer, K2 As Integer, K3 As Integer, B As Integer, neno As Integer, ten As Integer
        Dim sa As Integer, sa2 As Integer, sb As Integer, sc As Integer, sd As Integer
        Dim keisan As String, kansu As String, va As String, kansu2 As String, backs As String, buff As String, s As String, aa As String, bb As String
        Dim Show1 As Integer, Show2 As Integer, Show3 As Integer, Show1var As Integer, Show1end As Integer, ss As Integer, ww As Integer
        Dim img6 As New Bitmap(50, 100)
        Dim g6 As Graphics = Graphics.FromImage(img6)
        Dim hikari As Integer, hikaridouki As Integer
        h2 = 40
        yy = 12 + yy
        H = 0 '文字列カウント
        l = 0   '文字列カウント
        ' Passes run exactly as in gyou2: one character or markup run per pass, padding so st
        ' outlives the fixed pass count, and row breaks at 2 × su columns or 27 × su px with 40 px
        ' row spacing.
        For K2 = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, K2) < "{" Then '小文字ならひらがなだとみなす
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + H, yy - 6 + 2)  'ひらがなは1/4小さくしておく
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    H = H + 22
                Else
                    H = H + 15
                End If
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then  '英数文字だったら
                st = st.Remove(0, 1) + "   "
                K3 = st.IndexOf("$")
                keisan = Microsoft.VisualBasic.Left(st, K3)
                buff = ""
                For ss = 1 To keisan.Length + 2
                    buff = buff + " "
                Next
                st = st.Remove(0, K3) + buff
                g3.DrawString(keisan, fnti, Brushes.Black, xx + H + 3, yy)  'ふつうの大きさは小さくしておく
                H = H + keisan.Length * 32
                l = l + keisan.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + H + 3, yy - 12)
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + H + 3, yy - 12)
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + H + 3, yy)
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + H + 3, yy)
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                ' Here the whole 50 by 100 scratch bitmap is whitened before each bracket, so the
                ' stretched copy blanks a full 50 by 200 box on img3.
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img6, xx + H + 5, yy - 12, 50, 200)
                H = H + 11
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img6, xx + H + 3, yy - 12, 50, 200)
                H = H + 14 - 5 + 3
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img6, xx + H + 5, yy - 12, 50, 200)
                H = H + 11
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img6, xx + H + 3, yy - 12, 50, 200)
                H = H + 14 - 5 + 3
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then   '平方根なら
                st = st.Remove(0, 1) + "   "
                K3 = st.IndexOf("&")
                keisan = Microsoft.VisualBasic.Left(st, K3)
                buff = ""
                For ss = 1 To keisan.Length + 2
                    buff = buff + " "
                Next
                st = st.Remove(0, K3) + buff
                g3.DrawString("√", fnt, Brushes.Black, xx + H + 3, yy)
                H = H + 19
                l = l + 1
                kansu = keisan
                For ss = 1 To kansu.Length
                    If Microsoft.VisualBasic.Left(kansu, 1) >= "a" And Microsoft.VisualBasic.Left(kansu, K2) < "{" Then 'ひらがなは1/4小さくしておく
                        ' Radicand characters are drawn in the fixed fonts fntcc and fnt rather
                        ' than fonttype3 and fonttype1, so they keep regular weight when the bold
                        ' set is chosen.
                        g3.DrawString(Microsoft.VisualBasic.Left(kansu, 1), fntcc, Brushes.Black, xx + H, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(kansu, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            H = H + 18
                        Else
                            H = H + 18
                        End If
                        l = l + 1
                    ElseIf Microsoft.VisualBasic.Left(kansu, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + H, yy) 'ふつうの大きさは小さくしておく
                        H = H + 10
                        l = l + 1
                    ElseIf Microsoft.VisualBasic.Left(kansu, 1) >= "'" And Microsoft.VisualBasic.Left(kansu, 1) < ":" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(kansu, 1), fnt, Brushes.Black, xx + H, yy - 6 + 7)
                        H = H + 15
                        l = l + 1
                    Else
                        g3.DrawString(Microsoft.VisualBasic.Left(kansu, 1), fnt, Brushes.Black, xx + H, yy - 6 + 7)
                        H = H + 23
                        l = l + 1
                    End If
                    kansu = kansu.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + H - keisan.Length * 16 + 10, yy + 1, xx + H + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then   '割り算なら
                st = st.Remove(0, 1) + "   "
                K3 = st.IndexOf("@")
                keisan = Microsoft.VisualBasic.Left(st, K3)
                buff = ""
                For ss = 1 To keisan.Length + 2
                    buff = buff + " "
                Next
                st = st.Remove(0, K3) + buff
                g3.DrawString(keisan, fonttype1, Brushes.Black, xx + H + 3, yy)
                H = H + keisan.Length * 16
                l = l + keisan.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                K3 = st.IndexOf("¢")
                keisan = Microsoft.VisualBasic.Left(st, K3)
                buff = ""
                For ss = 1 To keisan.Length + 2
                    buff = buff + " "
                Next
                st = st.Remove(0, K3) + buff
                g3.DrawString(keisan, fonttype1, Brushes.Black, xx + H + 3, yy)
                If keisan.Length = 2 Then
                    g3.DrawArc(pen1b, xx + H + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + H + 8, yy - 2, 36, 10, 185, 170)
                End If
                H = H + keisan.Length * 16
                l = l + keisan.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then  'プルマイ
                g3.DrawString("+", fonttype1, Brushes.Black, xx + H + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + H + 3, yy + 8)
                H = H + 17
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + H + 3, yy)
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + H + 3, yy - 12)
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + H + 3, yy - 12)
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then      '分数なら
                st = st.Remove(0, 1) + "  "
                K3 = st.IndexOf("/")
                aa = Microsoft.VisualBasic.Left(st, K3)
                st = st.Remove(0, K3 + 1) + "                   　  "
                K3 = st.IndexOf("#")
                bb = Microsoft.VisualBasic.Left(st, K3)
                st = st.Remove(0, K3) + "                    　 "
                H = H + 2
                If aa = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + H, yy)
                    H = H + 15
                    l = l + 1
                ElseIf bb = "1" Then
                    g3.DrawString(aa, fonttype1, Brushes.Black, xx + H, yy)
                    H = H + aa.Length * 15
                    l = l + aa.ToString.Length
                Else
                    If aa.ToString.Length < bb.ToString.Length Then
                        sb = (bb.ToString.Length - aa.ToString.Length) * 7
                        hikari = xx + H + 5 'hikariはルートの内容が終わりルートの範囲を示す横ぼう
                        hikaridouki = 0 'ルートの内容が始まったらhikaridoukiを１にすることで、ルートのマイナスの記号などが横棒に表示されないようにする
                        sc = 0
                        ww = 0
                        sa2 = 0
                        Show3 = 0
                        For Show1 = 0 To aa.Length - 1
                            If aa.Substring(Show1, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, hikari + sb, yy - 12)
                                sc = hikari + 15 + 5 'ルートの範囲の横棒の記号を表示するとこ
                                hikari = hikari + 15 + 2 '下の●は関係ない
                                hikaridouki = 6 'hikaridoukiを１にすることで、この表示を境に、数式が横線にかかるようにする
                                sa2 = 2
                            ElseIf aa.Substring(Show1, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, hikari + sb, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, hikari + sb, yy - 4)
                                hikari = hikari + 14
                            ElseIf aa.Substring(Show1, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, hikari + sb + 4, yy - 12) ',小数点指数は2/3の大きさで表示
                                hikari = hikari + 10
                            Else
                                If aa.Substring(Show1, 1) >= "a" And aa.Substring(Show1, 1) <= "z" Then
                                    g3.DrawString(aa.Substring(Show1, 1), fonttype3, Brushes.Black, hikari + sb, yy - 12 - 5 + 2) '●●
                                Else
                                    g3.DrawString(aa.Substring(Show1, 1), fonttype1, Brushes.Black, hikari + sb, yy - 12)
                                End If
                                hikari = hikari + 14
                            End If
                            If hikaridouki = 6 Then
                                If aa.Substring(Show1, 1) = "+" Or aa.Substring(Show1, 1) = "-" Then  'hikaridouki=6はルートの範囲の横棒がひかれているときで
                                    Show3 = hikari + 5 - 14
                                End If 'qの位置でプラスマイナスが指定されている場合横線が書かれないことを保証している・Show3はマイナスの手前で止まることを保証
                            End If
                        Next
                        ' The overline starts at sc, 20 px right of the √, and both of its ends
                        ' shift by sb like the numerator; for #√2/123#, sb = 7, so it runs from sc
                        ' + 7 to hikari + 5 + 7, or to Show3 + 7 when a sign follows the root.
                        If hikaridouki = 6 Then g3.DrawLine(pen1b, sc + sb, yy - 11, If(Show3 > 0, Show3, hikari + 5) + sb, yy - 11)
                        ' Denominators here only tell lowercase letters from other characters;
                        ' with no flgf, non-letter denominator characters always sit 11 px below
                        ' the text line.
                        For Show1 = 0 To bb.Length - 1
                            If bb.Substring(Show1, 1) >= "a" And bb.Substring(Show1, 1) <= "z" Then
                                g3.DrawString(bb.Substring(Show1, 1), fonttype3, Brushes.Black, xx + H + 5 + 15 * Show1, 23 + yy - 12 - 5 + 2) '●●
                            Else
                                g3.DrawString(bb.Substring(Show1, 1), fonttype1, Brushes.Black, xx + H + 5 + 15 * Show1, 23 + yy - 12)
                            End If
                        Next
                        Show2 = bb.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + H + 5, 25 + yy - 12, xx + H + Show2 + 13, 25 + yy - 12)
                        H = H + Show2 + 7 + 5
                        l = l + bb.ToString.Length + 1
                    Else
                        ' With a numerator at least as long, the overline below runs unshifted
                        ' from sc, while denominators shift by sb plus sa2.
                        sb = (aa.ToString.Length - bb.ToString.Length) * 7
                        hikari = xx + H + 5 'hikariはルートの内容が終わりルートの範囲を示す横ぼう
                        hikaridouki = 0 'ルートの内容が始まったらhikaridoukiを１にすることで、ルートのマイナスの記号などが横棒に表示されないようにする
                        sc = 0
                        ww = 0
                        sa2 = 0
                        Show3 = 0
                        For Show1 = 0 To aa.Length - 1
                            If aa.Substring(Show1, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, hikari, yy - 12)
                                sc = hikari + 15 + 5 'ルートの範囲の横棒の記号を表示するとこ
                                hikari = hikari + 15 + 2 '下の●は関係ない
                                hikaridouki = 6 'hikaridoukiを１にすることで、この表示を境に、数式が横線にかかるようにする
                                sa2 = 2
                            ElseIf aa.Substring(Show1, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, hikari, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, hikari, yy - 4)
                                hikari = hikari + 14
                            ElseIf aa.Substring(Show1, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, hikari + 4, yy - 12) ',小数点指数は2/3の大きさで表示
                                hikari = hikari + 10
                            Else
                                If aa.Substring(Show1, 1) >= "a" And aa.Substring(Show1, 1) <= "z" Then
                                    g3.DrawString(aa.Substring(Show1, 1), fonttype3, Brushes.Black, hikari, yy - 12 - 5 + 2)  '●●
                                Else
                                    g3.DrawString(aa.Substring(Show1, 1), fonttype1, Brushes.Black, hikari, yy - 12)
                                End If
                                hikari = hikari + 14
                            End If
                            If hikaridouki = 6 Then
                                If aa.Substring(Show1, 1) = "+" Or aa.Substring(Show1, 1) = "-" Then  'hikaridouki=6はルートの範囲の横棒がひかれているときで
                                    Show3 = hikari + 5 - 14
                                End If
                            End If
                        Next
                        If hikaridouki = 6 Then
                            ww = hikari + 5
                            If ww > Show3 And Show3 > 0 Then
                                g3.DrawLine(pen1b, sc, yy - 11, Show3, yy - 11)
                            Else
                                g3.DrawLine(pen1b, sc, yy - 11, ww, yy - 11)
                            End If
                        End If
                        For Show1 = 0 To bb.Length - 1
                            If bb.Substring(Show1, 1) >= "a" And bb.Substring(Show1, 1) <= "z" Then
                                g3.DrawString(bb.Substring(Show1, 1), fonttype3, Brushes.Black, xx + H + 5 + sb + sa2 + 15 * Show1, 23 + yy - 12 - 5 + 2)  '●●
                            Else
                                g3.DrawString(bb.Substring(Show1, 1), fonttype1, Brushes.Black, xx + H + 5 + sb + sa2 + 15 * Show1, 23 + yy - 12)
                            End If
                        Next
                        Show2 = aa.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + H + 5, 25 + yy - 12, xx + H + Show2 + 7 + hikaridouki, 25 + yy - 12)
                        H = H + Show2 + 7 + 5 + hikaridouki - 5
                        l = l + aa.ToString.Length + 1
                    End If
                End If
            Else '$記号以外の英数文字だったら
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + H, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then '半角なら
                    H = H + 14
                    l = l + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        H = H + 12
                    Else
                        H = H + 28
                    End If
                    l = l + 2
                End If
            End If
            If l >= su * 2 Or H > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + H, yy)  '次の文字も桁の最後における文字かどうかを判断
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                sd = H
                l = 0
                yy = yy + h2
                H = 0
            End If
            st = st.Remove(0, 1)
        Next
        g6.Dispose()
        img6.Dispose()
    End Sub

    ''' <summary>
    ''' Runs gyou2's width and row-break arithmetic without drawing on any sheet and returns H, the
    ''' cursor offset from the start of the current row, at the last occurrence of stt; if stt never
    ''' occurs the result is 0, Integer's default. xx and yy do not affect the result: xx only feeds
    ''' the local hikari, and yy only moves at row breaks.
    ''' </summary>
    Function GyouItiEnd2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer, ByVal stt As String) As Integer
        Dim H As Integer, l As Integer, h2 As Integer, K2 As Integer, K3 As Integer, B As Integer, neno As Integer, ten As Integer
        Dim sa As Integer, sa2 As Integer, sb As Integer, sc As Integer, sd As Integer
        Dim keisan As String, kansu As String, va As String, kansu2 As String, backs As String, buff As String, s As String, aa As String, bb As String
        Dim Show1 As Integer, Show2 As Integer, Show3 As Integer, Show1var As Integer, Show1end As Integer, ss As Integer, ww As Integer
        Dim img6 As New Bitmap(50, 100)
        Dim g6 As Graphics = Graphics.FromImage(img6)
        Dim flgf As Boolean = False
        Dim hikari As Integer, hikaridouki As Integer
        h2 = 40
        yy = 12 + yy
        H = 0 '文字列カウント
        l = 0   '文字列カウント
        ' Every branch applies the same H and l updates as gyou2, since the returned offset only
        ' matches the drawn text if the widths agree.
        For K2 = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                flgf = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                flgf = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, K2) < "{" Then
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    H = H + 22
                Else
                    H = H + 15
                End If
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = stt Then
                GyouItiEnd2 = H
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then  '英数文字だったら
                st = st.Remove(0, 1) + "   "
                K3 = st.IndexOf("$")
                keisan = Microsoft.VisualBasic.Left(st, K3)
                buff = ""
                For ss = 1 To keisan.Length + 2
                    buff = buff + " "
                Next
                st = st.Remove(0, K3) + buff
                H = H + keisan.Length * 32
                l = l + keisan.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                ' The scratch bitmap is still drawn into, but nothing is copied out; only the
                ' widths count.
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                H = H + 11
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                H = H + 14 - 5 + 3
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                H = H + 11
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                H = H + 14 - 5 + 3
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then   '平方根なら
                st = st.Remove(0, 1) + "   "
                K3 = st.IndexOf("&")
                keisan = Microsoft.VisualBasic.Left(st, K3)
                buff = ""
                For ss = 1 To keisan.Length + 2
                    buff = buff + " "
                Next
                st = st.Remove(0, K3) + buff
                H = H + 19
                l = l + 1
                kansu = keisan
                For ss = 1 To kansu.Length
                    If Microsoft.VisualBasic.Left(kansu, 1) >= "a" And Microsoft.VisualBasic.Left(kansu, K2) < "{" Then 'ひらがなは1/4小さくしておく
                        If Microsoft.VisualBasic.Left(kansu, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            H = H + 18
                        Else
                            H = H + 18
                        End If
                        l = l + 1
                    ElseIf Microsoft.VisualBasic.Left(kansu, 1) = "^" Then
                        H = H + 10
                        l = l + 1
                    ElseIf Microsoft.VisualBasic.Left(kansu, 1) >= "'" And Microsoft.VisualBasic.Left(kansu, 1) < ":" Then
                        H = H + 15
                        l = l + 1
                    Else
                        H = H + 23
                        l = l + 1
                    End If
                    kansu = kansu.Remove(0, 1)
                Next
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then   '割り算なら
                st = st.Remove(0, 1) + "   "
                K3 = st.IndexOf("@")
                keisan = Microsoft.VisualBasic.Left(st, K3)
                buff = ""
                For ss = 1 To keisan.Length + 2
                    buff = buff + " "
                Next
                st = st.Remove(0, K3) + buff
                H = H + keisan.Length * 16
                l = l + keisan.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                K3 = st.IndexOf("¢")
                keisan = Microsoft.VisualBasic.Left(st, K3)
                buff = ""
                For ss = 1 To keisan.Length + 2
                    buff = buff + " "
                Next
                st = st.Remove(0, K3) + buff
                If keisan.Length = 2 Then
                Else
                End If
                H = H + keisan.Length * 16
                l = l + keisan.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then  'プルマイ
                H = H + 17
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                H = H + 12
                l = l + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then      '分数なら
                st = st.Remove(0, 1) + "  "
                K3 = st.IndexOf("/")
                aa = Microsoft.VisualBasic.Left(st, K3)
                st = st.Remove(0, K3 + 1) + "                   　  "
                K3 = st.IndexOf("#")
                bb = Microsoft.VisualBasic.Left(st, K3)
                st = st.Remove(0, K3) + "                    　 "
                H = H + 2
                If aa = "0" Then
                    H = H + 15
                    l = l + 1
                ElseIf bb = "1" Then
                    H = H + aa.Length * 15
                    l = l + aa.ToString.Length
                Else
                    If aa.ToString.Length < bb.ToString.Length Then
                        sb = (bb.ToString.Length - aa.ToString.Length) * 7
                        hikari = xx + H + 5 'hikariはルートの内容が終わりルートの範囲を示す横ぼう
                        hikaridouki = 0 'ルートの内容が始まったらhikaridoukiを１にすることで、ルートのマイナスの記号などが横棒に表示されないようにする
                        sc = 0
                        ww = 0
                        sa2 = 0
                        Show3 = 0
                        For Show1 = 0 To aa.Length - 1
                            If aa.Substring(Show1, 1) = "√" Then
                                sc = hikari + 15 + 5 'ルートの範囲の横棒の記号を表示するとこ
                                hikari = hikari + 15 + 2 '下の●は関係ない
                                hikaridouki = 6 'hikaridoukiを１にすることで、この表示を境に、数式が横線にかかるようにする
                                sa2 = 2
                                Show1end = hikari
                                Show1var = aa.Length - aa.IndexOf("√")
                            ElseIf aa.Substring(Show1, 1) = "Æ" Then
                                hikari = hikari + 14
                            ElseIf aa.Substring(Show1, 1) = "^" Then
                                hikari = hikari + 10
                            Else
                                If aa.Substring(Show1, 1) >= "a" And aa.Substring(Show1, 1) <= "z" Then
                                    '●●
                                Else
                                    '●●
                                End If
                                hikari = hikari + 14
                            End If
                            If hikaridouki = 6 Then
                                'hikaridoukiを１にすることで、ルートの開始後、1からなどを表示させないことをほしょう
                                If aa.Substring(Show1, 1) = "+" Or aa.Substring(Show1, 1) = "-" Then  'hikaridouki=6はルートの範囲の横棒がひかれているときで
                                    Show3 = hikari + 5 - 14
                                End If 'qの位置でプラスマイナスが指定されている場合横線が書かれないことを保証している・Show3はマイナスの手前で止まることを保証
                            End If
                        Next
                        If aa.IndexOf("√") > 0 Then
                        End If
                        ' Denominator passes only update flgf, which here has no bearing on the
                        ' width.
                        For Show1 = 0 To bb.Length - 1
                            If bb.Substring(Show1, 1) >= "a" And bb.Substring(Show1, 1) <= "z" Then
                                '●●
                            ElseIf bb.Substring(Show1, 1) = "^" Then
                            ElseIf bb.Substring(Show1, 1) = "ß" Then
                                flgf = True
                            ElseIf bb.Substring(Show1, 1) = "á" Then
                                flgf = True
                            Else
                                If flgf = False Then
                                Else
                                End If
                            End If
                        Next
                        Show2 = bb.ToString.Length * 13 + 5
                        H = H + Show2 + 7 + 5
                        l = l + bb.ToString.Length + 1
                    Else
                        sb = (aa.ToString.Length - bb.ToString.Length) * 7
                        hikari = xx + H + 5 'hikariはルートの内容が終わりルートの範囲を示す横ぼう
                        hikaridouki = 0 'ルートの内容が始まったらhikaridoukiを１にすることで、ルートのマイナスの記号などが横棒に表示されないようにする
                        sc = 0
                        ww = 0
                        sa2 = 0
                        Show3 = 0
                        For Show1 = 0 To aa.Length - 1
                            If aa.Substring(Show1, 1) = "√" Then
                                sc = hikari + 15 + 5 'ルートの範囲の横棒の記号を表示するとこ
                                hikari = hikari + 15 + 2
                                hikaridouki = 6 'hikaridoukiを１にすることで、この表示を境に、数式が横線にかかるようにする
                                sa2 = 2
                            ElseIf aa.Substring(Show1, 1) = "Æ" Then
                                hikari = hikari + 14
                            ElseIf aa.Substring(Show1, 1) = "^" Then
                                hikari = hikari + 10
                            Else
                                If aa.Substring(Show1, 1) >= "a" And aa.Substring(Show1, 1) <= "z" Then
                                    '●●
                                Else
                                    '●●
                                End If
                                hikari = hikari + 14
                            End If
                            If hikaridouki = 6 Then
                                If aa.Substring(Show1, 1) = "+" Or aa.Substring(Show1, 1) = "-" Then  'hikaridouki=6はルートの範囲の横棒がひかれているときで
                                    Show3 = hikari + 5 - 14
                                End If
                            End If
                        Next
                        If hikaridouki = 6 Then
                            ww = hikari + 5
                            If ww > Show3 And Show3 > 0 Then
                            Else
                            End If
                        End If
                        For Show1 = 0 To bb.Length - 1
                            If bb.Substring(Show1, 1) >= "a" And bb.Substring(Show1, 1) <= "z" Then
                                '●●
                            ElseIf bb.Substring(Show1, 1) = "^" Then
                            ElseIf bb.Substring(Show1, 1) = "ß" Then
                                flgf = True
                            ElseIf bb.Substring(Show1, 1) = "á" Then
                                flgf = True
                            Else
                                If flgf = False Then
                                Else
                                End If
                            End If
                        Next
                        ' Advance as in gyou2: for #12/5#, Show2 = 33 and H grows by 40, plus 6
                        ' when the numerator holds a root.
                        Show2 = aa.ToString.Length * 14 + 5
                        H = H + Show2 + 7 + 5 + hikaridouki - 5
                        l = l + aa.ToString.Length + 1
                    End If
                End If
            Else '$記号以外の英数文字だったら
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then '半角なら
                    H = H + 14
                    l = l + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        H = H + 12
                    Else
                        H = H + 28
                    End If
                    l = l + 2
                End If
            End If
            ' A row break resets H to 0, so an stt after a break is measured from the start of its
            ' own row.
            If l >= su * 2 Or H > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                sd = H
                l = 0
                yy = yy + h2
                H = 0
            End If
            st = st.Remove(0, 1)
        Next
        g6.Dispose()
        img6.Dispose()
    End Function

    Private Sub Form132_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' RadioButton1 on Form131 selects the bold font set, otherwise the regular set is used;
        ' the choice fixes fonttype1–fonttype4 for every later layout call.
        If Form131.RadioButton1.Checked = True Then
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
        Dim a As Integer, b As Integer, c As Integer
        ' Only entries 0 to 100 are copied; entries 101 to 120 keep their default values.
        For i = 0 To 100
            mondai(i) = Form131.mondai(i)
            moniti(i) = Form131.moniti(i)
            monkotas(i) = Form131.monkotas(i)
        Next
        ' Below, img2 is placed only on the question half and pic only on the answer half, with
        ' img4 on both.
        img2 = Form131.img2
        img4 = Form131.img4
        pic = Form131.pic
        ' The sheet is whitened first; the fill is 1310 px wide, 10 px more than img, and the
        ' excess falls outside the bitmap.
        g.FillRectangle(Brushes.White, 0, 0, 1310, 1940)
        b = 0
        ' With RadioButton3 checked, a class, number and name field in a 550 by 60 box is drawn at
        ' the top right, here and again 1040 px lower.
        If Form131.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50) 'タイトルの書きたし
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        ' b = 1040 is the answer half's vertical offset; each answer-half element repeats a
        ' question-half position plus b, so the title at y 10 becomes y 1050.
        b = 1040
        ' RadioButton40 picks a quiz-style title built from TextBox1 at x 190, otherwise
        ' TextBox2's text is used at x 100; the answer-half title gets 解答 appended.
        If Form131.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form131.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + b)
        Else
            g.DrawString(Form131.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + b)
        End If

        If Form131.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + b) 'タイトルの書きたし
            g.DrawRectangle(pen1b, 740, 30 + b, 550, 60)
        End If
        b = 0
        If Form131.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form131.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form131.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        ' moniti(1) selects one of four layouts; any other value leaves only titles and name boxes
        ' on the sheet.
        Select Case moniti(1)
            Case 1
                ' Question images go at y 150 and their text at yy 120, which gyou2 shifts to a
                ' line at y 132, just above the image; the left column starts at x 0 and the right
                ' at x 650.
                g.DrawImage(img4, 0, 150)
                gyou2(0, 120, "１." + mondai(1), 35)
                g.DrawImage(img2, 650, 150)
                gyou2(650, 120, "２." + mondai(2), 35)
                b = 1040
                a = 70
                g.DrawImage(img4, 0, 150 + b)
                gyou2(0, 120 + b, "１." + mondai(1), 35)
                ' The answer to question 1 is placed 50 px below its question text, starting at x
                ' 430.
                gyou2(430, 120 + b + 50, monkotas(1), 35)
                g.DrawImage(pic, 650, 150 + b)
                gyou2(650, 120 + b, "２." + mondai(2), 35)
                ' monkotas(3) is printed only when non-empty, at x 700 and y 1790.
                If monkotas(3) <> "" Then
                    gyou2(700, 120 + b + 630, monkotas(3), 35)
                End If
            Case 2
                g.DrawImage(img4, 0, 150)
                gyou2(0, 120, "１." + mondai(1), 35)
                g.DrawImage(img2, 650, 150)
                gyou2(650, 120, "２.", 20)
                ' The list monkotas(6)–(10) is measured up to the appended ";" at su = 35; past
                ' 560 px it is split over two rows at x 680, with the last item and the
                ' instruction on the second, otherwise mondai(2) is drawn whole. Five items of 40
                ' half-width, non-letter characters in all, plus two leading blanks and four
                ' commas, give 46 × 14 = 644 px, so the split is used.
                c = GyouItiEnd2(50, 170, "  " + monkotas(6) + "," + monkotas(7) + "," + monkotas(8) + "," + monkotas(9) + "," + monkotas(10) + ";", 35, ";")
                If c > 560 Then
                    gyou2(680, 120, "  " + monkotas(6) + "," + monkotas(7) + "," + monkotas(8) + "," + monkotas(9) + ",", 20)
                    gyou2(680, 160, monkotas(10) + "の点をとりなさい。", 20)
                Else
                    gyou2(680, 120, mondai(2), 20)
                End If
                b = 1040
                a = 70
                g.DrawImage(img4, 0, 150 + b)
                gyou2(0, 120 + b, "１." + mondai(1), 35)
                ' The answer half lists monkotas(1)–(5) joined by commas, 50 px below question 1.
                gyou2(50, 120 + b + 50, monkotas(1) + "," + monkotas(2) + "," + monkotas(3) + "," + monkotas(4) + "," + monkotas(5), 35)
                g.DrawImage(pic, 650, 150 + b)
                gyou2(650, 120 + b, "２.", 20)
                ' The measure repeats the string measured above, and xx and yy do not change the
                ' result, so c gets the same value.
                c = GyouItiEnd2(50, 120 + b + 50, "  " + monkotas(6) + "," + monkotas(7) + "," + monkotas(8) + "," + monkotas(9) + "," + monkotas(10) + ";", 35, ";")
                If c > 560 Then
                    gyou2(680, 120 + b, "  " + monkotas(6) + "," + monkotas(7) + "," + monkotas(8) + "," + monkotas(9) + ",", 20)
                    gyou2(680, 120 + b + 40, monkotas(10) + "の点をとりなさい。", 20)
                Else
                    gyou2(680, 120 + b, mondai(2), 20)
                End If
            Case 3
                g.DrawImage(img4, 0, 150)
                gyou2(0, 120, "１.", 35)
                gyou2(30, 120, mondai(1), 35)
                g.DrawImage(img2, 650, 150)
                gyou2(650, 120, "２.", 20)
                ' Question 2 is prefixed with 関数 after Trim strips its outer blanks; su = 21 lets
                ' its rows run to 42 columns or 567 px.
                gyou2(680, 120, " " + "関数" + Trim(mondai(2)), 21)
                b = 1040
                a = 70
                g.DrawImage(img4, 0, 150 + b)
                ' su = 5 is enough for the label: it breaks only at 10 columns or 135 px, while
                ' "１." takes 3 columns and 42 px.
                gyou2(0, 120 + b, "１.", 5)
                gyou2(30, 120 + b, mondai(1), 35)
                ' The answer line puts monkotas(1) after 式 and monkotas(2) after 変域, 50 px below
                ' question 1 at x 130.
                gyou2(130, 120 + b + 50, "式 " + monkotas(1) + "   変域 " + monkotas(2), 35)
                g.DrawImage(pic, 650, 150 + b)
                gyou2(650, 120 + b, "２.", 5)
                gyou2(680, 120 + b, " " + "関数" + Trim(mondai(2)), 21)
            Case 4
                ' Only one question here; the answer column at x 650 stacks monkotas(1), (2) and
                ' (5) 50 px apart with su = 10, giving rows of 20 columns or 270 px.
                g.DrawImage(img4, 0, 150)
                gyou2(0, 120, mondai(1), 35)
                b = 1040
                g.DrawImage(img4, 0, 150 + b)
                gyou2(0, 120 + b, mondai(1), 35)
                gyou2(650, 120 + b, monkotas(1), 10)
                gyou2(650, 120 + b + 50, monkotas(2), 10)
                gyou2(650, 120 + b + 100, monkotas(5), 10)
                ' The brace spans the repeated monkotas(1) and monkotas(2) rows given y 1360 and
                ' 1410, which are indented to x 670 to clear it.
                gkakko(650, 120 + b + 210, 150)
                gyou2(670, 120 + b + 200, monkotas(1), 10)
                gyou2(670, 120 + b + 250, monkotas(2), 10)
                ' Both answers, with every "y=" removed, are joined by "="; for y=2x+1 and y=-x+4
                ' the row reads 2x+1=-x+4, followed by rows x= monkotas(3) and y= monkotas(4).
                gyou2(690, 120 + b + 300, monkotas(1).Replace("y=", "") + "=" + monkotas(2).Replace("y=", ""), 10)
                gyou2(690, 120 + b + 350, "x=" + monkotas(3), 10)
                gyou2(690, 120 + b + 400, "y=" + monkotas(4), 10)
        End Select
        ' PictureBox1 shows img, the image the print handler and the clipboard copy read back.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks for confirmation and, on Yes, puts the displayed image on the clipboard, then shows a
    ''' confirmation box.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
    MessageBoxButtons.YesNo,
    MessageBoxIcon.Asterisk)
        If result = DialogResult.Yes Then

            With PictureBox1
                If .Image IsNot Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        Else
        End If
    End Sub
End Class
