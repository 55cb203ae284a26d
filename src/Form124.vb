Imports System.Drawing.Printing
Imports System.Windows.Forms
Public Class Form124
    ''' <summary>
    ''' canvas is a public 1310x1940 bitmap, and gc is its Graphics. Because both are Public, other
    ''' forms can reach them. The sheet this form shows and prints is built on img through g, not on
    ''' canvas.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)

    Dim memoryImage As Bitmap
    ''' <summary>
    ''' img is the 1300x1940 sheet bitmap. g draws on it for every gyou2 call and for gkakko.
    ''' Form124_Load hands img to PictureBox1, and pd_PrintPage scales it from these pixel sizes.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(1300, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As Bitmap = New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is a 300x600 surface drawn through g3. Only kakko and gyou23 write to it, and nothing
    ''' in this form puts it on the sheet or in the PictureBox.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Each font is built once with the form and kept for its lifetime. Sizes are in points.
    ''' Form124_Load points fonttype1 to fonttype4 at one member of each plain/bold pair: fnt or
    ''' fntb, fntt or fnttb, fntcc or fntccb, and fntTaitol1 or fntTaitol2.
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
    ''' pen1b is the one-pixel pen for every fraction bar, root overline and arc that gyou2 and
    ''' gyou23 draw.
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
    ''' Each array holds indices 0 to 120 (121 entries), copied from Form121 in Form124_Load.
    ''' </summary>
    Public moniti(120) As Integer
    Public monkotas(120) As String
    Public mondai(120) As String
    Public monstkota0(120) As String
    Public monstkota1(120) As String
    Public monstkota2(120) As String
    ''' <summary>
    ''' This returns the byte count of the text in Shift_JIS. Callers compare it with Length to tell
    ''' full-width characters from half-width ones. On .NET Framework, GetEncoding("Shift_JIS")
    ''' needs no registered provider.
    ''' </summary>
    Shared Function LenB(ByVal stTarget As String) As Integer
        ' 8ビット文字セットのコードページを指定してEncodingオブジェクトを取得する
        Dim sjisEnc As System.Text.Encoding = _
            System.Text.Encoding.GetEncoding("Shift_JIS")
        ' Shift JIS（8 ビット文字セット) で指定された文字列を 
        ' バイトに変換した際のバイト数を取得する
        LenB = sjisEnc.GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' This returns the last iLength characters, or the whole string when iLength exceeds its
    ''' length. A negative iLength makes Substring throw.
    ''' </summary>
    Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' When iLength equals the length, the Else arm runs Substring(0) and returns the whole
        ' string. For example, sRight("abcd", 2) gives Substring(2), which is "cd".
        If iLength > stTarget.Length Then
            sRight = stTarget
        Else
            sRight = stTarget.Substring(stTarget.Length - iLength)
        End If
    End Function
    ''' <summary>
    ''' This returns the first iLength characters, or the whole string when iLength exceeds its
    ''' length. A negative iLength makes Substring throw.
    ''' </summary>
    Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' For example, sLeft("abcd", 2) gives Substring(0, 2), which is "ab". sLeft("abcd", 9)
        ' returns "abcd" unchanged through the first arm.
        If iLength > stTarget.Length Then
            sLeft = stTarget
        Else
            sLeft = stTarget.Substring(0, iLength)
        End If
    End Function
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' A new PrintDocument is made on every click, so each print job gets exactly one PrintPage
        ' handler and handlers never pile up across clicks.
        Dim pd As New PrintDocument() '印刷するPrintDocumentオブジェクトの作成 
        AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage 'PrintPageイベントハンドラの追加 
        Dim dlg As New PrintDialog() '印刷ダイアログを表示する 
        ' Giving the dialog the document lets the printer the user picks be written into
        ' pd.PrinterSettings, which is the printer pd.Print later uses.
        dlg.Document = pd
        Dim pageDlg As New PageSetupDialog() 'PageSetupDialogオブジェクトの作成 

        pageDlg.Document = pd
        ' Margins are in hundredths of an inch, so 150 means 1.5 inches on each side. Because
        ' Document was set first, PageSettings is pd.DefaultPageSettings, and these values reach
        ' the print job.
        pageDlg.PageSettings.Margins.Top = 150
        pageDlg.PageSettings.Margins.Bottom = 150
        pageDlg.PageSettings.Margins.Right = 150
        pageDlg.PageSettings.Margins.Left = 150

        ' The print dialog comes first and page setup second; cancelling either one prints
        ' nothing.
        If dlg.ShowDialog() = DialogResult.OK Then
            'ページ設定ダイアログを表示する 
            If pageDlg.ShowDialog() = DialogResult.OK Then
                ' Print raises PrintPage again and again until a handler leaves HasMorePages
                ' False. pd_PrintPage always does, so exactly one page is produced.
                pd.Print() '印刷 
            End If
        End If
    End Sub

    ''' <summary>
    ''' The whole sheet is scaled to fit MarginBounds, keeping the proportions of the 1300x1940
    ''' image. PictureBox1.Image must be set, which Form124_Load does.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, _
    e As System.Drawing.Printing.PrintPageEventArgs)
        '余白を取得する
        Dim margin As System.Drawing.Rectangle = e.MarginBounds
        ' If no image had been assigned, pimg would be Nothing and the Width read below would
        ' throw. Form124_Load assigning PictureBox1.Image is what prevents that.
        Dim pimg As Image = PictureBox1.Image
        ' The smaller of the two ratios makes the whole image fit. For example, if MarginBounds is
        ' 550x800 hundredths of an inch, the ratios are 550/1300 ≈ 0.423 and 800/1940 ≈ 0.412. The
        ' height ratio 0.412 wins, giving a 536x800 area.
        Dim scale As Double = Math.Min(margin.Width / pimg.Width, margin.Height / pimg.Height)
        ' The rectangle keeps the margin's top-left corner but takes the scaled size. Any leftover
        ' width or height stays blank on the right or bottom rather than being centred.
        margin = New Rectangle(margin.X, margin.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        '画像の印刷
        e.Graphics.DrawImage(PictureBox1.Image, margin)
        ' The sheet always prints as a single page.
        e.HasMorePages = False '印刷するページに続きがある場合はTrue
    End Sub
    ''' <summary>
    ''' This draws "{" from fntc into a 30x60 tile and stretches it to 30 by bai on g3, so bai sets
    ''' the brace height.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        ' The tile is made fresh for each brace and disposed at the end, so nothing from an
        ' earlier call carries over into it.
        Dim img4 As Bitmap = New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The tile is placed 10 px left of xx and 13 px above yy. Its 60 px height is stretched to
        ' bai, so 60 keeps the glyph at native size and 120 doubles it, while the width stays at
        ' 30.
        g3.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' This is the same brace as kakko, but drawn onto the sheet through g.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        ' gkakko matches kakko step for step except for the target surface, so any offset change
        ' should be made in both.
        Dim img4 As Bitmap = New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' This lays out one marked-up line on the sheet bitmap g, starting at (xx, yy+12), taking one
    ''' character or one delimited token per pass. i is the x advance from xx and j the width in
    ''' half-width units. fonttype1 to fonttype3 are Nothing until Form124_Load assigns them, so
    ''' this must not run earlier.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        ' cls is the line spacing in pixels, added to yy each time the line wraps.
        Dim cls As Integer
        Dim i As Integer
        Dim j As Integer
        Dim yi As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim tp As Integer
        Dim px As Integer
        Dim s0 As String
        Dim s1 As String
        Dim s2 As String
        Dim s3 As String
        Dim s4 As String
        ' img4 is a scratch tile that all four bracket branches reuse, each clearing it to white
        ' first. It is disposed once after the loop.
        Dim img4 As Bitmap = New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        ' SIMATA lives for the whole call, not per token. A Þ early in the string therefore still
        ' lowers plain denominator characters in every later fraction until a Ý appears.
        Dim SIMATA As Boolean = False
        ' kk takes i at each wrap, but gyou2 never reads it back. kk1 and kk2 feed only the root
        ' overline in the narrow-numerator fraction branch.
        Dim kk, kk1, kk2, keta, ketamax As Integer
        cls = 40
        ' With the 12 px shift, the numerator and raised digits drawn at yy-12 land exactly on the
        ' yy the caller passed. Plain text and the denominator sit lower in the row.
        yy = 12 + yy
        i = 0
        j = 0
        kk = 0

        ' The pass count is fixed at the starting length, but a delimited token ($..$, &..&, @..@,
        ' ¢..¢, #../..#) is consumed in a single pass. Each such branch pads st with spaces so st
        ' stays longer than the passes left; without that the Remove at the end of the pass would
        ' run on an empty string and throw. The padding is then drawn as blanks, and each blank
        ' still adds to i and j.
        For yi = 1 To st.Length
            ' Þ and Ý only switch SIMATA; they draw nothing and add no width.
            If Strings.Left(st, 1) = "Þ" Then
                SIMATA = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                SIMATA = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, yi) < "{" Then
                ' Letters in this branch are drawn in fonttype3, 4 px above the plain-text
                ' baseline (yy-6+2).
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + i, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i = i + 22
                Else
                    i = i + 15
                End If
                j = j + 1
            ElseIf Strings.Left(st, 1) = "$" Then '文字
                ' This needs a closing "$"; without it IndexOf gives -1 and Strings.Left throws.
                ' The body is drawn in one call at 32 px per character, so "$abc$" advances i by
                ' 96.
                st = st.Remove(0, 1) & "   "
                ' After the opening "$" is removed, i1 is the length of the body. Tracing
                ' "$ab$cd": st becomes "ab$cd   ", so i1 = 2 and s2 = "ab". s3 is four spaces, and
                ' st becomes "$cd   " followed by those four spaces.
                i1 = st.IndexOf("$")
                ' An empty token "$$" gives i1 = 0, so s2 is empty, s3 is two spaces, nothing is
                ' drawn and i does not move.
                s2 = Strings.Left(st, i1)
                s3 = ""
                ' The opening delimiter removal adds 3 spaces, and this loop adds body length + 2
                ' more. Once the closing delimiter is removed at the end of the pass, st is 3
                ' characters longer than when the pass began.
                For i2 = 1 To (s2.Length + 2)
                    s3 = s3 & " "
                Next
                ' This drops the body but leaves the closing delimiter first, so the Remove at the
                ' end of the pass consumes it.
                st = st.Remove(0, i1) & s3
                g.DrawString(s2, fnti, Brushes.Black, xx + i + 3, yy)
                i = i + s2.Length * 32
                j = j + s2.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small "2" or "3" raised 12 px. "^", "~" and "¡" draw "2", "3" or
                ' "4" at text level. Each takes 12 px.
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
                ' Brackets are drawn into the 50x100 img4 and pasted at 50x200, doubling their
                ' height so they reach across a stacked fraction. The negative x shifts the glyph
                ' left within the tile.
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ' Only the glyph's top-left 50x100 region is kept. Pasting it at double height
                ' makes the bracket span both the numerator row and the denominator row below it.
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + i + 5, yy - 12, 50, 200)
                i = i + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + i + 3, yy - 12, 50, 200)
                ' A closing bracket advances 12 px (14-5+3) and an opening one 11 px, leaving the
                ' closing glyph a little more room before the next character.
                i = i + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + i + 5, yy - 12, 50, 200)
                i = i + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + i + 3, yy - 12, 50, 200)
                i = i + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' A root token is "&radicand&". It draws √, then each radicand character: letters
                ' at 18 px, "^" as a small 2 at 10 px, ' through 9 at 15 px, and others at 23 px.
                ' It needs a closing "&" just like "$".
                st = st.Remove(0, 1) & "   "
                i1 = st.IndexOf("&")
                s2 = Strings.Left(st, i1)
                s3 = ""
                For i2 = 1 To (s2.Length + 2)
                    s3 = s3 & " "
                Next
                st = st.Remove(0, i1) & s3
                ' The √ sign uses fnt whatever typeface was chosen, while the letters and digits
                ' under it follow fonttype1 and fonttype3.
                g.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)
                i = i + 19
                j = j + 1
                s1 = s2
                ' s1 is a working copy of the radicand. Each iteration inspects its first
                ' character and then removes it, so the loop runs exactly s2.Length times.
                For x As Integer = 1 To s2.Length
                    If Strings.Left(s1, 1) >= "a" And Strings.Left(s1, yi) < "{" Then
                        g.DrawString(Strings.Left(s1, 1), fonttype3, Brushes.Black, xx + i, yy - 6 + 3)
                        ' Both arms add 18 px, so inside a root m and w get the same width as
                        ' other letters, unlike the 22 px they get outside.
                        If Strings.Left(s1, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            i = i + 18
                        Else
                            i = i + 18
                        End If
                        j = j + 1
                    ElseIf Strings.Left(s1, 1) = "^" Then
                        ' Inside a root, "^" is drawn as a 2 in the small fntt at the baseline,
                        ' not raised, and takes 10 px.
                        g.DrawString("2", fntt, Brushes.Black, xx + i, yy)
                        i = i + 10
                        j = j + 1
                    ElseIf Strings.Left(s1, 1) >= "'" And Strings.Left(s1, 1) < ":" Then
                        g.DrawString(Strings.Left(s1, 1), fonttype1, Brushes.Black, xx + i, yy - 6 + 7)
                        i = i + 15
                        j = j + 1
                    Else
                        ' Any other radicand character, such as a full-width character, is drawn
                        ' in fonttype1 and takes 23 px.
                        g.DrawString(Strings.Left(s1, 1), fonttype1, Brushes.Black, xx + i, yy - 6 + 7)
                        i = i + 23
                        j = j + 1
                    End If
                    s1 = s1.Remove(0, 1)
                Next x
                ' The overline starts s2.Length*16 - 10 px left of the current position. For
                ' example, "&12&" from i = 0 ends at i = 49, and the overline runs from xx+27 to
                ' xx+54.
                g.DrawLine(pen1b, xx + i - s2.Length * 16 + 10, yy + 1, xx + i + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                i1 = st.IndexOf("@")
                s2 = Strings.Left(st, i1)
                s3 = ""
                For i2 = 1 To (s2.Length + 2)
                    s3 = s3 & " "
                Next
                st = st.Remove(0, i1) & s3
                ' This is a plain text run in fonttype1 at 16 px per character, and it needs a
                ' closing "@".
                g.DrawString(s2, fonttype1, Brushes.Black, xx + i + 3, yy)
                i = i + s2.Length * 16
                j = j + s2.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                i1 = st.IndexOf("¢")
                s2 = Strings.Left(st, i1)
                s3 = ""
                For i2 = 1 To (s2.Length + 2)
                    s3 = s3 & " "
                Next
                st = st.Remove(0, i1) & s3
                ' The arc sweeps 170° from 185°, and GDI+ angles run clockwise, so it covers the
                ' upper half of the ellipse above the text. It is 24 px wide for two characters
                ' and 36 px otherwise.
                g.DrawString(s2, fonttype1, Brushes.Black, xx + i + 3, yy)
                If s2.Length = 2 Then
                    g.DrawArc(pen1b, xx + i + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + i + 8, yy - 2, 36, 10, 185, 170)
                End If
                i = i + s2.Length * 16
                j = j + s2.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' This draws + over - in a single 17 px cell.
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
                ' The form is "#numerator/denominator#". s2 takes the text before "/" and s3 the
                ' text up to the closing "#". Both markers are required: a missing one makes
                ' IndexOf return -1, and Strings.Left throws on a negative length.
                st = st.Remove(0, 1) & "  "
                ' i1 is the numerator length, since the opening "#" was already removed. For
                ' "#1/2#x", st is "1/2#x  " at this point, so i1 = 1 and s2 = "1".
                i1 = st.IndexOf("/")
                s2 = Strings.Left(st, i1)
                ' Removing i1+1 drops both the numerator and the "/". In the example, st now
                ' starts "2#x", so the next IndexOf finds "#" at 1 and s3 = "2".
                st = st.Remove(0, i1 + 1) & "                   　  "
                i1 = st.IndexOf("#")
                s3 = Strings.Left(st, i1)
                ' This leaves the closing "#" at the front of st, and the Remove at the end of the
                ' pass consumes it, as in the other delimited tokens.
                st = st.Remove(0, i1) & "                    　 "
                ' The 2 px gap separates the fraction from whatever came before it on the line.
                i = i + 2
                ' A numerator of "0" prints just 0, and a denominator of "1" prints the numerator
                ' inline; neither case draws a bar.
                If s2 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + i, yy)
                    i = i + 15
                    j = j + 1
                ElseIf s3 = "1" Then
                    ' With denominator 1, the numerator is printed inline at 15 px per character
                    ' and the "/1" disappears. For example, "#5/1#" prints just 5.
                    g.DrawString(s2, fonttype1, Brushes.Black, xx + i, yy)
                    i = i + s2.Length * 15
                    j = j + s2.ToString.Length
                ElseIf s2.ToString.Length < s3.ToString.Length Then
                    ' keta centres the shorter numerator over the denominator, at 7 px (half a 14
                    ' px cell) for each extra denominator character. For example, s2 = "1" and s3
                    ' = "12" give keta = 7, which shifts the numerator 7 px right.
                    keta = (s3.ToString.Length - s2.ToString.Length) * 7

                    ' px is an absolute x cursor for the numerator row. It starts 5 px into the
                    ' fraction and grows by each numerator character's width.
                    px = xx + i + 5
                    i2 = 0
                    i3 = 0
                    i1 = 0
                    tp = 0
                    ketamax = 0
                    For k As Integer = 0 To s2.Length - 1
                        If s2.Substring(k, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, px + keta, yy - 12)
                            ' i3 marks where a root overline would start, 5 px past the 15 px √
                            ' cell. i2 = 6 flags that a √ was seen and later widens the bar, and
                            ' tp shifts the denominator 2 px.
                            i3 = px + 15 + 5
                            px = px + 15 + 2
                            i2 = 6
                            tp = 2
                            ' kk1 is the x just after the √, and kk2 counts the characters from
                            ' the √ to the end of the numerator, the √ included. For "√3", kk2 is
                            ' 2.
                            kk1 = px
                            kk2 = s2.Length - s2.IndexOf("√")
                        ElseIf s2.Substring(k, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, px + keta, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, px + keta, yy - 4)
                            px = px + 14
                        ElseIf s2.Substring(k, 1) = "^" Then
                            ' A "^" in the numerator is drawn as a small 2 raised 4 px past the
                            ' cursor and takes 10 px instead of 14.
                            g.DrawString("2", fonttype2, Brushes.Black, px + keta + 4, yy - 12)
                            px = px + 10
                        ElseIf s2.Substring(k, 1) >= "a" And s2.Substring(k, 1) <= "z" Then
                            g.DrawString(s2.Substring(k, 1), fonttype3, Brushes.Black, px + keta, yy - 12 - 5 + 2)
                            px = px + 14
                        Else
                            g.DrawString(s2.Substring(k, 1), fonttype1, Brushes.Black, px + keta, yy - 12)
                            px = px + 14
                        End If

                        ' After a √ (i2 = 6), ketamax records a point 5 px into the last + or -
                        ' seen. For example, a sign drawn at px 100 sets ketamax to 105.
                        If i2 = 6 Then
                            If s2.Substring(k, 1) = "+" Or s2.Substring(k, 1) = "-" Then
                                ketamax = px + 5 - 14
                            End If
                        End If
                    Next
                    If s2.IndexOf("√") >= 0 Then
                        ' Without a sign after the √, the overline runs from kk1 to kk1+15*kk2-7,
                        ' both shifted by keta. For "√3" that is 23 px, starting 17 px past where
                        ' the √ was drawn.
                        g.DrawLine(pen1b, kk1 + keta, yy - 11, If(ketamax > 0, ketamax + keta, kk1 + keta + 15 * kk2 - 7), yy - 11 + 0)
                    End If
                    ' Denominator characters go on a fixed 15 px grid from xx+i+5, on a row 23 px
                    ' below the numerator row, at yy+11.
                    For k As Integer = 0 To s3.Length - 1
                        If s3.Substring(k, 1) >= "a" And s3.Substring(k, 1) <= "z" Then
                            g.DrawString(s3.Substring(k, 1), fonttype3, Brushes.Black, xx + i + 5 + 15 * k, 23 + yy - 12 - 5 + 2)
                        ElseIf s3.Substring(k, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + i + 5 + 15 * k, 23 + yy - 12 + 2)
                        ElseIf s3.Substring(k, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + i + 5 + 15 * k, 23 + yy - 8)
                            SIMATA = True
                            ' The denominator root overline starts 25 px right of where its √ was
                            ' drawn. It is 10 px long for ß and 25 px long for á.
                            g.DrawLine(pen1b, xx + i + 15 + 15 * (k + 1), 25 + yy - 9, xx + i + 15 + 15 * (k + 1) + 10, 25 + yy - 9)
                        ElseIf s3.Substring(k, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + i + 5 + 15 * k, 23 + yy - 8)
                            SIMATA = True
                            g.DrawLine(pen1b, xx + i + 15 + 15 * (k + 1), 25 + yy - 9, xx + i + 15 + 15 * (k + 1) + 25, 25 + yy - 9)
                        Else
                            ' SIMATA is set by Þ, ß or á and stays set until a Ý. While it is set,
                            ' plain denominator characters are drawn 4 px lower.
                            If SIMATA = False Then
                                ' Plain denominator characters use fonttype1 at yy+11, or at yy+15
                                ' while SIMATA is set.
                                g.DrawString(s3.Substring(k, 1), fonttype1, Brushes.Black, xx + i + 5 + 15 * k, 23 + yy - 12)
                            Else
                                g.DrawString(s3.Substring(k, 1), fonttype1, Brushes.Black, xx + i + 5 + 15 * k, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' Here the bar width follows the denominator at 13 px per character plus 5.
                    ' For s3 = "12", keta = 31, the bar runs from xx+i+5 to xx+i+44, and i
                    ' advances 43 px.
                    keta = s3.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + keta + 13, 25 + yy - 12)
                    i = i + keta + 7 + 5
                    ' The denominator length plus one becomes the fraction's share of the line's
                    ' half-width units, which the wrap test below counts.
                    j = j + s3.ToString.Length + 1
                Else
                    ' When the numerator is at least as long as the denominator, keta becomes the
                    ' shift applied to the denominator instead. For s2 = "12" and s3 = "3", keta
                    ' is 7.
                    keta = (s2.ToString.Length - s3.ToString.Length) * 7
                    px = xx + i + 5
                    i2 = 0
                    i3 = 0
                    i1 = 0
                    tp = 0
                    ketamax = 0
                    For k As Integer = 0 To s2.Length - 1
                        If s2.Substring(k, 1) = "√" Then
                            ' In this branch the numerator starts at px with no keta offset,
                            ' because the numerator sets the width and the denominator is centred
                            ' under it.
                            g.DrawString("√", fonttype1, Brushes.Black, px, yy - 12)
                            i3 = px + 15 + 5
                            px = px + 15 + 2
                            i2 = 6
                            tp = 2
                        ElseIf s2.Substring(k, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, px, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, px, yy - 4)
                            px = px + 14
                        ElseIf s2.Substring(k, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, px + 4, yy - 12)
                            px = px + 10
                        ElseIf s2.Substring(k, 1) >= "a" And s2.Substring(k, 1) <= "z" Then
                            ' Letters here are drawn 5 px above the other numerator characters, 2
                            ' px higher than in the narrow-numerator branch.
                            g.DrawString(s2.Substring(k, 1), fonttype3, Brushes.Black, px, yy - 12 - 5)
                            px = px + 14
                        Else
                            g.DrawString(s2.Substring(k, 1), fonttype1, Brushes.Black, px, yy - 12)
                            px = px + 14
                        End If
                        If i2 = 6 Then
                            If s2.Substring(k, 1) = "+" Or s2.Substring(k, 1) = "-" Then
                                ketamax = px + 5 - 14
                            End If
                        End If
                    Next
                    ' The root overline starts just past the √. It stops at ketamax when a + or -
                    ' followed the √ and ketamax lies before the end; otherwise it runs to the end
                    ' of the numerator.
                    If i2 = 6 Then
                        ' i1 is the numerator's right edge plus 5, the default end of the root
                        ' overline.
                        i1 = px + 5

                        If i1 > ketamax And ketamax > 0 Then
                            g.DrawLine(pen1b, i3, yy - 11, ketamax, yy - 11 + 0)
                        Else
                            g.DrawLine(pen1b, i3, yy - 11, i1, yy - 11 + 0)
                        End If
                    End If
                    For k As Integer = 0 To s3.Length - 1
                        If s3.Substring(k, 1) >= "a" And s3.Substring(k, 1) <= "z" Then
                            ' tp moves every denominator character 2 px further right when the
                            ' numerator contains a √, on top of the keta centring.
                            g.DrawString(s3.Substring(k, 1), fonttype3, Brushes.Black, xx + i + 5 + keta + tp + 15 * k, 23 + yy - 12 - 5 + 2)
                        ElseIf s3.Substring(k, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + i + 5 + keta + tp + 15 * k, 23 + yy - 12 + 2)
                        ElseIf s3.Substring(k, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + i + 5 + keta + tp + 15 * k, 23 + yy - 8)
                            SIMATA = True
                            g.DrawLine(pen1b, xx + i + 15 + keta + tp + 15 * (k + 1), 25 + yy - 9, xx + i + 15 + keta + tp + 15 * (k + 1) + 10, 25 + yy - 9)
                        ElseIf s3.Substring(k, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + i + 5 + keta + tp + 15 * k, 23 + yy - 8)
                            SIMATA = True
                            g.DrawLine(pen1b, xx + i + 15 + keta + tp + 15 * (k + 1), 25 + yy - 9, xx + i + 15 + keta + tp + 15 * (k + 1) + 25, 25 + yy - 9)
                        Else
                            If SIMATA = False Then
                                g.DrawString(s3.Substring(k, 1), fonttype1, Brushes.Black, xx + i + 5 + keta + tp + 15 * k, 23 + yy - 12)
                            Else
                                g.DrawString(s3.Substring(k, 1), fonttype1, Brushes.Black, xx + i + 5 + keta + tp + 15 * k, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' The bar follows the numerator at 14 px per character plus 5, lengthened by
                    ' i2 when a √ was present. For s2 = "12" and s3 = "3" with no root, keta = 33,
                    ' the bar ends at xx+i+40, and i advances 40 px.
                    keta = s2.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + keta + 7 + i2, 25 + yy - 12)
                    i = i + keta + 7 + 5 + i2 - 5
                    ' The numerator length plus one is added to j, mirroring how the other branch
                    ' counts the denominator.
                    j = j + s2.ToString.Length + 1
                End If
            Else
                ' Any character no branch claims, including the spaces padded into st, is drawn in
                ' fonttype1 on the baseline.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + i, yy)
                ' A character whose Shift_JIS byte count equals its length counts as half-width:
                ' 14 px and one unit of j. Otherwise it counts as full-width: two units and 28 px.
                ' The exception is °, which is two bytes but only 12 px wide.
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
            ' j counts half-width units, so the line breaks after su*2 units or once i passes
            ' 27*su px. With su = 30 that is 60 units or 810 px. The next line starts cls (40) px
            ' lower, back at xx.
            If j >= su * 2 Or i > 27 * su Then
                ' Closing punctuation that follows the break is drawn at the end of this line
                ' instead of opening the next. Appending a space and dropping the current
                ' character keeps the length unchanged, and the Remove below then consumes the
                ' punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + i, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                ' kk is overwritten at each wrap, but gyou2 never reads it.
                kk = i
                j = 0
                yy = yy + cls
                i = 0
            End If
            ' Every pass ends by dropping the first character of st. For a delimited token, that
            ' character is the closing delimiter the branch left at the front.
            st = st.Remove(0, 1)
        Next yi
        ' The scratch tile is released only after the loop, because every bracket branch in the
        ' loop reuses it.
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' This uses the same markup as gyou2 but renders into g3, the 300x600 img3. It has no Þ/Ý
    ''' markers, and the root body uses fntcc and fnt whatever typeface was picked.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim cls As Integer
        Dim i As Integer
        Dim j As Integer
        Dim yi As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim tp As Integer
        Dim px As Integer
        Dim s0 As String
        Dim s1 As String
        Dim s2 As String
        Dim s3 As String
        Dim s4 As String
        Dim img4 As Bitmap = New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        Dim kk, kk1, kk2, keta, ketamax As Integer
        cls = 40
        yy = 12 + yy
        i = 0
        j = 0
        kk = 0
        For yi = 1 To st.Length

            ' Here the letter test is a plain "a" to "z" range on the first character alone.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + i, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i = i + 22
                Else
                    i = i + 15
                End If
                j = j + 1
            ElseIf Strings.Left(st, 1) = "$" Then '文字
                st = st.Remove(0, 1) & "   "
                i1 = st.IndexOf("$")
                s2 = Strings.Left(st, i1)
                s3 = ""
                For i2 = 1 To (s2.Length + 2)
                    s3 = s3 & " "
                Next
                st = st.Remove(0, i1) & s3
                g3.DrawString(s2, fnti, Brushes.Black, xx + i + 3, yy)
                i = i + s2.Length * 32
                j = j + s2.Length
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
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + i + 5, yy - 12, 50, 200)
                i = i + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + i + 3, yy - 12, 50, 200)
                i = i + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + i + 5, yy - 12, 50, 200)
                i = i + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + i + 3, yy - 12, 50, 200)
                i = i + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                i1 = st.IndexOf("&")
                s2 = Strings.Left(st, i1)
                s3 = ""
                For i2 = 1 To (s2.Length + 2)
                    s3 = s3 & " "
                Next
                st = st.Remove(0, i1) & s3
                ' As in gyou2, the √ uses fnt. Here the radicand's digits and other characters
                ' also use fnt rather than fonttype1.
                g3.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)
                i = i + 19
                j = j + 1
                s1 = s2
                For x As Integer = 1 To s2.Length
                    If Strings.Left(s1, 1) >= "a" And Strings.Left(s1, yi) < "{" Then
                        g3.DrawString(Strings.Left(s1, 1), fntcc, Brushes.Black, xx + i, yy - 6 + 3)
                        If Strings.Left(s1, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            i = i + 18
                        Else
                            i = i + 18
                        End If
                        j = j + 1
                    ElseIf Strings.Left(s1, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + i, yy)
                        i = i + 10
                        j = j + 1
                    ElseIf Strings.Left(s1, 1) >= "'" And Strings.Left(s1, 1) < ":" Then
                        g3.DrawString(Strings.Left(s1, 1), fnt, Brushes.Black, xx + i, yy - 6 + 7)
                        i = i + 15
                        j = j + 1
                    Else
                        g3.DrawString(Strings.Left(s1, 1), fnt, Brushes.Black, xx + i, yy - 6 + 7)
                        i = i + 23
                        j = j + 1
                    End If
                    s1 = s1.Remove(0, 1)
                Next x
                g3.DrawLine(pen1b, xx + i - s2.Length * 16 + 10, yy + 1, xx + i + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                i1 = st.IndexOf("@")
                s2 = Strings.Left(st, i1)
                s3 = ""
                For i2 = 1 To (s2.Length + 2)
                    s3 = s3 & " "
                Next
                st = st.Remove(0, i1) & s3
                g3.DrawString(s2, fonttype1, Brushes.Black, xx + i + 3, yy)
                i = i + s2.Length * 16
                j = j + s2.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                i1 = st.IndexOf("¢")
                s2 = Strings.Left(st, i1)
                s3 = ""
                For i2 = 1 To (s2.Length + 2)
                    s3 = s3 & " "
                Next
                st = st.Remove(0, i1) & s3
                g3.DrawString(s2, fonttype1, Brushes.Black, xx + i + 3, yy)
                If s2.Length = 2 Then
                    g3.DrawArc(pen1b, xx + i + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + i + 8, yy - 2, 36, 10, 185, 170)
                End If
                i = i + s2.Length * 16
                j = j + s2.Length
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
                i1 = st.IndexOf("/")
                s2 = Strings.Left(st, i1)
                st = st.Remove(0, i1 + 1) & "                   　  "
                i1 = st.IndexOf("#")
                s3 = Strings.Left(st, i1)
                st = st.Remove(0, i1) & "                    　 "
                i = i + 2
                If s2 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + i, yy)
                    i = i + 15
                    j = j + 1
                ElseIf s3 = "1" Then
                    g3.DrawString(s2, fonttype1, Brushes.Black, xx + i, yy)
                    i = i + s2.Length * 15
                    j = j + s2.ToString.Length
                Else
                    If s2.ToString.Length < s3.ToString.Length Then
                        keta = (s3.ToString.Length - s2.ToString.Length) * 7
                        px = xx + i + 5
                        i2 = 0
                        i3 = 0
                        i1 = 0
                        tp = 0
                        ketamax = 0
                        For k As Integer = 0 To s2.Length - 1
                            If s2.Substring(k, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, px + keta, yy - 12)
                                i3 = px + 15 + 5
                                px = px + 15 + 2
                                i2 = 6
                                tp = 2
                            ElseIf s2.Substring(k, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, px + keta, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, px + keta, yy - 4)
                                px = px + 14
                            ElseIf s2.Substring(k, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, px + keta + 4, yy - 12)
                                px = px + 10
                            ElseIf s2.Substring(k, 1) >= "a" And s2.Substring(k, 1) <= "z" Then
                                g3.DrawString(s2.Substring(k, 1), fonttype3, Brushes.Black, px + keta, yy - 12 - 5 + 2)
                                px = px + 14
                            Else
                                g3.DrawString(s2.Substring(k, 1), fonttype1, Brushes.Black, px + keta, yy - 12)
                                px = px + 14
                            End If
                            If i2 = 6 Then
                                If s2.Substring(k, 1) = "+" Or s2.Substring(k, 1) = "-" Then
                                    ketamax = px + 5 - 14
                                End If
                            End If
                        Next
                        ' The narrow-numerator root overline is drawn in a single line here. It
                        ' runs from i3 to either ketamax or the numerator end plus 5, with keta
                        ' added to both ends.
                        If i2 = 6 Then g3.DrawLine(pen1b, i3 + keta, yy - 11, If(ketamax > 0, ketamax, px + 5) + keta, yy - 11)
                        ' The denominator here handles only letters and everything else. A "^", ß
                        ' or á is drawn as its own glyph in fonttype1, with no raised 2, root sign
                        ' or overline.
                        For k As Integer = 0 To s3.Length - 1
                            If s3.Substring(k, 1) >= "a" And s3.Substring(k, 1) <= "z" Then
                                g3.DrawString(s3.Substring(k, 1), fonttype3, Brushes.Black, xx + i + 5 + 15 * k, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(s3.Substring(k, 1), fonttype1, Brushes.Black, xx + i + 5 + 15 * k, 23 + yy - 12)
                            End If
                        Next
                        keta = s3.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + keta + 13, 25 + yy - 12)
                        i = i + keta + 7 + 5
                        j = j + s3.ToString.Length + 1
                    Else
                        keta = (s2.ToString.Length - s3.ToString.Length) * 7
                        px = xx + i + 5
                        i2 = 0
                        i3 = 0
                        i1 = 0
                        tp = 0
                        ketamax = 0
                        For k As Integer = 0 To s2.Length - 1
                            If s2.Substring(k, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, px, yy - 12)
                                i3 = px + 15 + 5
                                px = px + 15 + 2
                                i2 = 6
                                tp = 2
                            ElseIf s2.Substring(k, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, px, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, px, yy - 4)
                                px = px + 14
                            ElseIf s2.Substring(k, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, px + 4, yy - 12)
                                px = px + 10
                            ElseIf s2.Substring(k, 1) >= "a" And s2.Substring(k, 1) <= "z" Then
                                g3.DrawString(s2.Substring(k, 1), fonttype3, Brushes.Black, px, yy - 12 - 5 + 2)
                                px = px + 14
                            Else
                                g3.DrawString(s2.Substring(k, 1), fonttype1, Brushes.Black, px, yy - 12)
                                px = px + 14
                            End If
                            If i2 = 6 Then
                                If s2.Substring(k, 1) = "+" Or s2.Substring(k, 1) = "-" Then
                                    ketamax = px + 5 - 14
                                End If
                            End If
                        Next
                        If i2 = 6 Then
                            i1 = px + 5
                            If i1 > ketamax And ketamax > 0 Then
                                g3.DrawLine(pen1b, i3, yy - 11, ketamax, yy - 11 + 0)
                            Else
                                g3.DrawLine(pen1b, i3, yy - 11, i1, yy - 11 + 0)
                            End If
                        End If
                        For k As Integer = 0 To s3.Length - 1
                            If s3.Substring(k, 1) >= "a" And s3.Substring(k, 1) <= "z" Then
                                g3.DrawString(s3.Substring(k, 1), fonttype3, Brushes.Black, xx + i + 5 + keta + tp + 15 * k, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(s3.Substring(k, 1), fonttype1, Brushes.Black, xx + i + 5 + keta + tp + 15 * k, 23 + yy - 12)
                            End If
                        Next
                        keta = s2.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + keta + 7 + i2, 25 + yy - 12)
                        i = i + keta + 7 + 5 + i2 - 5
                        j = j + s2.ToString.Length + 1
                    End If
                End If
            Else
                ' Width and unit counting for ordinary characters match gyou2, so a string wraps
                ' at the same point in both routines.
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
            ' The wrap rule is the same as gyou2's. On the 300 px wide img3, any text past x 300
            ' is clipped rather than wrapped, unless su is small enough.
            If j >= su * 2 Or i > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + i, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                kk = i
                j = 0
                yy = yy + cls
                i = 0
            End If
            st = st.Remove(0, 1)

        Next yi
        ' The tile is disposed once after all passes, as in gyou2.
        g4.Dispose()
        img4.Dispose()

    End Sub
    ''' <summary>
    ''' This walks the same markup with the same advances as gyou2 but draws nothing. It returns kk,
    ''' the x advance from the line start at the last "," seen, or 0 when there is none. A "," then
    ''' adds 14 px as in gyou2, and kk is not reset when the line wraps.
    ''' </summary>
    Public Function GyouItiEnd(xx As Integer, yy As Integer, st As String, su As Integer) As Integer
        Dim cls As Integer
        Dim i As Integer
        Dim j As Integer
        Dim yi As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim tp As Integer
        Dim px As Integer
        ' lineEnd takes i at each wrap, but the function returns kk, not lineEnd.
        Dim lineEnd As Integer
        Dim s0 As String
        Dim s1 As String
        Dim s2 As String
        Dim s3 As String
        Dim s4 As String
        ' The bracket branches still draw into this tile, but the tile is never pasted anywhere,
        ' so no visible output comes from it.
        Dim img4 As Bitmap = New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        ' SIMATA is tracked as in gyou2, but here it changes no advance, so it has no effect on
        ' the returned value.
        Dim SIMATA As Boolean = False
        Dim kk, kk1, kk2, keta, ketamax As Integer
        cls = 40
        yy = 12 + yy
        i = 0
        j = 0
        kk = 0
        For yi = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                SIMATA = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                SIMATA = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, yi) < "{" Then
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i = i + 22
                Else
                    i = i + 15
                End If
                j = j + 1
            ElseIf Strings.Left(st, 1) = "," Then
                kk = i
                i = i + 14
                j = j + 1
            ElseIf Strings.Left(st, 1) = "$" Then '文字
                st = st.Remove(0, 1) & "   "
                i1 = st.IndexOf("$")
                s2 = Strings.Left(st, i1)
                s3 = ""
                For i2 = 1 To (s2.Length + 2)
                    s3 = s3 & " "
                Next
                st = st.Remove(0, i1) & s3
                ' Each advance here must match gyou2's for the same token. If one side changes
                ' without the other, the returned comma position no longer matches what is drawn.
                i = i + s2.Length * 32
                j = j + s2.Length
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
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                i = i + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                i = i + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                i = i + 11
                j = j + 1

            ElseIf Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                i = i + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                i1 = st.IndexOf("&")
                s2 = Strings.Left(st, i1)
                s3 = ""
                For i2 = 1 To (s2.Length + 2)
                    s3 = s3 & " "
                Next
                st = st.Remove(0, i1) & s3
                i = i + 19
                j = j + 1
                s1 = s2
                For x As Integer = 1 To s2.Length
                    If Strings.Left(s1, 1) >= "a" And Strings.Left(s1, yi) < "{" Then
                        If Strings.Left(s1, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            i = i + 18
                        Else
                            i = i + 18
                        End If
                        j = j + 1
                    ElseIf Strings.Left(s1, 1) = "^" Then
                        i = i + 10
                        j = j + 1
                    ElseIf Strings.Left(s1, 1) >= "'" And Strings.Left(s1, 1) < ":" Then
                        i = i + 15
                        j = j + 1
                    Else
                        i = i + 23
                        j = j + 1
                    End If
                    s1 = s1.Remove(0, 1)
                Next x
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                i1 = st.IndexOf("@")
                s2 = Strings.Left(st, i1)
                s3 = ""
                For i2 = 1 To (s2.Length + 2)
                    s3 = s3 & " "
                Next
                st = st.Remove(0, i1) & s3
                i = i + s2.Length * 16
                j = j + s2.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                i1 = st.IndexOf("¢")
                s2 = Strings.Left(st, i1)
                s3 = ""
                For i2 = 1 To (s2.Length + 2)
                    s3 = s3 & " "
                Next
                st = st.Remove(0, i1) & s3
                If s2.Length = 2 Then
                Else
                End If
                i = i + s2.Length * 16
                j = j + s2.Length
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
                ' The "#" token is parsed and padded exactly as in gyou2, so st is consumed at the
                ' same rate and later characters keep the same x positions.
                st = st.Remove(0, 1) & "  "
                i1 = st.IndexOf("/")
                s2 = Strings.Left(st, i1)
                st = st.Remove(0, i1 + 1) & "                   　  "
                i1 = st.IndexOf("#")
                s3 = Strings.Left(st, i1)
                st = st.Remove(0, i1) & "                    　 "
                i = i + 2
                If s2 = "0" Then
                    i = i + 15
                    j = j + 1
                ElseIf s3 = "1" Then
                    i = i + s2.Length * 15
                    j = j + s2.ToString.Length
                Else
                    If s2.ToString.Length < s3.ToString.Length Then
                        keta = (s3.ToString.Length - s2.ToString.Length) * 7
                        px = xx + i + 5
                        i2 = 0
                        i3 = 0
                        i1 = 0
                        tp = 0
                        ketamax = 0
                        For k As Integer = 0 To s2.Length - 1
                            If s2.Substring(k, 1) = "√" Then
                                i3 = px + 15 + 5
                                px = px + 15 + 2
                                i2 = 6
                                tp = 2
                                kk1 = px
                                kk2 = s2.Length - s2.IndexOf("√")
                            ElseIf s2.Substring(k, 1) = "Æ" Then
                                px = px + 14
                            ElseIf s2.Substring(k, 1) = "^" Then
                                px = px + 10
                            ElseIf s2.Substring(k, 1) >= "a" And s2.Substring(k, 1) <= "z" Then
                                px = px + 14
                            Else
                                px = px + 14
                            End If

                            If i2 = 6 Then
                                If s2.Substring(k, 1) = "+" Or s2.Substring(k, 1) = "-" Then
                                    ketamax = px + 5 - 14
                                End If
                            End If
                        Next
                        If s2.IndexOf("√") > 0 Then
                        End If
                        For k As Integer = 0 To s3.Length - 1
                            If s3.Substring(k, 1) >= "a" And s3.Substring(k, 1) <= "z" Then
                            ElseIf s3.Substring(k, 1) = "^" Then
                            ElseIf s3.Substring(k, 1) = "ß" Then
                                SIMATA = True
                            ElseIf s3.Substring(k, 1) = "á" Then
                                SIMATA = True
                            Else
                                If SIMATA = False Then
                                Else
                                End If
                            End If
                        Next
                        keta = s3.ToString.Length * 13 + 5
                        ' The fraction's advance matches gyou2's wide-denominator branch. For s3 =
                        ' "12", i moves 43 px.
                        i = i + keta + 7 + 5
                        j = j + s3.ToString.Length + 1
                    Else
                        keta = (s2.ToString.Length - s3.ToString.Length) * 7
                        px = xx + i + 5
                        i2 = 0
                        i3 = 0
                        i1 = 0
                        tp = 0
                        ketamax = 0
                        For k As Integer = 0 To s2.Length - 1
                            If s2.Substring(k, 1) = "√" Then
                                i3 = px + 15 + 5
                                px = px + 15 + 2
                                i2 = 6
                                tp = 2
                            ElseIf s2.Substring(k, 1) = "Æ" Then
                                px = px + 14
                            ElseIf s2.Substring(k, 1) = "^" Then
                                px = px + 10
                            ElseIf s2.Substring(k, 1) >= "a" And s2.Substring(k, 1) <= "z" Then
                                px = px + 14
                            Else
                                px = px + 14
                            End If
                            If i2 = 6 Then
                                If s2.Substring(k, 1) = "+" Or s2.Substring(k, 1) = "-" Then
                                    ketamax = px + 5 - 14
                                End If
                            End If
                        Next
                        If i2 = 6 Then
                            i1 = px + 5
                            If i1 > ketamax And ketamax > 0 Then
                            Else
                            End If
                        End If
                        For k As Integer = 0 To s3.Length - 1
                            If s3.Substring(k, 1) >= "a" And s3.Substring(k, 1) <= "z" Then
                            ElseIf s3.Substring(k, 1) = "^" Then
                            ElseIf s3.Substring(k, 1) = "ß" Then
                                SIMATA = True
                            ElseIf s3.Substring(k, 1) = "á" Then
                                SIMATA = True
                            Else
                                If SIMATA = False Then
                                Else
                                End If
                            End If
                        Next
                        keta = s2.ToString.Length * 14 + 5
                        ' This matches gyou2's wide-numerator advance. For s2 = "12" with no root,
                        ' i moves 40 px, or 46 px when a √ sets i2 to 6.
                        i = i + keta + 7 + 5 + i2 - 5
                        j = j + s2.ToString.Length + 1
                    End If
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
            ' Wrapping resets i, so a comma found after a wrap yields an x measured from the start
            ' of its own line.
            If j >= su * 2 Or i > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                lineEnd = i
                j = 0
                yy = yy + cls
                i = 0
            End If
            st = st.Remove(0, 1)
        Next yi
        g4.Dispose()
        img4.Dispose()
        ' The result is the last comma's offset from the line start, or 0 when st has no ",". A
        ' string whose only comma is the first character also yields 0.
        GyouItiEnd = kk
    End Function
    ''' <summary>
    ''' These stay Nothing until Form124_Load, and every drawing routine reads them.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' The typeface comes from Form121: RadioButton1 checked picks the bold set. These assignments
    ''' must come before any gyou2 call below.
    ''' </summary>
    Private Sub Form124_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Form121 is read through its default instance. The radio button's state at load time
        ' fixes the typeface for everything drawn on this sheet, and later changes have no effect
        ' until the form loads again.
        If Form121.RadioButton1.Checked = True Then
            ' The bold set is fntb (20 pt bold), fnttb (12 pt bold), fntccb (22 pt bold italic)
            ' and fntTaitol2 (40 pt bold). The plain set uses the same sizes without bold.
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

        ' Form121's arrays must reach index 120, or this loop throws IndexOutOfRangeException.
        For n As Integer = 0 To 120
            ' The elements are copied into this form's own arrays, so later reassignments in
            ' Form121's arrays do not show here. The loops below draw only indexes 1 to 114.
            mondai(n) = Form121.mondai(n)
            moniti(n) = Form121.moniti(n)

            monstkota0(n) = Form121.monstkota0(n)
            monstkota1(n) = Form121.monstkota1(n)
            monstkota2(n) = Form121.monstkota2(n)
            monkotas(n) = Form121.monkotas(n)
        Next
        ' A new Bitmap starts fully transparent, so the sheet gets a white background before
        ' anything is drawn.
        g.FillRectangle(Brushes.White, 0, 0, 1310, 1940)


        ' The sheet has three columns, 435 px apart, each with 38 rows 50 px apart, holding
        ' problems 1–38, 39–76 and 77–114. The label is jj+400, so problem 1 shows as "401.". The
        ' last row starts at y 1850 (+12), inside the 1940 px height.
        For jj As Integer = 1 To 38

            ' Each row's text is the label, ". ", the problem, "=" and the answer, all passed to
            ' gyou2 as one markup string. su = 30 sets the wrap point.
            gyou2(0, (50 * (jj - 1)), (jj + 400).ToString & ". " & mondai(jj) & "=" & monkotas(jj), 30)
        Next


        For jj As Integer = 39 To 76

            ' The second column starts at x 435, and its first row, problem 39, is labelled
            ' "439.".
            gyou2(435, (50 * (jj - 39)), (jj + 400).ToString & ". " & mondai(jj) & "=" & monkotas(jj), 30)
        Next

        For jj As Integer = 77 To 114

            ' The third column starts at x 870 and reaches 870 plus the text width, inside the
            ' 1300 px sheet for short lines.
            gyou2(870, (50 * (jj - 77)), (jj + 400).ToString & ". " & mondai(jj) & "=" & monkotas(jj), 30)
        Next

        ' The PictureBox shows img itself, so printing and copying both use this bitmap.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Clicking the picture asks before copying. Only Yes puts the image on the clipboard, and No
    ''' leaves the clipboard untouched.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        'ユーザーの選択によってメッセージボックスを表示する
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
                                                 MessageBoxButtons.YesNo,
                                                 MessageBoxIcon.Asterisk)

        '選択されたボタンによって処理を分岐する
        If result = System.Windows.Forms.DialogResult.Yes Then
            '「はい」が選択された時

            With PictureBox1
                'クリップボードに、PictureBox1イメージを画像形式でコピーする
                If Not (.Image Is Nothing) Then
                    ' True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With

            ' This confirmation appears after any Yes, even in the case where the image was
            ' Nothing and nothing was copied.
            MessageBox.Show("クリックボードにコピーしました。")

        End If

    End Sub


End Class
