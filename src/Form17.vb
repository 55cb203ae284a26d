' Builds a printable quiz sheet and its answer sheet on one 1310×1940 bitmap, then shows, prints
' or copies it. On load, the form copies question data and settings from Form11 and chooses a bold
' or regular font set. It then draws the question half from y=0 and the answer half from y=1040,
' in the same layout. gyou2 does the text drawing: it reads inline marker characters for
' fractions, roots, exponents and brackets, and wraps lines itself. gyou23 and kakko draw the same
' way on the smaller img3 bitmap. Because the drawing methods read the fonttype fields, they only
' work after Form17_Load has set them.
Imports System.Drawing
Imports System.Drawing.Printing

Public Class Form17
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the page bitmap. Load, gyou2 and gkakko draw on it through g, and Load hands the same
    ''' object to PictureBox1, so printing and the clipboard both use it. Questions sit near the top
    ''' and answers start 1040 px down.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 (300×600) is the target of kakko and gyou23 through g3; neither method draws on the
    ''' page bitmap.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Form17_Load copies one of two font sets into fonttype1..fonttype4, and the drawing methods
    ''' read only those four fields. fntc, fnti, fntcc, fnt and fntt are also used directly in
    ''' places.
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
    Dim rnd As New Random
    ''' <summary>
    ''' moniti, monkotas, monstkota and mondai are filled from Form11 at indices 0..100 in Load.
    ''' moniti(1) chooses the layout (1 or 4), and moniti(10) = 3 widens the drawn rule by 30 px.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' These are Nothing until Form17_Load assigns them. Calling gyou2 or gyou23 before then passes
    ''' a null Font to DrawString, which throws.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Returns the Shift_JIS byte count. gyou2 and gyou23 compare it with the character count to
    ''' tell one-byte characters (width 14, 1 unit) from two-byte ones (width 28, 2 units). For
    ''' example, "A" gives 1 and "あ" gives 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function


    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is longer. For
    ''' example, sRight("abcde", 2) is "de" and sRight("ab", 5) is "ab". A negative iLength makes
    ''' the start index pass the end, and Substring throws.
    ''' </summary>
    Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If
    End Function


    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is longer. For
    ''' example, sLeft("abcde", 2) is "ab". A negative iLength makes Substring throw.
    ''' </summary>
    Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If
    End Function
    ''' <summary>
    ''' Printing runs only if the user accepts both the print dialog and then the page setup dialog.
    ''' Cancelling either one prints nothing.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim pd = New PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        Dim dlg = New PrintDialog()
        dlg.Document = pd

        Dim ps = New PageSetupDialog()

        ' Document must be set before the margins. Assigning it makes PageSettings the document's
        ' default page settings, so the 150 margins (hundredths of an inch) apply to the printed
        ' page and are the starting values in the dialog.
        ps.Document = pd
        ps.PageSettings.Margins.Top = 150
        ps.PageSettings.Margins.Bottom = 150
        ps.PageSettings.Margins.Right = 150
        ps.PageSettings.Margins.Left = 150
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If ps.ShowDialog() = Windows.Forms.DialogResult.OK Then
                pd.Print()
            End If
        End If

    End Sub
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)

        Dim leftMargin As Integer = e.MarginBounds.Left
        Dim topMargin As Integer = e.MarginBounds.Top

        Dim pt = e.Graphics
        Dim rect = e.MarginBounds

        ' The whole 1310×1940 image is scaled to fit the margin rectangle on one page, keeping its
        ' aspect ratio.
        Dim pimg As Image = PictureBox1.Image
        ' Uses the smaller of the two ratios so the image fits both ways. For example, with a
        ' 650×900 margin box, 650/1310 ≈ 0.496 and 900/1940 ≈ 0.464, so the scale is 0.464 and the
        ' image is drawn at about 608×900.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        pt.DrawImage(PictureBox1.Image, rect)

        ' The whole sheet fits on one page, so printing always stops after this call.
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws "{" on a white 30×60 tile and stretches the tile to 30 wide by bai tall on img3 at
    ''' (xx−10, yy−13), so bai sets the brace height. The tile's white background is drawn as well.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Same as kakko, but the stretched brace goes onto the page bitmap through g instead of img3.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Draws st on the page starting at (xx, yy) and wraps lines. su is the line width in
    ''' full-width characters, i is the x offset in the current line, and su3 counts half-width
    ''' units used. Each pass handles the first character of st and then removes it. Marker
    ''' characters select special output: paired markers ($…$, &amp;…&amp;, @…@, ¢…¢) enclose a
    ''' group, and #num/den# is a fraction. Þ and Ý turn rut on and off, which lowers plain
    ''' denominator characters by 4 px.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim i, j, su3, A, B, CH, tst, ich, gostx, gosty, gostx2, gostx3, gostx4, sa, n As Integer
        Dim w, e, rrp, st2, st3 As String
        Dim t As Integer
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        Dim rut As Boolean = False
        ' j is the line pitch: each wrap moves yy down 40 px. The +12 moves the first baseline
        ' down to match the offsets that the branches use.
        j = 40
        yy = 12 + yy
        i = 0
        su3 = 0
        ' The loop bound is read once from the starting length. Multi-character tokens therefore
        ' append at least as many spaces as they remove, so st never runs out before the loop
        ' does; the extra passes only draw blanks.
        For n = 1 To st.Length
            ' Þ and Ý draw nothing and do not advance i. They only set or clear rut, which later
            ' changes the height of plain characters in fraction denominators.
            If Strings.Left(st, 1) = "Þ" Then	'角括弧{のときふち
                rut = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                rut = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, n) < "{" Then		'英単語の表示なら
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + i, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i = i + 22
                Else
                    i = i + 15
                End If
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "$" Then		'英単語なら
                ' Example for "$cat$ is": st becomes "cat$ is   " and ich = 3, so w = "cat". With
                ' 5 spaces added, st becomes "$ is        ", and the Remove at the end of the pass
                ' drops the closing $. If the closing marker is missing, ich is −1 and
                ' Strings.Left throws.
                st = st.Remove(0, 1) + "   "
                ich = st.IndexOf("$")
                w = Strings.Left(st, ich)
                rrp = ""
                For ini As Integer = 1 To w.Length + 2
                    rrp = rrp + " "
                Next ini
                st = st.Remove(0, ich) + rrp
                g.DrawString(w, fnti, Brushes.Black, xx + i + 3, yy)
                ' The word is drawn as one string but advanced 32 px per character. Wrapping is
                ' checked only after the whole group, so a group is never split across lines.
                i = i + w.Length * 32
                su3 = su3 + w.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then		'数学の太指数表示なら
                g.DrawString("2", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then		'数学の太指数表示なら
                g.DrawString("3", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "~" Then		'数学の下付指数表示なら
                g.DrawString("3", fonttype2, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then		'数学の下付指数表示なら
                g.DrawString("4", fonttype2, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then		'左の丸カッコなら
                ' Brackets are drawn on the 50×100 scratch tile and stretched to 50×200, which
                ' makes them twice as tall as the text so they can enclose a stacked fraction.
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + i + 5, yy - 12, 50, 200)
                i = i + 11
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then		'右の丸カッコなら
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + i + 3, yy - 12, 50, 200)
                i = i + 14 - 5 + 3
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then		'左のみカッコなら
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + i + 5, yy - 12, 50, 200)
                i = i + 11
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then		'右のみカッコなら
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + i + 3, yy - 12, 50, 200)
                i = i + 14 - 5 + 3
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "&" Then		'数学の表示なら
                st = st.Remove(0, 1) + "   "
                ich = st.IndexOf("&")
                w = Strings.Left(st, ich)
                rrp = ""
                For ini As Integer = 1 To w.Length + 2
                    rrp = rrp + " "
                Next ini
                st = st.Remove(0, ich) + rrp
                ' The &…& group draws a root sign and then each radicand character with its own
                ' width: letters 18, ^ 10, digits and ASCII from ' to 9 15, others 23. The bar at
                ' yy+1 is then drawn back over them at about 16 px per character.
                g.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)
                i = i + 19
                su3 = su3 + 1
                st2 = w
                For ini As Integer = 1 To w.Length
                    If Strings.Left(st2, 1) >= "a" And Strings.Left(st2, n) < "{" Then		'英単語の表示なら
                        g.DrawString(Strings.Left(st2, 1), fonttype3, Brushes.Black, xx + i, yy - 6 + 3)
                        If Strings.Left(st2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            i = i + 18
                        Else
                            i = i + 18
                        End If
                        su3 = su3 + 1
                    ElseIf Strings.Left(st2, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + i, yy)
                        i = i + 10
                        su3 = su3 + 1
                    ElseIf Strings.Left(st2, 1) >= "'" And Strings.Left(st2, 1) < ":" Then		'記家の亜数なら
                        g.DrawString(Strings.Left(st2, 1), fonttype1, Brushes.Black, xx + i, yy - 6 + 7)
                        i = i + 15
                        su3 = su3 + 1
                    Else
                        g.DrawString(Strings.Left(st2, 1), fonttype1, Brushes.Black, xx + i, yy - 6 + 7)
                        i = i + 23
                        su3 = su3 + 1
                    End If
                    st2 = st2.Remove(0, 1)
                Next ini
                g.DrawLine(pen1b, xx + i - w.Length * 16 + 10, yy + 1, xx + i + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then		'数学の表示なら
                st = st.Remove(0, 1) + "   "
                ich = st.IndexOf("@")
                w = Strings.Left(st, ich)
                rrp = ""
                For ini As Integer = 1 To w.Length + 2
                    rrp = rrp + " "
                Next ini
                st = st.Remove(0, ich) + rrp
                ' @…@ draws the enclosed text as one unit in fonttype1, advancing 16 px per
                ' character, so it is neither parsed for markers nor broken by wrapping.
                g.DrawString(w, fonttype1, Brushes.Black, xx + i + 3, yy)
                i = i + w.Length * 16
                su3 = su3 + w.Length
            ElseIf Strings.Left(st, 1) = "¢" Then		'下線つきなら
                st = st.Remove(0, 1) + "   "
                ich = st.IndexOf("¢")
                w = Strings.Left(st, ich)
                rrp = ""
                For ini As Integer = 1 To w.Length + 2
                    rrp = rrp + " "
                Next ini
                st = st.Remove(0, ich) + rrp
                g.DrawString(w, fonttype1, Brushes.Black, xx + i + 3, yy)
                If w.Length = 2 Then
                    ' The arc sweeps 170° starting at 185°, which puts a shallow curve above the
                    ' text. It is 24 px wide for a two-character group and 36 px wide otherwise.
                    g.DrawArc(pen1b, xx + i + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + i + 8, yy - 2, 36, 10, 185, 170)
                End If
                i = i + w.Length * 16
                su3 = su3 + w.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then		'プラスマイナスなら
                ' Draws + above − at the same x to form a plus-minus sign; the sign takes 17 px.
                g.DrawString("+", fonttype1, Brushes.Black, xx + i + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + i + 3, yy + 8)
                i = i + 17
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "^" Then		'数学の指数表示なら
                g.DrawString("2", fonttype2, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then		'数学の太指数表示なら
                g.DrawString("2", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then		'数学の太指数表示なら
                g.DrawString("3", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "#" Then	'数学の分数表示なら
                ' The fraction format is #num/den#: w gets the text before "/" and e the text up
                ' to the closing "#". Both removals append spaces so the loop-count rule above
                ' still holds. A missing "/" or closing "#" makes IndexOf return −1 and the
                ' following call throws.
                st = st.Remove(0, 1) + "  "
                ich = st.IndexOf("/")
                w = Strings.Left(st, ich)
                st = st.Remove(0, ich + 1) + "                   　  "
                ich = st.IndexOf("#")
                e = Strings.Left(st, ich)
                st = st.Remove(0, ich) + "                    　 "
                i = i + 2
                ' A numerator of "0" prints a single 0, and a denominator of "1" prints only the
                ' numerator inline; neither draws a fraction bar.
                If w = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + i, yy)
                    i = i + 15
                    su3 = su3 + 1
                ElseIf e = "1" Then	'分子/1なら
                    g.DrawString(w, fonttype1, Brushes.Black, xx + i, yy)
                    i = i + w.Length * 15
                    su3 = su3 + w.ToString.Length
                Else			'分子/分母表示
                    ' Stacked fraction: the numerator goes at yy−12, the denominator at yy+11, and
                    ' the bar at yy+13. The shorter part is shifted right 7 px for each character
                    ' of length difference so the two parts line up centred.
                    If w.ToString.Length < e.ToString.Length Then
                        ' Example "#1/12#": sa = (2−1)×7 = 7, so the numerator moves 7 px right. A
                        ' = 2×13+5 = 31, the bar runs from xx+i+5 to xx+i+44, i advances 43 px and
                        ' su3 grows by 3.
                        sa = (e.ToString.Length - w.ToString.Length) * 7
                        gostx = xx + i + 5
                        t = 0
                        gostx2 = 0
                        gostx4 = 0
                        gosty = 0
                        gostx3 = 0
                        ' In the numerator, √ sets t = 6 and records in gostx2 where the overline
                        ' starts; tst keeps the x after the root sign. A later + or − records
                        ' gostx3 as a possible end for the overline.
                        For s As Integer = 0 To w.Length - 1
                            If w.Substring(s, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, gostx + sa, yy - 12)
                                gostx2 = gostx + 15 + 5
                                gostx = gostx + 15 + 2
                                t = 6
                                gosty = 2
                                tst = gostx
                                ich = w.Length - w.IndexOf("√")
                            ElseIf w.Substring(s, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, gostx + sa, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, gostx + sa, yy - 4)
                                gostx = gostx + 14
                            ElseIf w.Substring(s, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, gostx + sa + 4, yy - 12)
                                gostx = gostx + 10
                            ElseIf (w.Substring(s, 1) >= "a" And w.Substring(s, 1) <= "z") Then
                                g.DrawString(w.Substring(s, 1), fonttype3, Brushes.Black, gostx + sa, yy - 12 - 5 + 2)
                                gostx = gostx + 14
                            Else
                                g.DrawString(w.Substring(s, 1), fonttype1, Brushes.Black, gostx + sa, yy - 12)
                                gostx = gostx + 14
                            End If
                            If t = 6 Then
                                If w.Substring(s, 1) = "+" Or w.Substring(s, 1) = "-" Then
                                    gostx3 = gostx + 5 - 14
                                End If
                            End If
                        Next s
                        ' The overline is drawn whenever the numerator holds a √.
                        ' It spans 15 px for each character from the √ to the end, less 7.
                        If w.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, tst + sa, yy - 11, tst + sa + 15 * ich - 7, yy - 11)
                        End If
                        ' Denominator characters sit 15 px apart. ß and á draw a root sign with a
                        ' 10 px or 25 px overline and set rut, so every plain character after them
                        ' in this call is drawn 4 px lower.
                        For s As Integer = 0 To e.Length - 1
                            If e.Substring(s, 1) >= "a" And e.Substring(s, 1) <= "z" Then
                                g.DrawString(e.Substring(s, 1), fonttype3, Brushes.Black, xx + i + 5 + 15 * s, 23 + yy - 12 - 5 + 2)
                            ElseIf e.Substring(s, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + i + 5 + 15 * s, 23 + yy - 12 + 2)
                            ElseIf e.Substring(s, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + i + 5 + 15 * s, 23 + yy - 8)
                                rut = True
                                g.DrawLine(pen1b, xx + i + 15 + 15 * (s + 1), 25 + yy - 9, xx + i + 15 + 15 * (s + 1) + 10, 25 + yy - 9)
                            ElseIf e.Substring(s, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + i + 5 + 15 * s, 23 + yy - 8)
                                rut = True
                                g.DrawLine(pen1b, xx + i + 15 + 15 * (s + 1), 25 + yy - 9, xx + i + 15 + 15 * (s + 1) + 25, 25 + yy - 9)
                            Else
                                If rut = False Then
                                    g.DrawString(e.Substring(s, 1), fonttype1, Brushes.Black, xx + i + 5 + 15 * s, 23 + yy - 12)
                                Else
                                    g.DrawString(e.Substring(s, 1), fonttype1, Brushes.Black, xx + i + 5 + 15 * s, 23 + yy - 8)
                                End If
                            End If
                        Next s
                        ' The bar length follows the longer part, which here is the denominator,
                        ' at 13 px per character plus 5.
                        A = e.ToString.Length * 13 + 5

                        g.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + A + 13, 25 + yy - 12)
                        i = i + A + 7 + 5
                        su3 = su3 + e.ToString.Length + 1
                    Else
                        ' Here the numerator is at least as long as the denominator, so the
                        ' denominator is shifted by sa. It also shifts by gosty, which is 2 when
                        ' the numerator contains a root.
                        sa = (w.ToString.Length - e.ToString.Length) * 7
                        gostx = xx + i + 5
                        t = 0
                        gostx2 = 0
                        gostx4 = 0
                        gosty = 0
                        gostx3 = 0
                        For s As Integer = 0 To w.Length - 1
                            If w.Substring(s, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, gostx, yy - 12)
                                gostx2 = gostx + 15 + 5
                                gostx = gostx + 15 + 2
                                t = 6
                                gosty = 2
                            ElseIf w.Substring(s, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, gostx, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, gostx, yy - 4)
                                gostx = gostx + 14
                            ElseIf w.Substring(s, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, gostx + 4, yy - 12)
                                gostx = gostx + 10
                            ElseIf (w.Substring(s, 1) >= "a" And w.Substring(s, 1) <= "z") Then
                                g.DrawString(w.Substring(s, 1), fonttype3, Brushes.Black, gostx, yy - 12 - 5)
                                gostx = gostx + 14
                            Else
                                g.DrawString(w.Substring(s, 1), fonttype1, Brushes.Black, gostx, yy - 12)
                                gostx = gostx + 14
                            End If
                            ' gostx3 keeps the position of the last + or − seen after the root
                            ' sign. The overline uses it to stop before that operator.
                            If t = 6 Then
                                If w.Substring(s, 1) = "+" Or w.Substring(s, 1) = "-" Then
                                    gostx3 = gostx + 5 - 14
                                End If
                            End If
                        Next s
                        ' Example "√3+1": with the root at x0, gostx2 = x0+20, the + sets gostx3 =
                        ' x0+36 and gostx4 = x0+64. The overline therefore covers only "3", from
                        ' x0+20 to x0+36. With no operator, gostx3 stays 0 and the line runs to
                        ' gostx4.
                        If t = 6 Then
                            gostx4 = gostx + 5
                            If gostx4 > gostx3 And gostx3 > 0 Then
                                g.DrawLine(pen1b, gostx2, yy - 11, gostx3, yy - 11)
                            Else
                                g.DrawLine(pen1b, gostx2, yy - 11, gostx4, yy - 11)
                            End If
                        End If
                        For s As Integer = 0 To e.Length - 1
                            If e.Substring(s, 1) >= "a" And e.Substring(s, 1) <= "z" Then
                                g.DrawString(e.Substring(s, 1), fonttype3, Brushes.Black, xx + i + 5 + sa + gosty + 15 * s, 23 + yy - 12 - 5 + 2)
                            ElseIf e.Substring(s, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + i + 5 + sa + gosty + 15 * s, 23 + yy - 12 + 2)
                            ElseIf e.Substring(s, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + i + 5 + sa + gosty + 15 * s, 23 + yy - 8)
                                rut = True
                                g.DrawLine(pen1b, xx + i + 15 + sa + gosty + 15 * (s + 1), 25 + yy - 9, xx + i + 15 + sa + gosty + 15 * (s + 1) + 10, 25 + yy - 9)
                            ElseIf e.Substring(s, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + i + 5 + sa + gosty + 15 * s, 23 + yy - 8)
                                rut = True
                                g.DrawLine(pen1b, xx + i + 15 + sa + gosty + 15 * (s + 1), 25 + yy - 9, xx + i + 15 + sa + gosty + 15 * (s + 1) + 25, 25 + yy - 9)
                            Else
                                If rut = False Then
                                    g.DrawString(e.Substring(s, 1), fonttype1, Brushes.Black, xx + i + 5 + sa + gosty + 15 * s, 23 + yy - 12)
                                Else
                                    g.DrawString(e.Substring(s, 1), fonttype1, Brushes.Black, xx + i + 5 + sa + gosty + 15 * s, 23 + yy - 8)
                                End If
                            End If
                        Next s
                        ' For "#√3+1/2#": A = 4×14+5 = 61 and t = 6, so the bar ends at xx+i+74, i
                        ' advances 74 px and su3 grows by 5. The extra t widens the bar when a
                        ' root is present.
                        A = w.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + A + 7 + t, 25 + yy - 12)
                        i = i + A + 7 + 5 + t - 5
                        su3 = su3 + w.ToString.Length + 1
                    End If
                End If
            Else		'通常の表示なら
                ' Plain characters are drawn one at a time, and their advance comes from the
                ' Shift_JIS byte count.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + i, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    i = i + 14
                    su3 = su3 + 1
                Else
                    ' "°" reaches this branch as a two-byte character. It keeps the 2-unit count
                    ' but advances only 12 px instead of 28.
                    If Strings.Left(st, 1) = "°" Then
                        i = i + 12
                    Else
                        i = i + 28
                    End If
                    su3 = su3 + 2
                End If
            End If
            ' A line wraps on either limit. For example, with su = 30 it wraps at 60 half-width
            ' units or past 810 px. The check runs only after a whole token, so a long group can
            ' run past the limit.
            If su3 >= su * 2 Or i > 27 * su Then
                ' If the next character is a closing punctuation mark, it is drawn at the end of
                ' the current line and removed, so no line begins with it. The space appended
                ' keeps the loop-count rule.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + i, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                B = i
                su3 = 0
                yy = yy + j
                i = 0
            End If
            ' Removes the character or closing marker just handled; every branch leaves it at
            ' position 0.
            st = st.Remove(0, 1)
        Next n
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Draws onto img3 through g3 with the same marker rules and wrapping as gyou2, with these
    ''' differences: letters are tested as a to z inclusive, Þ and Ý are not handled, radicand text
    ''' uses fntcc and fnt, and denominators only tell letters apart from other characters.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim i, j, su3, A, B, CH, tst, ich, gostx, gosty, gostx2, gostx3, gostx4, sa, n As Integer
        Dim w, e, rrp, st2, st3 As String
        Dim t As Integer

        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        j = 40
        yy = 12 + yy
        i = 0
        su3 = 0
        For n = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then		'英単語の表示なら
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + i, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i = i + 22
                Else
                    i = i + 15
                End If
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "$" Then		'英単語なら
                st = st.Remove(0, 1) + "   "
                ich = st.IndexOf("$")
                w = Strings.Left(st, ich)
                rrp = ""
                For ini As Integer = 1 To w.Length + 2
                    rrp = rrp + " "
                Next ini
                st = st.Remove(0, ich) + rrp
                g3.DrawString(w, fnti, Brushes.Black, xx + i + 3, yy)
                i = i + w.Length * 32
                su3 = su3 + w.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then		'数学の太指数表示なら
                g3.DrawString("2", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then		'数学の太指数表示なら
                g3.DrawString("3", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "~" Then		'数学の下付指数表示なら
                g3.DrawString("3", fonttype2, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then		'数学の下付指数表示なら
                g3.DrawString("4", fonttype2, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then		'左の丸カッコなら
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + i + 5, yy - 12, 50, 200)
                i = i + 11
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then		'右の丸カッコなら
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + i + 3, yy - 12, 50, 200)
                i = i + 14 - 5 + 3
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then		'左のみカッコなら
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + i + 5, yy - 12, 50, 200)
                i = i + 11
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then		'右のみカッコなら
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + i + 3, yy - 12, 50, 200)
                i = i + 14 - 5 + 3
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "&" Then		'数学の表示なら
                st = st.Remove(0, 1) + "   "
                ich = st.IndexOf("&")
                w = Strings.Left(st, ich)
                rrp = ""
                For ini As Integer = 1 To w.Length + 2
                    rrp = rrp + " "
                Next ini
                st = st.Remove(0, ich) + rrp
                g3.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)
                i = i + 19
                su3 = su3 + 1
                st2 = w
                For ini As Integer = 1 To w.Length
                    ' In this radicand loop, letters use fntcc and other characters use fnt,
                    ' whichever font set Load chose.
                    If Strings.Left(st2, 1) >= "a" And Strings.Left(st2, n) < "{" Then		'英単語の表示なら
                        g3.DrawString(Strings.Left(st2, 1), fntcc, Brushes.Black, xx + i, yy - 6 + 3)
                        If Strings.Left(st2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            i = i + 18
                        Else
                            i = i + 18
                        End If
                        su3 = su3 + 1
                    ElseIf Strings.Left(st2, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + i, yy)
                        i = i + 10
                        su3 = su3 + 1
                    ElseIf Strings.Left(st2, 1) >= "'" And Strings.Left(st2, 1) < ":" Then		'記家の亜数なら
                        g3.DrawString(Strings.Left(st2, 1), fnt, Brushes.Black, xx + i, yy - 6 + 7)
                        i = i + 15
                        su3 = su3 + 1
                    Else
                        g3.DrawString(Strings.Left(st2, 1), fnt, Brushes.Black, xx + i, yy - 6 + 7)
                        i = i + 23
                        su3 = su3 + 1
                    End If
                    st2 = st2.Remove(0, 1)
                Next ini
                g3.DrawLine(pen1b, xx + i - w.Length * 16 + 10, yy + 1, xx + i + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then		'数学の表示なら

                st = st.Remove(0, 1) + "   "
                ich = st.IndexOf("@")
                w = Strings.Left(st, ich)
                rrp = ""
                For ini As Integer = 1 To w.Length + 2
                    rrp = rrp + " "
                Next ini
                st = st.Remove(0, ich) + rrp
                g3.DrawString(w, fonttype1, Brushes.Black, xx + i + 3, yy)
                i = i + w.Length * 16
                su3 = su3 + w.Length
            ElseIf Strings.Left(st, 1) = "¢" Then		'下線つきなら
                st = st.Remove(0, 1) + "   "
                ich = st.IndexOf("¢")
                w = Strings.Left(st, ich)
                rrp = ""
                For ini As Integer = 1 To w.Length + 2
                    rrp = rrp + " "
                Next ini
                st = st.Remove(0, ich) + rrp
                g3.DrawString(w, fonttype1, Brushes.Black, xx + i + 3, yy)
                If w.Length = 2 Then
                    g3.DrawArc(pen1b, xx + i + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + i + 8, yy - 2, 36, 10, 185, 170)
                End If
                i = i + w.Length * 16
                su3 = su3 + w.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then		'プラスマイナスなら
                g3.DrawString("+", fonttype1, Brushes.Black, xx + i + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + i + 3, yy + 8)
                i = i + 17
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "^" Then		'数学の指数表示なら
                g3.DrawString("2", fonttype2, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then		'数学の太指数表示なら
                g3.DrawString("2", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then		'数学の太指数表示なら
                g3.DrawString("3", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                su3 = su3 + 1
            ElseIf Strings.Left(st, 1) = "#" Then	'数学の分数表示なら
                st = st.Remove(0, 1) + "  "
                ich = st.IndexOf("/")
                w = Strings.Left(st, ich)
                st = st.Remove(0, ich + 1) + "                   　  "
                ich = st.IndexOf("#")
                e = Strings.Left(st, ich)
                st = st.Remove(0, ich) + "                    　 "
                i = i + 2
                If w = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + i, yy)
                    i = i + 15
                    su3 = su3 + 1
                ElseIf e = "1" Then	'分子/1なら
                    g3.DrawString(w, fonttype1, Brushes.Black, xx + i, yy)
                    i = i + w.Length * 15
                    su3 = su3 + w.ToString.Length
                Else			'分子/分母表示
                    If w.ToString.Length < e.ToString.Length Then
                        sa = (e.ToString.Length - w.ToString.Length) * 7
                        gostx = xx + i + 5
                        t = 0
                        gostx2 = 0
                        gostx4 = 0
                        gosty = 0
                        gostx3 = 0
                        For s As Integer = 0 To w.Length - 1
                            If w.Substring(s, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, gostx + sa, yy - 12)
                                gostx2 = gostx + 15 + 5
                                gostx = gostx + 15 + 2
                                t = 6
                                gosty = 2
                            ElseIf w.Substring(s, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, gostx + sa, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, gostx + sa, yy - 4)
                                gostx = gostx + 14
                            ElseIf w.Substring(s, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, gostx + sa + 4, yy - 12)
                                gostx = gostx + 10
                            ElseIf (w.Substring(s, 1) >= "a" And w.Substring(s, 1) <= "z") Then
                                g3.DrawString(w.Substring(s, 1), fonttype3, Brushes.Black, gostx + sa, yy - 12 - 5 + 2)
                                gostx = gostx + 14
                            Else
                                g3.DrawString(w.Substring(s, 1), fonttype1, Brushes.Black, gostx + sa, yy - 12)
                                gostx = gostx + 14
                            End If
                            If t = 6 Then
                                If w.Substring(s, 1) = "+" Or w.Substring(s, 1) = "-" Then
                                    gostx3 = gostx + 5 - 14
                                End If
                            End If
                        Next s
                        ' The overline starts 3 px before gostx2, shifted by sa, and spans 15 px
                        ' for each character from the root to the end, less 7.
                        If w.IndexOf("√") >= 0 Then
                            g3.DrawLine(pen1b, gostx2 - 3 + sa, yy - 11, gostx2 - 3 + sa + 15 * (w.Length - w.IndexOf("√")) - 7, yy - 11)
                        End If
                        ' Denominator characters are placed at 15 px steps; letters use fonttype3,
                        ' which is drawn 3 px higher.
                        For s As Integer = 0 To e.Length - 1
                            If e.Substring(s, 1) >= "a" And e.Substring(s, 1) <= "z" Then
                                g3.DrawString(e.Substring(s, 1), fonttype3, Brushes.Black, xx + i + 5 + 15 * s, 23 + yy - 12 - 5 + 2)

                            Else
                                g3.DrawString(e.Substring(s, 1), fonttype1, Brushes.Black, xx + i + 5 + 15 * s, 23 + yy - 12)
                            End If
                        Next s
                        A = e.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + A + 13, 25 + yy - 12)
                        i = i + A + 7 + 5
                        su3 = su3 + e.ToString.Length + 1
                    Else
                        sa = (w.ToString.Length - e.ToString.Length) * 7
                        gostx = xx + i + 5
                        t = 0
                        gostx2 = 0
                        gostx4 = 0
                        gosty = 0
                        gostx3 = 0
                        For s As Integer = 0 To w.Length - 1
                            If w.Substring(s, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, gostx, yy - 12)
                                gostx2 = gostx + 15 + 5
                                gostx = gostx + 15 + 2
                                t = 6
                                gosty = 2
                            ElseIf w.Substring(s, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, gostx, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, gostx, yy - 4)
                                gostx = gostx + 14
                            ElseIf w.Substring(s, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, gostx + 4, yy - 12)
                                gostx = gostx + 10
                            ElseIf (w.Substring(s, 1) >= "a" And w.Substring(s, 1) <= "z") Then
                                g3.DrawString(w.Substring(s, 1), fonttype3, Brushes.Black, gostx, yy - 12 - 5 + 2)
                                gostx = gostx + 14
                            Else
                                g3.DrawString(w.Substring(s, 1), fonttype1, Brushes.Black, gostx, yy - 12)
                                gostx = gostx + 14
                            End If
                            If t = 6 Then
                                If w.Substring(s, 1) = "+" Or w.Substring(s, 1) = "-" Then
                                    gostx3 = gostx + 5 - 14
                                End If
                            End If
                        Next s
                        If t = 6 Then
                            gostx4 = gostx + 5
                            If gostx4 > gostx3 And gostx3 > 0 Then
                                g3.DrawLine(pen1b, gostx2, yy - 11, gostx3, yy - 11)
                            Else
                                g3.DrawLine(pen1b, gostx2, yy - 11, gostx4, yy - 11)
                            End If
                        End If
                        ' Here the denominator is shifted by sa and by gosty (2 when the numerator
                        ' has a root), as in gyou2.
                        For s As Integer = 0 To e.Length - 1
                            If e.Substring(s, 1) >= "a" And e.Substring(s, 1) <= "z" Then
                                g3.DrawString(e.Substring(s, 1), fonttype3, Brushes.Black, xx + i + 5 + sa + gosty + 15 * s, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(e.Substring(s, 1), fonttype1, Brushes.Black, xx + i + 5 + sa + gosty + 15 * s, 23 + yy - 12)
                            End If
                        Next s
                        A = w.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + A + 7 + t, 25 + yy - 12)
                        i = i + A + 7 + 5 + t - 5
                        su3 = su3 + w.ToString.Length + 1
                    End If
                End If
            Else		'通常の表示なら
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + i, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    i = i + 14
                    su3 = su3 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        i = i + 12
                    Else
                        i = i + 28
                    End If
                    su3 = su3 + 2
                End If
            End If

            If su3 >= su * 2 Or i > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + i, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                B = i
                su3 = 0
                yy = yy + j
                i = 0
            End If
            st = st.Remove(0, 1)
        Next n
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the whole sheet once, when the form loads. Settings and question data are read from
    ''' Form11. The questions are drawn first, then the answers at y+1040 using the same positions,
    ''' and the bitmap goes to PictureBox1 at the end.
    ''' </summary>
    Private Sub Form17_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' kosuu(1..4) are the mondai indices of the four questions, read from
        ' Form11.TextBox3..TextBox6. The text is converted to Integer implicitly, so non-numeric
        ' text throws here.
        Dim kosuu(4) As Integer

        ' RadioButton1 selects the bold set: fonttype1 is body text, fonttype2 small digits,
        ' fonttype3 letters and fonttype4 the title.
        If Form11.RadioButton1.Checked = True Then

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

        Dim i, j As Integer
        Dim NUM1, NUM2, STR1, STR2, MyString As String
        Dim SPC1, SPC2 As Integer
        ' Indices 0..100 are copied. mondai(0) holds the instruction line, and the selected
        ' questions are read through kosuu.
        For i = 0 To 100
            mondai(i) = Form11.mondai(i)
            moniti(i) = Form11.moniti(i)
            monstkota(i) = Form11.monstkota(i)
            monkotas(i) = Form11.monkotas(i)
        Next i


        kosuu(1) = Form11.TextBox3.Text
        kosuu(2) = Form11.TextBox4.Text
        kosuu(3) = Form11.TextBox5.Text
        kosuu(4) = Form11.TextBox6.Text

        ' A new Bitmap starts fully transparent, so it is filled with white first to give the
        ' printed and copied image a white background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 gives a title made of "小テスト" and the text from TextBox1 at x 190;
        ' otherwise TextBox2 is the whole title at x 100.
        If Form11.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form11.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form11.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If


        ' The name box spans x 740..1290 and y 30..90. The answer half repeats it 1040 px lower.
        If Form11.RadioButton3.Checked = True Then
            g.DrawString("年" + " 　" + "組" + "   " + "番" + "　" + "氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        Dim as1, as2 As Integer
        as1 = 1040
        as2 = 70

        If Form11.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form11.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + as1)
        Else
            g.DrawString(Form11.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + as1)
        End If
        If Form11.RadioButton3.Checked = True Then
            g.DrawString("年" + " 　" + "組" + "   " + "番" + "　" + "氏名", fonttype1, Brushes.Black, 800, 50 + as1)
            g.DrawRectangle(pen1b, 740, 30 + as1, 550, 60)
        End If
        ' Layout 1 places the instruction line at y 90 and the questions in two columns. Odd i
        ' goes at x 0 with y = 190i−10, and even i at x 650 with y = 190i−200, so i = 1, 2 share y
        ' 180 and i = 3, 4 share y 560.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 4
                If i Mod 2 = 0 Then
                    gyou2(650, 190 * i - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")" + "  " + mondai(kosuu(i)), 30)
                Else
                    gyou2(0, 190 * i + 190 - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")" + "  " + mondai(kosuu(i)), 30)
                End If
            Next i
        End If
        ' The answer half repeats the questions 1040 px lower and wraps them at 35 rather than 30.
        If moniti(1) = 1 Then
            gyou2(0, 90 + as1, mondai(0), 20)
            For i = 1 To 4
                If i Mod 2 = 0 Then
                    gyou2(650, 190 * i + as1 - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")" + "  " + mondai(kosuu(i)), 35)
                    ' Up to three answer lines per question come from monstkota at kosuu(i), +10
                    ' and +20. Each is prefixed with "=" and placed 50, 100 and 150 px below the
                    ' question, and empty entries are skipped. kosuu(i) must be at most 80 or the
                    ' +20 index leaves the array.
                    If monstkota(kosuu(i)) <> "" Then
                        gyou2(as2 + 650, 190 * i + as1 - 200 + 50, "=" + monstkota(kosuu(i)), 35)
                    End If
                    If monstkota(kosuu(i) + 10) <> "" Then
                        gyou2(as2 + 650, 190 * i + as1 + 50 - 200 + 50, "=" + monstkota(kosuu(i) + 10), 35)
                    End If
                    If monstkota(kosuu(i) + 20) <> "" Then
                        gyou2(as2 + 650, 190 * i + as1 + 100 - 200 + 50, "=" + monstkota(kosuu(i) + 20), 35)
                    End If


                Else
                    gyou2(0, 190 * i + 190 + as1 - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")" + "  " + mondai(kosuu(i)), 35)
                    If monstkota(kosuu(i)) <> "" Then
                        gyou2(as2, 190 * i + 190 + as1 - 200 + 50, "=" + monstkota(kosuu(i)), 35)
                    End If
                    If monstkota(kosuu(i) + 10) <> "" Then
                        gyou2(as2, 190 * i + 190 + as1 + 50 - 200 + 50, "=" + monstkota(kosuu(i) + 10), 35)
                    End If
                    If monstkota(kosuu(i) + 20) <> "" Then
                        gyou2(as2, 190 * i + 190 + as1 + 100 - 200 + 50, "=" + monstkota(kosuu(i) + 20), 35)
                    End If

                End If
            Next i
        End If
        as1 = 0
        as2 = 0
        ' When moniti(10) is 3, the rule drawn in layout 4 is 30 px longer.
        If moniti(10) = 3 Then
            SPC2 = 30
        Else
            SPC2 = 0
        End If
        ' In layout 4 each question string holds three fields separated by "\". For example,
        ' "3\x\y" gives NUM1 "3", STR1 "x" and STR2 "y". A string with fewer than two backslashes
        ' makes SPC1 −1, and Substring throws.
        If moniti(1) = 4 Then

            gyou2(0, 90, mondai(0), 20)
            For ini = 1 To 4
                NUM1 = ""
                STR1 = ""
                STR2 = ""

                MyString = mondai(kosuu(ini))
                SPC1 = MyString.IndexOf("\")
                NUM1 = MyString.Substring(0, SPC1)
                MyString = MyString.Substring(SPC1 + 1)
                SPC1 = MyString.IndexOf("\")
                STR1 = MyString.Substring(0, SPC1)
                STR2 = MyString.Substring(SPC1 + 1)
                ' Relative to the label position (x, y): STR1 goes at (x+100, y+30), NUM1 at
                ' (x+140, y) and STR2 at (x+140, y+30), and a rule at y+72 runs from x+100 to
                ' x+280+SPC2. Columns and rows follow the same odd and even rule as layout 1.
                If ini Mod 2 = 0 Then
                    gyou2(650 + as2, 190 * ini + as1 - 200, "(" + StrConv(ini.ToString(), VbStrConv.Wide, 0) + ")", 35)
                    gyou2(650 + as2 + 100, 190 * ini + as1 - 200 + 30, STR1, 15)
                    gyou2(650 + as2 + 100 + 40, 190 * ini + as1 - 200, NUM1, 15)
                    gyou2(650 + as2 + 100 + 40, 190 * ini + as1 - 200 + 30, STR2, 15)
                    g.DrawLine(pen1b, 650 + as2 + 100, 190 * ini + as1 - 200 + 72, 650 + as2 + 100 + 180 + SPC2, 190 * ini + as1 - 200 + 72)
                Else
                    gyou2(0 + as2, 190 * ini + 190 + as1 - 200, "(" + StrConv(ini.ToString(), VbStrConv.Wide, 0) + ")", 35)
                    gyou2(100 + as2, 190 * ini + 190 - 200 + as1 + 30, STR1, 15)
                    gyou2(100 + as2 + 40, 190 * ini + 190 - 200 + as1, NUM1, 15)
                    gyou2(100 + as2 + 40, 190 * ini + 190 - 200 + as1 + 30, STR2, 15)
                    g.DrawLine(pen1b, 100 + as2, 190 * ini + as1 + 190 - 200 + 72, 100 + as2 + 180 + SPC2, 190 * ini + as1 + 190 - 200 + 72)
                End If
            Next ini

        End If

        ' The answer half uses the same positions 1040 px lower and adds monkotas(kosuu(ini)) at
        ' (x+140, y+60).
        as1 = 1040
        as2 = 0

        If moniti(1) = 4 Then

            gyou2(0, 90 + as1, mondai(0), 20)
            For ini = 1 To 4
                NUM1 = ""
                STR1 = ""
                STR2 = ""

                MyString = mondai(kosuu(ini))
                SPC1 = MyString.IndexOf("\")
                NUM1 = MyString.Substring(0, SPC1)
                MyString = MyString.Substring(SPC1 + 1)
                SPC1 = MyString.IndexOf("\")
                STR1 = MyString.Substring(0, SPC1)
                STR2 = MyString.Substring(SPC1 + 1)
                If ini Mod 2 = 0 Then
                    gyou2(650 + as2, 190 * ini + as1 - 200, "(" + StrConv(ini.ToString(), VbStrConv.Wide, 0) + ")", 35)
                    gyou2(650 + as2 + 100, 190 * ini + as1 - 200 + 30, STR1, 15)
                    gyou2(650 + as2 + 100 + 40, 190 * ini + as1 - 200, NUM1, 15)
                    gyou2(650 + as2 + 100 + 40, 190 * ini + as1 - 200 + 30, STR2, 15)
                    g.DrawLine(pen1b, 650 + as2 + 100, 190 * ini + as1 - 200 + 72, 650 + as2 + 100 + 180 + SPC2, 190 * ini + as1 - 200 + 72)
                    gyou2(650 + as2 + 100 + 40, 190 * ini + as1 - 200 + 60, monkotas(kosuu(ini)), 15)
                Else
                    gyou2(0 + as2, 190 * ini + 190 + as1 - 200, "(" + StrConv(ini.ToString(), VbStrConv.Wide, 0) + ")", 35)
                    gyou2(100 + as2, 190 * ini + 190 - 200 + as1 + 30, STR1, 15)
                    gyou2(100 + as2 + 40, 190 * ini + 190 - 200 + as1, NUM1, 15)
                    gyou2(100 + as2 + 40, 190 * ini + 190 - 200 + as1 + 30, STR2, 15)
                    g.DrawLine(pen1b, 100 + as2, 190 * ini + as1 + 190 - 200 + 72, 100 + as2 + 180 + SPC2, 190 * ini + as1 + 190 - 200 + 72)
                    gyou2(100 + as2 + 40, 190 * ini + as1 + 190 - 200 + 60, monkotas(kosuu(ini)), 15)
                End If
            Next ini

        End If
        ' PictureBox1 now holds the same bitmap object as img; pd_PrintPage and the clipboard copy
        ' both read it from PictureBox1.Image.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Asks for confirmation and then puts the displayed sheet on the clipboard. Passing True keeps
    ''' the image on the clipboard after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim dr As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If dr = System.Windows.Forms.DialogResult.Yes Then

            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")


        End If
    End Sub

End Class
