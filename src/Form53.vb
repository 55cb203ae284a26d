''' <summary>
''' Draws a printable worksheet and its answer sheet for one test or quiz into a single bitmap, then
''' shows it, prints it or copies it to the clipboard. On load the form copies the question and
''' answer arrays from Form51, picks a normal or bold font set from Form51's choices, and draws the
''' question half from y=0 and the answer half from y=1040. All text goes through gyou2, a small
''' markup renderer that lays out one string, wraps it, and draws fractions, roots, powers and tall
''' brackets from marker characters embedded in the string. gyou23 renders the same markup onto the
''' smaller img3 bitmap instead. fonttype1 to fonttype4 must be set by Form53_Load before either
''' renderer runs, since both draw with them.
''' </summary>
Public Class Form53
    Dim memoryImage As Bitmap
    Public canvas As Bitmap = New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' Main sheet bitmap, 1310 x 1940 px, with g as its drawing surface; gyou2, gkakko and
    ''' Form53_Load draw here and Form53_Load hands it to PictureBox1.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)

    Dim img2 As Bitmap = New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)

    ''' <summary>
    ''' Secondary 300 x 600 px bitmap; only gyou23 and kakko draw on g3.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)


    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fixed fonts; Form53_Load copies one of two sets of these into fonttype1 to fonttype4, and
    ''' the renderers read those variables rather than these fields, except where a specific font is
    ''' named directly.
    ''' </summary>
    Private fntcm As Font = New Font("Times New Roman", 23)
    Private fnts As Font = New Font("ＭＳ Ｐ明朝", 16)
    Private fnt As Font = New Font("ＭＳ 明朝", 20)
    Private fntb As Font = New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Private fntTaitol1 As Font = New Font("ＭＳ 明朝", 40)
    Private fntTaitol2 As Font = New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Private fntn As Font = New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fnti As Font = New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fntc As Font = New Font("Times New Roman", 26)
    Private fntcc As Font = New Font("Times New Roman", 22, FontStyle.Italic)
    Private fntccb As Font = New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Private fntg As Font = New Font("ＭＳ 明朝", 16)
    Private fntgi As Font = New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Private fntge As Font = New Font("Times New Roman", 16, FontStyle.Italic)
    Private fnt1 As Font = New Font("ＭＳ Ｐゴシック", 20)
    Private fntt As Font = New Font("ＭＳ Ｐゴシック", 12)
    Private fnttb As Font = New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Private fnte As Font = New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' Pens by width in pixels; the renderers use pen1b for fraction bars, root overlines and arcs,
    ''' and Form53_Load uses it for the rules under items and for the name box.
    ''' </summary>
    Private pen1b As Pen = New Pen(Color.Black, 1)
    Private pen2b As Pen = New Pen(Color.Black, 2)
    Private pen3b As Pen = New Pen(Color.Black, 3)
    Private pen4b As Pen = New Pen(Color.Black, 4)
    Private hpen As Pen = New Pen(Color.Black, 1)
    Private npen As Pen = New Pen(Color.Black, 1)

    Private pen1r As Pen = New Pen(Color.Red, 1)
    Private rnd As New System.Random()

    ''' <summary>
    ''' Per-sheet data copied from Form51 in Form53_Load: moniti selects the question layout (only
    ''' moniti(1) and moniti(10) are read), mondai holds the question texts with mondai(0) as the
    ''' heading, monstkota holds up to three answer lines per item at offsets 0, 10 and 20, and
    ''' monkotas holds one answer per item for layout 4.
    ''' </summary>
    Public moniti(100) As Integer, monkotas(100) As String, mondai(120) As String, monstkota(100) As String, monnum As Integer

    ''' <summary>
    ''' Font slots filled by Form53_Load: 1 is the body text, 2 the small superscript digits, 3 the
    ''' italic letters, 4 the title.
    ''' </summary>
    Private fonttype1 As Font, fonttype2 As Font, fonttype3 As Font, fonttype4 As Font

    ''' <summary>
    ''' Returns the Shift_JIS byte count, so a half-width character gives 1 and a full-width one
    ''' gives 2; gyou2 and gyou23 compare this with the character count to choose a 14 px or a 28 px
    ''' advance. For example "a" gives 1 and "あ" gives 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Dim sjisEnc As System.Text.Encoding = _
        System.Text.Encoding.GetEncoding("Shift_JIS")
        Return sjisEnc.GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is larger than its
    ''' length; a negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, _
                           ByVal iLength As Integer) As String
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(stTarget.Length - iLength)
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is larger than its
    ''' length; a negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, _
                           ByVal iLength As Integer) As String

        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(0, iLength)
        End If
    End Function
    ''' <summary>
    ''' Prints the sheet: the print dialog is shown first, then the page setup dialog, and printing
    ''' starts only if both return OK, so cancelling either one prints nothing.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim p As System.Drawing.Printing.PrintDocument
        p = New System.Drawing.Printing.PrintDocument
        AddHandler p.PrintPage, AddressOf pd_PrintPage
        '印刷ダイアログの設定
        Dim printDlg = New PrintDialog()
        printDlg.Document = p

        'ページ設定ダイアログの設定
        Dim pageDlg = New PageSetupDialog
        pageDlg.Document = p
        '上の余白
        pageDlg.PageSettings.Margins.Top = 150
        pageDlg.PageSettings.Margins.Bottom = 150
        pageDlg.PageSettings.Margins.Right = 150
        pageDlg.PageSettings.Margins.Left = 150

        '印刷ダイアログを表示する
        If printDlg.ShowDialog() = DialogResult.OK Then
            If pageDlg.ShowDialog() = DialogResult.OK Then
                p.Print()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Scales the whole sheet to fit the margin rectangle, keeping its 1310:1940 aspect ratio.
    ''' The output is always a single page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        '　ページ全体に描画
        Dim rect As System.Drawing.Rectangle = e.MarginBounds
        ' The image comes from PictureBox1, which Form53_Load fills with img; this needs
        ' PictureBox1.Image to be set before printing.
        Dim pimg As Image = PictureBox1.Image
        ' Takes the smaller of the two ratios so that both sides fit. For example a 550 x 800
        ' margin box gives min(0.4198, 0.4124) = 0.4124, and the sheet prints at about 540 x 800.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        e.Graphics.DrawImage(PictureBox1.Image, rect)
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a "{" onto g3, stretched vertically to bai pixels so that one brace can span several
    ''' lines; the glyph is drawn first into a 30 x 60 white scratch bitmap and then scaled.
    ''' </summary>
    Public Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)

        Dim img3a As Bitmap = New Bitmap(30, 60)
        Dim g3a As Graphics = Graphics.FromImage(img3a)

        g3a.FillRectangle(Brushes.White, 0, 0, 30, 60)

        g3a.DrawString("{", fntc, Brushes.Black, 0, 0)

        ' The -10 and -13 offsets move the glyph's top-left corner so the brace sits next to the
        ' given point; the opaque white scratch image also paints over whatever lies under its
        ' 30-pixel-wide area.
        g3.DrawImage(img3a, xx - 10, yy - 13, 30, bai)
        g3a.Dispose()
        img3a.Dispose()

    End Sub


    ''' <summary>
    ''' Same as kakko, but the brace lands on the main sheet g instead of g3.
    ''' </summary>
    Public Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)

        Dim img3a As Bitmap = New Bitmap(30, 60)
        Dim g3a As Graphics = Graphics.FromImage(img3a)

        g3a.FillRectangle(Brushes.White, 0, 0, 30, 60)

        g3a.DrawString("{", fntc, Brushes.Black, 0, 0)

        g.DrawImage(img3a, xx - 10, yy - 13, 30, bai)
        g3a.Dispose()
        img3a.Dispose()

    End Sub


    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim img3a As Bitmap = New Bitmap(50, 100)
        Dim g3a As Graphics = Graphics.FromImage(img3a)

        Dim i, m1 As Integer, sat As Integer, sat1 As Integer, sat2 As Integer, sat5 As Integer, sous As String, sous1 As String
        Dim yobi As String, r As Integer, hituby As Boolean
        Dim r0 As Integer, r2 As Integer, r8 As Integer, r9 As Integer, See1 As Integer, yonbun As Integer, yori As Integer

        Dim sa As Integer

        ' hituby lowers plain denominator characters by 4 px once it is set; it is switched by the
        ' Þ and Ý markers or by a root marker inside a denominator, and it stays set for the rest
        ' of the string.
        hituby = False
        sat = 40
        ' yy is moved 12 px down once, so every y offset below is measured from this shifted line
        ' position.
        yy = 12 + yy
        m1 = 0
        sa = 0
        ' The loop count is fixed from the starting length of st, because VB evaluates For bounds
        ' once; each branch that consumes a whole segment therefore pads st with spaces so that
        ' the Remove(0, 1) at the bottom never runs out of characters for the remaining
        ' iterations.
        For x As Integer = 1 To st.Length
            ' Þ and Ý only switch hituby on and off; they draw nothing and do not advance m1.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                hituby = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                hituby = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, x) < "{" Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + m1, (yy - 6 + 2))
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    m1 += 15 + 7
                Else
                    m1 += 15
                End If
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                ' After the opening marker is removed, three spaces are appended so that IndexOf
                ' finds the closing marker within the padded string; sat2 is the length of the
                ' enclosed text.
                st = st.Remove(0, 1) + "   "
                sat2 = st.IndexOf("$")
                sous = Microsoft.VisualBasic.Left(st, sat2)
                yobi = ""
                For x1 As Integer = 1 To sous.Length + 2
                    yobi = yobi + " "
                Next
                ' Drops the enclosed text but keeps the closing marker, which the Remove at the
                ' bottom of the loop removes; the sous.Length + 2 spaces keep st long enough for
                ' the iterations the fixed loop still has to run.
                st = st.Remove(0, sat2) + yobi
                g.DrawString(sous, fnti, Brushes.Black, xx + m1 + 3, yy)
                ' The advance is an estimate from the character count, not a measured string
                ' width, so long segments can overlap or leave gaps.
                m1 += sous.Length * 32
                sa = sa + sous.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small raised 2 or 3 with fonttype2, 12 px above the line; ~, ¡
                ' and ^ draw 3, 4 and 2 in the same small font at line height. Each one advances
                ' 12 px.
                g.DrawString("2", fonttype2, Brushes.Black, xx + m1 + 3, (yy - 12))
                m1 += 12
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + m1 + 3, (yy - 12))
                m1 += 12
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + m1 + 3, yy)
                m1 += 12
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + m1 + 3, yy)
                m1 += 12
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then

                g3a.FillRectangle(Brushes.White, 0, 0, 50, 100)

                g3a.DrawString("(", fonttype1, Brushes.Black, -7, 0)

                ' Drawing the 50 x 100 scratch into a 50 x 200 target doubles the bracket's height
                ' so that it spans a fraction; the opaque white scratch paints over that whole
                ' area, so anything drawn there earlier is covered.
                g.DrawImage(img3a, xx + m1 + 5, (yy - 12), 50, 200)


                ' Opening brackets advance 11 px and closing ones 12 px (14 - 5 + 3), less than
                ' the 50 px scratch width, so the next characters are drawn over the scratch's
                ' white area.
                m1 += 11
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then

                g3a.FillRectangle(Brushes.White, 0, 0, 50, 100)

                g3a.DrawString(")", fonttype1, Brushes.Black, -4, 0)

                g.DrawImage(img3a, xx + m1 + 3, (yy - 12), 50, 200)


                m1 += 14 - 5 + 3

                sa = sa + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g3a.FillRectangle(Brushes.White, 0, 0, 50, 100)

                g3a.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                g.DrawImage(img3a, xx + m1 + 5, (yy - 12), 50, 200)


                m1 += 11
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then

                g3a.FillRectangle(Brushes.White, 0, 0, 50, 100)

                g3a.DrawString("}", fonttype1, Brushes.Black, -4, 0)

                g.DrawImage(img3a, xx + m1 + 3, (yy - 12), 50, 200)


                m1 += 14 - 5 + 3

                sa = sa + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                sat2 = st.IndexOf("&")
                sous = Microsoft.VisualBasic.Left(st, sat2)

                yobi = ""
                For x1 As Integer = 1 To sous.Length + 2
                    yobi = yobi + " "
                Next
                st = st.Remove(0, sat2) + yobi
                g.DrawString("√", fnt, Brushes.Black, xx + m1 + 3, yy)
                m1 += 19
                sa = sa + 1

                Dim syu1 As String
                syu1 = sous
                ' Walks the enclosed text with its own copy syu1 so that st is not disturbed;
                ' letters advance 18 px, ^ draws a small 2 and advances 10 px, characters from '
                ' to 9 advance 15 px, and all others 23 px.
                For x2 As Integer = 1 To sous.Length
                    If Microsoft.VisualBasic.Left(syu1, 1) >= "a" And Microsoft.VisualBasic.Left(syu1, x) < "{" Then
                        g.DrawString(Microsoft.VisualBasic.Left(syu1, 1), fonttype3, Brushes.Black, xx + m1, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(syu1, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            m1 += 18
                        Else
                            m1 += 18
                        End If
                        sa = sa + 1
                    ElseIf Microsoft.VisualBasic.Left(syu1, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + m1, yy)
                        m1 += 10
                        sa = sa + 1
                    ElseIf Microsoft.VisualBasic.Left(syu1, 1) >= "'" And Microsoft.VisualBasic.Left(syu1, 1) < ":" Then
                        g.DrawString(Microsoft.VisualBasic.Left(syu1, 1), fonttype1, Brushes.Black, xx + m1, yy - 6 + 7)
                        m1 += 15
                        sa = sa + 1
                    Else
                        g.DrawString(Microsoft.VisualBasic.Left(syu1, 1), fonttype1, Brushes.Black, xx + m1, yy - 6 + 7)
                        m1 += 23
                        sa = sa + 1
                    End If

                    syu1 = syu1.Remove(0, 1)

                Next
                ' The overline is placed back from the final m1 by 16 px per character. For
                ' example &2& ends with 15 px of content and gives a line that starts 6 px left of
                ' the end and finishes 5 px right of it, 11 px in all.
                g.DrawLine(pen1b, xx + m1 - sous.Length * 16 + 10, yy + 1, xx + m1 + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                sat2 = st.IndexOf("@")
                sous = Microsoft.VisualBasic.Left(st, sat2)

                yobi = ""
                For x1 As Integer = 1 To sous.Length + 2
                    yobi = yobi + " "
                Next
                st = st.Remove(0, sat2) + yobi
                g.DrawString(sous, fonttype1, Brushes.Black, xx + m1 + 3, yy)
                m1 += sous.Length * 16
                sa = sa + sous.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                sat2 = st.IndexOf("¢")
                sous = Microsoft.VisualBasic.Left(st, sat2)

                yobi = ""
                For x1 As Integer = 1 To sous.Length + 2
                    yobi = yobi + " "
                Next
                st = st.Remove(0, sat2) + yobi
                g.DrawString(sous, fonttype1, Brushes.Black, xx + m1 + 3, yy)
                If sous.Length = 2 Then
                    g.DrawArc(pen1b, xx + m1 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + m1 + 8, yy - 2, 36, 10, 185, 170)
                End If
                m1 += sous.Length * 16
                sa = sa + sous.Length


            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + m1 + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + m1 + 3, yy + 8)
                m1 += 17
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + m1 + 3, yy)
                m1 += 12
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + m1 + 3, (yy - 12))
                m1 += 12
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + m1 + 3, (yy - 12))
                m1 += 12
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then


                ' The two spaces appended here and the long padding below keep st long enough
                ' after both parts are cut out; IndexOf returns -1 if a / or closing # is missing,
                ' and Left(st, -1) then throws.
                st = st.Remove(0, 1) + "  "

                sat2 = st.IndexOf("/")
                sous = Microsoft.VisualBasic.Left(st, sat2)

                st = st.Remove(0, sat2 + 1) + "                   　  "
                sat2 = st.IndexOf("#")
                sous1 = Microsoft.VisualBasic.Left(st, sat2)
                st = st.Remove(0, sat2) + "                    　 "



                m1 += 2

                ' A numerator of "0" is drawn as a plain 0, and a denominator of "1" draws only
                ' the numerator inline, so neither case gets a bar.
                If sous = "0" Then

                    g.DrawString("0", fonttype1, Brushes.Black, xx + m1, yy)
                    m1 += 15
                    sa = sa + 1

                ElseIf sous1 = "1" Then

                    g.DrawString(sous, fonttype1, Brushes.Black, xx + m1, yy)
                    m1 += sous.Length * 15
                    sa = sa + sous.ToString.Length
                Else


                    ' When the numerator is shorter than the denominator, it is shifted right by
                    ' sat1 to centre it over the denominator.
                    If sous.ToString.Length < sous1.ToString.Length Then
                        ' 7 px per character of difference, half the 14 px step. For example
                        ' #1/12# gives sat1 = 7.
                        sat1 = (sous1.ToString.Length - sous.ToString.Length) * 7
                        sat2 = xx + m1 + 5
                        r = 0
                        r0 = 0
                        r2 = 0
                        yonbun = 0
                        See1 = 0
                        For i = 0 To sous.Length - 1
                            ' A √ inside the numerator advances 17 px; r = 6 records that a root
                            ' was seen, and r9 and r8 hold the overline's start and its length in
                            ' characters for the line drawn after the loop.
                            If sous.Substring(i, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, sat2 + sat1, yy - 12)
                                r0 = sat2 + 15 + 5
                                sat2 = sat2 + 15 + 2
                                r = 6
                                yonbun = 2
                                r9 = sat2
                                r8 = sous.Length - sous.IndexOf("√")
                            ElseIf sous.Substring(i, 1) = "Æ" Then

                                g.DrawString("+", fonttype1, Brushes.Black, sat2 + sat1, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, sat2 + sat1, yy - 4)

                                sat2 = sat2 + 14

                            ElseIf sous.Substring(i, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, sat2 + sat1 + 4, yy - 12)
                                sat2 = sat2 + 10
                            ElseIf sous.Substring(i, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, sat2 + sat1 + 4, yy - 12)
                                sat2 = sat2 + 10
                            ElseIf sous.Substring(i, 1) >= "a" And sous.Substring(i, 1) <= "z" Then
                                g.DrawString(sous.Substring(i, 1), fonttype3, Brushes.Black, sat2 + sat1, yy - 12 - 5 + 2)

                                sat2 = sat2 + 14
                            Else
                                g.DrawString(sous.Substring(i, 1), fonttype1, Brushes.Black, sat2 + sat1, yy - 12)

                                sat2 = sat2 + 14
                            End If

                            ' Once a root has been seen, each + or - that follows moves See1 to 5
                            ' px right of the start of that sign, so See1 ends at the last such
                            ' sign.
                            If r = 6 Then
                                If sous.Substring(i, 1) = "+" Or sous.Substring(i, 1) = "-" Then
                                    See1 = sat2 + 5 - 14
                                End If
                            End If
                        Next
                        ' In this branch the overline is drawn whenever the numerator holds a √.
                        ' Its length is 15 px per character from √ to the end, minus 7.
                        ' For example, three characters give 38 px.
                        If sous.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, r9 + sat1, yy - 11, r9 + sat1 + 15 * r8 - 7, yy - 11)
                        End If

                        ' Denominator characters are placed on a fixed 15 px grid from the
                        ' fraction's left edge, 23 px below the numerator line; small digits go 5
                        ' px further right and 2 px lower.
                        For x3 As Integer = 0 To sous1.Length - 1
                            If sous1.Substring(x3, 1) >= "a" And sous1.Substring(x3, 1) <= "z" Then
                                g.DrawString(sous1.Substring(x3, 1), fonttype3, Brushes.Black, xx + m1 + 5 + 15 * x3, 23 + yy - 12 - 5 + 2)
                            Else
                                If sous1.Substring(x3, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + m1 + 5 + 5 + 15 * x3, 23 + yy - 12 + 2)
                                ElseIf sous1.Substring(x3, 1) = "~" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + m1 + 5 + 5 + 15 * x3, 23 + yy - 12 + 2)
                                ElseIf sous1.Substring(x3, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + m1 + 5 + 15 * x3, 23 + yy - 8)
                                    hituby = True
                                    g.DrawLine(pen1b, xx + m1 + 15 + 15 * (x3 + 1), 25 + yy - 9, xx + m1 + 15 + 15 * (x3 + 1) + 10, 25 + yy - 9)
                                ElseIf sous1.Substring(x3, 1) = "á" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + m1 + 5 + 15 * x3, 23 + yy - 8)
                                    hituby = True
                                    g.DrawLine(pen1b, xx + m1 + 15 + 15 * (x3 + 1), 25 + yy - 9, xx + m1 + 15 + 15 * (x3 + 1) + 25, 25 + yy - 9)
                                Else
                                    If hituby = False Then
                                        g.DrawString(sous1.Substring(x3, 1), fonttype1, Brushes.Black, xx + m1 + 5 + 15 * x3, 23 + yy - 12)
                                    Else
                                        g.DrawString(sous1.Substring(x3, 1), fonttype1, Brushes.Black, xx + m1 + 5 + 15 * x3, 23 + yy - 8)
                                    End If

                                End If
                            End If
                        Next
                        ' The bar length comes from the denominator: 13 px per character plus 5.
                        ' For example #1/12# gives sat5 = 31, a bar from +5 to +44, and m1
                        ' advances by 43.
                        sat5 = sous1.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + m1 + 5, 25 + yy - 12, xx + m1 + sat5 + 13, 25 + yy - 12)
                        m1 += sat5 + 7 + 5
                        sa = sa + sous1.ToString.Length + 1
                    Else
                        ' Numerator at least as long as the denominator: the numerator is drawn
                        ' unshifted and the denominator is shifted right by sat1.
                        sat1 = (sous.ToString.Length - sous1.ToString.Length) * 7
                        sat2 = xx + m1 + 5
                        r = 0
                        r0 = 0
                        r2 = 0
                        yonbun = 0
                        See1 = 0
                        ' The numerator is drawn with the same rules as the branch above but
                        ' without the sat1 shift; here a root sets r0 to 20 px past its start for
                        ' the overline's left end.
                        For i = 0 To sous.Length - 1
                            If sous.Substring(i, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, sat2, yy - 12)

                                r0 = sat2 + 15 + 5
                                sat2 = sat2 + 15 + 2
                                r = 6
                                yonbun = 2
                            ElseIf sous.Substring(i, 1) = "Æ" Then

                                g.DrawString("+", fonttype1, Brushes.Black, sat2, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, sat2, yy - 4)

                                sat2 = sat2 + 14


                            ElseIf sous.Substring(i, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, sat2 + 4, yy - 12)
                                sat2 = sat2 + 10

                            ElseIf sous.Substring(i, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, sat2 + 4, yy - 12)
                                sat2 = sat2 + 10


                            ElseIf sous.Substring(i, 1) >= "a" And sous.Substring(i, 1) <= "z" Then

                                g.DrawString(sous.Substring(i, 1), fonttype3, Brushes.Black, sat2, yy - 12 - 5)
                                sat2 = sat2 + 14


                            Else
                                g.DrawString(sous.Substring(i, 1), fonttype1, Brushes.Black, sat2, yy - 12)

                                sat2 = sat2 + 14
                            End If

                            If r = 6 Then
                                If sous.Substring(i, 1) = "+" Or sous.Substring(i, 1) = "-" Then
                                    See1 = sat2 + 5 - 14
                                End If
                            End If

                        Next
                        ' The root overline runs from r0 to 5 px past the numerator's end, or
                        ' stops at See1 when a + or - followed the root.
                        If r = 6 Then
                            r2 = sat2 + 5
                            If r2 > See1 And See1 > 0 Then
                                g.DrawLine(pen1b, r0, yy - 11, See1, yy - 11)
                            Else
                                g.DrawLine(pen1b, r0, yy - 11, r2, yy - 11)
                            End If
                        End If


                        ' yonbun, 2 when the numerator holds a root, moves every denominator
                        ' character 2 px further right.
                        For x3 As Integer = 0 To sous1.Length - 1

                            If sous1.Substring(x3, 1) >= "a" And sous1.Substring(x3, 1) <= "z" Then
                                g.DrawString(sous1.Substring(x3, 1), fonttype3, Brushes.Black, xx + m1 + 5 + sat1 + yonbun + 15 * x3, 23 + yy - 12 - 5 + 2)
                            ElseIf sous1.Substring(x3, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + m1 + 5 + sat1 + yonbun + 15 * x3, 23 + yy - 12 + 2)
                            ElseIf sous1.Substring(x3, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, xx + m1 + 5 + sat1 + yonbun + 15 * x3, 23 + yy - 12 + 2)

                            ElseIf sous1.Substring(x3, 1) = "ß" Then

                                g.DrawString("√", fonttype1, Brushes.Black, xx + m1 + 5 + sat1 + yonbun + 15 * x3, 23 + yy - 8)
                                hituby = True
                                g.DrawLine(pen1b, xx + m1 + 15 + sat1 + yonbun + 15 * (x3 + 1), 25 + yy - 9, xx + m1 + 15 + sat1 + yonbun + 15 * (x3 + 1) + 10, 25 + yy - 9)
                            ElseIf sous1.Substring(x3, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + m1 + 5 + sat1 + yonbun + 15 * x3, 23 + yy - 8)
                                hituby = True
                                g.DrawLine(pen1b, xx + m1 + 15 + sat1 + yonbun + 15 * (x3 + 1), 25 + yy - 9, xx + m1 + 15 + sat1 + yonbun + 15 * (x3 + 1) + 25, 25 + yy - 9)
                            Else
                                If hituby = False Then
                                    g.DrawString(sous1.Substring(x3, 1), fonttype1, Brushes.Black, xx + m1 + 5 + sat1 + yonbun + 15 * x3, 23 + yy - 12)
                                Else
                                    g.DrawString(sous1.Substring(x3, 1), fonttype1, Brushes.Black, xx + m1 + 5 + sat1 + yonbun + 15 * x3, 23 + yy - 8)
                                End If
                            End If


                        Next
                        ' The bar length comes from the numerator: 14 px per character plus 5,
                        ' plus 6 when there is a root. For example #12/3# gives sat5 = 33, a bar
                        ' from +5 to +40, and m1 advances by 40.
                        sat5 = sous.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + m1 + 5, 25 + yy - 12, xx + m1 + sat5 + 7 + r, 25 + yy - 12)
                        m1 += sat5 + 7 + 5 + r - 5
                        sa = sa + sous.ToString.Length + 1
                    End If
                End If
            Else


                ' Any other character is drawn as is with fonttype1; its advance depends on
                ' whether it is half-width.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + m1, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    m1 += 14
                    sa = sa + 1
                Else
                    ' ° is full-width in Shift_JIS but narrow, so it advances 12 px instead of 28
                    ' px; it still counts 2 width units.
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        m1 += 12
                    Else
                        m1 += 28
                    End If

                    sa = sa + 2


                End If
            End If

            ' Wraps after su full-width or 2·su half-width units, or once m1 passes 27·su px. For
            ' example with su = 20, twenty full-width characters give sa = 40 and m1 = 560, so the
            ' line breaks.
            If sa >= su * 2 Or m1 > 27 * su Then
                ' If the next character is a full stop or comma, it is drawn at the end of the
                ' current line and removed, so that a new line never starts with punctuation; the
                ' appended space keeps the loop's length budget intact.
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fonttype1, Brushes.Black, xx + m1, yy)
                    st &= " "
                    st = st.Remove(0, 1)
                End If

                yori = m1
                sa = 0
                ' Moves down one 40 px line (sat) and resets the x offset and unit count.
                yy = yy + sat
                m1 = 0
            End If
            ' Drops the character just handled; the segment branches have already trimmed their
            ' segment and left only its closing marker here.
            st = st.Remove(0, 1)
        Next
        ' The scratch bitmap and its Graphics are created per call, so they are disposed here.
        g3a.Dispose()
        img3a.Dispose()
    End Sub
    ''' <summary>
    ''' Uses the same marker notation as gyou2 with the same wrap rule. Output goes to g3/img3.
    ''' In fraction denominators, this version handles only
    ''' letters and plain characters.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim img3a As Bitmap = New Bitmap(50, 100)
        Dim g3a As Graphics = Graphics.FromImage(img3a)

        Dim i, m1 As Integer, sat As Integer, sat1 As Integer, sat2 As Integer, sat5 As Integer, sous As String, sous1 As String
        Dim yobi As String, r As Integer
        Dim r0 As Integer, r2 As Integer, r8 As Integer, r9 As Integer, See1 As Integer, yonbun As Integer, yori As Integer

        Dim sa As Integer


        sat = 40
        yy = 12 + yy
        m1 = 0
        sa = 0
        For x As Integer = 1 To st.Length
            ' Letters are recognised as a to z here, compared with gyou2's test against "{".
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + m1, (yy - 6 + 2))
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    m1 += 15 + 7
                Else
                    m1 += 15
                End If
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                sat2 = st.IndexOf("$")
                sous = Microsoft.VisualBasic.Left(st, sat2)
                yobi = ""
                For x1 As Integer = 1 To sous.Length + 2
                    yobi = yobi + " "
                Next
                st = st.Remove(0, sat2) + yobi
                g3.DrawString(sous, fnti, Brushes.Black, xx + m1 + 3, yy)
                m1 += sous.Length * 32
                sa = sa + sous.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + m1 + 3, (yy - 12))
                m1 += 12
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + m1 + 3, (yy - 12))
                m1 += 12
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + m1 + 3, yy)
                m1 += 12
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + m1 + 3, yy)
                m1 += 12
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                g3a.FillRectangle(Brushes.White, 0, 0, 50, 100)

                g3a.DrawString("(", fonttype1, Brushes.Black, -7, 0)

                g3.DrawImage(img3a, xx + m1 + 5, (yy - 12), 50, 200)


                m1 += 11
                sa = sa + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g3a.FillRectangle(Brushes.White, 0, 0, 50, 100)

                g3a.DrawString(")", fonttype1, Brushes.Black, -4, 0)

                g3.DrawImage(img3a, xx + m1 + 3, (yy - 12), 50, 200)


                m1 += 14 - 5 + 3

                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g3a.FillRectangle(Brushes.White, 0, 0, 50, 100)

                g3a.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                g3.DrawImage(img3a, xx + m1 + 5, (yy - 12), 50, 200)


                m1 += 11
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g3a.FillRectangle(Brushes.White, 0, 0, 50, 100)

                g3a.DrawString("}", fonttype1, Brushes.Black, -4, 0)

                g3.DrawImage(img3a, xx + m1 + 3, (yy - 12), 50, 200)


                m1 += 14 - 5 + 3

                sa = sa + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                sat2 = st.IndexOf("&")
                sous = Microsoft.VisualBasic.Left(st, sat2)

                yobi = ""
                For x1 As Integer = 1 To sous.Length + 2
                    yobi = yobi + " "
                Next
                st = st.Remove(0, sat2) + yobi
                g3.DrawString("√", fnt, Brushes.Black, xx + m1 + 3, yy)
                m1 += 19
                sa = sa + 1

                Dim syu1 As String
                syu1 = sous
                For x2 As Integer = 1 To sous.Length
                    If Microsoft.VisualBasic.Left(syu1, 1) >= "a" And Microsoft.VisualBasic.Left(syu1, x) < "{" Then
                        ' Inside a root this version draws letters with fntcc and other characters
                        ' with fnt directly, so the bold choice in fonttype1 and fonttype3 does
                        ' not reach root contents.
                        g3.DrawString(Microsoft.VisualBasic.Left(syu1, 1), fntcc, Brushes.Black, xx + m1, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(syu1, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            m1 += 18
                        Else
                            m1 += 18
                        End If
                        sa = sa + 1
                    ElseIf Microsoft.VisualBasic.Left(syu1, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + m1, yy)
                        m1 += 10
                        sa = sa + 1
                    ElseIf Microsoft.VisualBasic.Left(syu1, 1) >= "'" And Microsoft.VisualBasic.Left(syu1, 1) < ":" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(syu1, 1), fnt, Brushes.Black, xx + m1, yy - 6 + 7)
                        m1 += 15
                        sa = sa + 1
                    Else
                        g3.DrawString(Microsoft.VisualBasic.Left(syu1, 1), fnt, Brushes.Black, xx + m1, yy - 6 + 7)
                        m1 += 23
                        sa = sa + 1
                    End If

                    syu1 = syu1.Remove(0, 1)

                Next
                g3.DrawLine(pen1b, xx + m1 - sous.Length * 16 + 10, yy + 1, xx + m1 + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                sat2 = st.IndexOf("@")
                sous = Microsoft.VisualBasic.Left(st, sat2)

                yobi = ""
                For x1 As Integer = 1 To sous.Length + 2
                    yobi = yobi + " "
                Next
                st = st.Remove(0, sat2) + yobi
                g3.DrawString(sous, fonttype1, Brushes.Black, xx + m1 + 3, yy)
                m1 += sous.Length * 16
                sa = sa + sous.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                sat2 = st.IndexOf("¢")
                sous = Microsoft.VisualBasic.Left(st, sat2)

                yobi = ""
                For x1 As Integer = 1 To sous.Length + 2
                    yobi = yobi + " "
                Next
                st = st.Remove(0, sat2) + yobi
                g3.DrawString(sous, fonttype1, Brushes.Black, xx + m1 + 3, yy)
                If sous.Length = 2 Then
                    g3.DrawArc(pen1b, xx + m1 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + m1 + 8, yy - 2, 36, 10, 185, 170)
                End If
                m1 += sous.Length * 16
                sa = sa + sous.Length


            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + m1 + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + m1 + 3, yy + 8)
                m1 += 17
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + m1 + 3, yy)
                m1 += 12
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + m1 + 3, (yy - 12))
                m1 += 12
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + m1 + 3, (yy - 12))
                m1 += 12
                sa = sa + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then


                st = st.Remove(0, 1) + "  "

                sat2 = st.IndexOf("/")
                sous = Microsoft.VisualBasic.Left(st, sat2)

                st = st.Remove(0, sat2 + 1) + "                   　  "
                sat2 = st.IndexOf("#")
                sous1 = Microsoft.VisualBasic.Left(st, sat2)
                st = st.Remove(0, sat2) + "                    　 "



                m1 += 2

                If sous = "0" Then

                    g3.DrawString("0", fonttype1, Brushes.Black, xx + m1, yy)
                    m1 += 15
                    sa = sa + 1

                ElseIf sous1 = "1" Then

                    g3.DrawString(sous, fonttype1, Brushes.Black, xx + m1, yy)
                    m1 += sous.Length * 15
                    sa = sa + sous.ToString.Length
                Else


                    If sous.ToString.Length < sous1.ToString.Length Then
                        sat1 = (sous1.ToString.Length - sous.ToString.Length) * 7
                        sat2 = xx + m1 + 5
                        r = 0
                        r0 = 0
                        r2 = 0
                        yonbun = 0
                        See1 = 0
                        For i = 0 To sous.Length - 1
                            If sous.Substring(i, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, sat2 + sat1, yy - 12)
                                r0 = sat2 + 15 + 5
                                sat2 = sat2 + 15 + 2
                                r = 6
                                yonbun = 2
                                r9 = sat2
                                r8 = sous.Length - sous.IndexOf("√")
                            ElseIf sous.Substring(i, 1) = "Æ" Then

                                g3.DrawString("+", fonttype1, Brushes.Black, sat2 + sat1, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, sat2 + sat1, yy - 4)

                                sat2 = sat2 + 14

                            ElseIf sous.Substring(i, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, sat2 + sat1 + 4, yy - 12)
                                sat2 = sat2 + 10
                            ElseIf sous.Substring(i, 1) >= "a" And sous.Substring(i, 1) <= "z" Then
                                g3.DrawString(sous.Substring(i, 1), fonttype3, Brushes.Black, sat2 + sat1, yy - 12 - 5 + 2)

                                sat2 = sat2 + 14
                            Else
                                g3.DrawString(sous.Substring(i, 1), fonttype1, Brushes.Black, sat2 + sat1, yy - 12)

                                sat2 = sat2 + 14
                            End If

                            If r = 6 Then
                                If sous.Substring(i, 1) = "+" Or sous.Substring(i, 1) = "-" Then
                                    See1 = sat2 + 5 - 14
                                End If
                            End If
                        Next
                        If sous.IndexOf("√") >= 0 Then
                            g3.DrawLine(pen1b, r9 + sat1, yy - 11, r9 + sat1 + 15 * r8 - 7, yy - 11)
                        End If

                        For x3 As Integer = 0 To sous1.Length - 1
                            If sous1.Substring(x3, 1) >= "a" And sous1.Substring(x3, 1) <= "z" Then
                                g3.DrawString(sous1.Substring(x3, 1), fonttype3, Brushes.Black, xx + m1 + 5 + 15 * x3, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(sous1.Substring(x3, 1), fonttype1, Brushes.Black, xx + m1 + 5 + 15 * x3, 23 + yy - 12)
                            End If

                        Next
                        sat5 = sous1.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + m1 + 5, 25 + yy - 12, xx + m1 + sat5 + 13, 25 + yy - 12)
                        m1 += sat5 + 7 + 5
                        sa = sa + sous1.ToString.Length + 1
                    Else
                        sat1 = (sous.ToString.Length - sous1.ToString.Length) * 7
                        sat2 = xx + m1 + 5
                        r = 0
                        r0 = 0
                        r2 = 0
                        yonbun = 0
                        See1 = 0
                        ' In this branch only ^ is treated as a small digit in the numerator; ~
                        ' falls through to the plain-character case and is drawn as a normal ~.
                        For i = 0 To sous.Length - 1
                            If sous.Substring(i, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, sat2, yy - 12)

                                r0 = sat2 + 15 + 5
                                sat2 = sat2 + 15 + 2
                                r = 6
                                yonbun = 2
                            ElseIf sous.Substring(i, 1) = "Æ" Then

                                g3.DrawString("+", fonttype1, Brushes.Black, sat2, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, sat2, yy - 4)

                                sat2 = sat2 + 14


                            ElseIf sous.Substring(i, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, sat2 + 4, yy - 12)
                                sat2 = sat2 + 10


                            ElseIf sous.Substring(i, 1) >= "a" And sous.Substring(i, 1) <= "z" Then

                                g3.DrawString(sous.Substring(i, 1), fonttype3, Brushes.Black, sat2, yy - 12 - 5 + 2)
                                sat2 = sat2 + 14


                            Else
                                g3.DrawString(sous.Substring(i, 1), fonttype1, Brushes.Black, sat2, yy - 12)

                                sat2 = sat2 + 14
                            End If

                            If r = 6 Then
                                If sous.Substring(i, 1) = "+" Or sous.Substring(i, 1) = "-" Then
                                    See1 = sat2 + 5 - 14
                                End If
                            End If

                        Next
                        If r = 6 Then
                            r2 = sat2 + 5
                            If r2 > See1 And See1 > 0 Then
                                g3.DrawLine(pen1b, r0, yy - 11, See1, yy - 11)
                            Else
                                g3.DrawLine(pen1b, r0, yy - 11, r2, yy - 11)
                            End If
                        End If


                        For x3 As Integer = 0 To sous1.Length - 1

                            If sous1.Substring(x3, 1) >= "a" And sous1.Substring(x3, 1) <= "z" Then
                                g3.DrawString(sous1.Substring(x3, 1), fonttype3, Brushes.Black, xx + m1 + 5 + sat1 + yonbun + 15 * x3, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(sous1.Substring(x3, 1), fonttype1, Brushes.Black, xx + m1 + 5 + sat1 + yonbun + 15 * x3, 23 + yy - 12)
                            End If

                        Next
                        sat5 = sous.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + m1 + 5, 25 + yy - 12, xx + m1 + sat5 + 7 + r, 25 + yy - 12)
                        m1 += sat5 + 7 + 5 + r - 5
                        sa = sa + sous.ToString.Length + 1
                    End If
                End If
            Else


                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + m1, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    m1 += 14
                    sa = sa + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        m1 += 12
                    Else
                        m1 += 28
                    End If

                    sa = sa + 2


                End If
            End If

            ' Same wrap rule as gyou2: su full-width units or 27·su px per line, with trailing
            ' punctuation pulled onto the ending line.
            If sa >= su * 2 Or m1 > 27 * su Then
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fonttype1, Brushes.Black, xx + m1, yy)
                    st &= " "
                    st = st.Remove(0, 1)
                End If
                yori = m1
                sa = 0
                yy = yy + sat
                m1 = 0
            End If
            st = st.Remove(0, 1)
        Next
        g3a.Dispose()
        img3a.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the whole sheet: it picks the fonts, copies the data, clears img, draws the question
    ''' half and then the answer half 1040 px lower, and finally shows img in PictureBox1.
    ''' </summary>
    Private Sub Form53_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        ' The checked state of Form51.RadioButton1 selects the bold set, which applies to every
        ' string the renderers draw.
        If Form51.RadioButton1.Checked = True Then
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


        Dim x1 As Integer, m1 As Integer, sous1 As String, sous2 As String, ti As String, ssat As Integer
        Dim sous3 As String, sat11 As Integer


        Dim hen As Integer, hen1 As Integer


        ' Copies entries 0 to 100 of each array from Form51; entries above 100 of mondai are not
        ' copied.
        For x1 = 0 To 100
            mondai(x1) = Form51.mondai(x1)
            moniti(x1) = Form51.moniti(x1)
            monstkota(x1) = Form51.monstkota(x1)
            monkotas(x1) = Form51.monkotas(x1)

        Next


        ' Layout codes 2 and 22 are drawn the same way as layout 1.
        If moniti(1) = 2 Or moniti(1) = 22 Then
            moniti(1) = 1
        End If

        ' The bitmap is cleared to white first, because everything below draws onto it without
        ' erasing.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' Form51.RadioButton40 chooses between a "小テスト" title with TextBox1's text and the plain
        ' text of TextBox2; the x position differs between the two.
        If Form51.RadioButton40.Checked Then
            g.DrawString("小テスト" + Form51.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form51.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        ' The name box is drawn only when Form51.RadioButton3 is checked, at the top right of each
        ' half.
        If Form51.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' m1 here is the vertical offset of the answer half, 1040 px into the 1940 px sheet; ssat
        ' is the 70 px indent of the answer lines.
        m1 = 1040
        ssat = 70


        '<-解答見出し
        If Form51.RadioButton40.Checked Then
            g.DrawString("小テスト" + Form51.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + m1)
        Else
            g.DrawString(Form51.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + m1)
        End If

        If Form51.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + m1)
            g.DrawRectangle(pen1b, 740, 30 + m1, 550, 60)
        End If
        '解答見出し->

        '<-大問1
        If moniti(1) = 1 Then
            ' mondai(0) is drawn as the heading of the question part, wrapping at 20 full-width
            ' characters.
            gyou2(0, 90, mondai(0), 20)
            ' Six items in two columns: odd items at x = 0 and y = 125·x1 + 25, even items at x =
            ' 650 and y = 125·x1 - 100. For example items 1 and 2 share y = 150, items 3 and 4
            ' share y = 400, and items 5 and 6 share y = 650.
            For x1 = 1 To 6
                If x1 Mod 2 = 0 Then
                    ' Each item is prefixed with its number in full-width digits inside
                    ' parentheses, for example "(２)".
                    gyou2(650, 125 * x1 - 100, "(" + StrConv(CStr(x1), VbStrConv.Wide) + ")  " + mondai(x1), 30)
                Else
                    gyou2(0, 125 * x1 + 125 - 100, "(" + StrConv(CStr(x1), VbStrConv.Wide) + ")  " + mondai(x1), 30)
                End If

            Next

        End If
        '大問1->

        '解答
        '<-大問1
        If moniti(1) = 1 Then
            ' The answer half repeats each item with a wider wrap (su = 35), then up to three
            ' answer lines indented by ssat.
            gyou2(0, 90 + m1, mondai(0), 20)
            For x1 = 1 To 6
                If x1 Mod 2 = 0 Then
                    gyou2(650, 125 * x1 + m1 - 100, "(" + StrConv(CStr(x1), VbStrConv.Wide) + ")  " + mondai(x1), 35)
                    ' Answer lines come from monstkota at x1, x1 + 10 and x1 + 20, each 50 px
                    ' below the one before; an empty or Nothing entry is skipped, but its slot is
                    ' kept, so later lines do not move up.
                    If Not monstkota(x1) = "" Then
                        gyou2(650 + ssat, 125 * x1 + m1 - 100 + 50, "=" + monstkota(x1), 35)
                    End If

                    If Not monstkota(x1 + 10) = "" Then
                        gyou2(650 + ssat, 125 * x1 + m1 + 50 - 100 + 50, "=" + monstkota(x1 + 10), 35)
                    End If

                    If Not monstkota(x1 + 20) = "" Then
                        gyou2(650 + ssat, 125 * x1 + m1 + 100 - 100 + 50, "=" + monstkota(x1 + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * x1 + 125 + m1 - 100, "(" + StrConv(CStr(x1), VbStrConv.Wide) + ")  " + mondai(x1), 35)
                    If Not monstkota(x1) = "" Then
                        gyou2(ssat, 125 * x1 + 125 + m1 - 100 + 50, "=" + monstkota(x1), 35)
                    End If

                    If Not monstkota(x1 + 10) = "" Then
                        gyou2(ssat, 125 * x1 + 125 + m1 + 50 - 100 + 50, "=" + monstkota(x1 + 10), 35)
                    End If

                    If Not monstkota(x1 + 20) = "" Then
                        gyou2(ssat, 125 * x1 + 125 + m1 + 100 - 100 + 50, "=" + monstkota(x1 + 20), 35)
                    End If

                End If

            Next

        End If
        '大問1->

        '<-大問4
        If moniti(10) = 3 Then
            ' When moniti(10) is 3, the rules under layout-4 items are 30 px longer.
            sat11 = 30
        Else
            sat11 = 0
        End If

        ' Layout 4 splits each item into three parts around two backslashes and places them around
        ' a horizontal rule; an item without two backslashes makes Substring throw because IndexOf
        ' returns -1.
        If moniti(1) = 4 Then

            gyou2(0, 90, mondai(0), 20)
            For x1 = 1 To 6
                sous1 = ""
                sous2 = ""
                sous3 = ""
                ti = mondai(x1)
                ' sous1 is the text before the first backslash, sous2 the text between the two,
                ' and sous3 the rest.
                hen = ti.IndexOf("\")
                sous1 = ti.Substring(0, hen)
                ti = ti.Substring(hen + 1)
                hen = ti.IndexOf("\")
                sous2 = ti.Substring(0, hen)
                sous3 = ti.Substring(hen + 1)

                ' sous2 goes at x + 100, 30 px down; sous1 goes at x + 140 on the item's line;
                ' sous3 goes at x + 140, 30 px down; the rule is drawn 72 px below the item's y.
                If x1 Mod 2 = 0 Then
                    gyou2(650, 125 * x1 - 100, "(" + StrConv(CStr(x1), VbStrConv.Wide) + ")", 35)
                    gyou2(750, 125 * x1 - 100 + 30, sous2, 15)
                    gyou2(790, 125 * x1 - 100, sous1, 15)
                    gyou2(790, 125 * x1 - 100 + 30, sous3, 15)
                    g.DrawLine(pen1b, 750, 125 * x1 - 100 + 72, 930 + sat11, 125 * x1 - 100 + 72)

                Else
                    gyou2(0, 125 * x1 + 125 - 100, "(" + StrConv(CStr(x1), VbStrConv.Wide) + ")", 35)
                    gyou2(100, 125 * x1 + 125 - 100 + 30, sous2, 15)
                    gyou2(140, 125 * x1 + 125 - 100, sous1, 15)
                    gyou2(140, 125 * x1 + 125 - 100 + 30, sous3, 15)
                    g.DrawLine(pen1b, 100, 125 * x1 + 125 - 100 + 72, 280 + sat11, 125 * x1 + 125 - 100 + 72)

                End If
            Next

        End If
        '大問4->
        m1 = 0
        ' m1 is now a horizontal offset, 0 here, and hen1 carries the 1040 px vertical offset of
        ' the answer half.
        hen1 = 1040

        '解答
        '<-大問4
        If moniti(1) = 4 Then
            ' Repeats the layout-4 drawing 1040 px lower and adds each item's answer monkotas(x1)
            ' 60 px below the item's line, just below the rule.
            gyou2(0, 90 + hen1, mondai(0), 20)


            For x1 = 1 To 6
                sous1 = ""
                sous2 = ""
                sous3 = ""
                ti = mondai(x1)
                hen = ti.IndexOf("\")
                sous1 = ti.Substring(0, hen)
                ti = ti.Substring(hen + 1)
                hen = ti.IndexOf("\")
                sous2 = ti.Substring(0, hen)
                sous3 = ti.Substring(hen + 1)

                If x1 Mod 2 = 0 Then
                    gyou2(650 + m1, 125 * x1 + hen1 - 100, "(" + StrConv(CStr(x1), VbStrConv.Wide) + ")", 35)
                    gyou2(650 + m1 + 100, 125 * x1 + hen1 - 100 + 30, sous2, 15)
                    gyou2(650 + m1 + 100 + 40, 125 * x1 + hen1 - 100, sous1, 15)
                    gyou2(650 + m1 + 100 + 40, 125 * x1 + hen1 - 100 + 30, sous3, 15)
                    g.DrawLine(pen1b, 650 + m1 + 100, 125 * x1 + hen1 - 100 + 72, 650 + m1 + 100 + 180 + sat11, 125 * x1 + hen1 - 100 + 72)
                    gyou2(650 + m1 + 100 + 40, 125 * x1 + hen1 - 100 + 60, monkotas(x1), 15)


                Else
                    gyou2(0 + m1, 125 * x1 + 125 + hen1 - 100, "(" + StrConv(CStr(x1), VbStrConv.Wide) + ")", 35)
                    gyou2(100 + m1, 125 * x1 + 125 - 100 + hen1 + 30, sous2, 15)
                    gyou2(100 + m1 + 40, 125 * x1 + 125 - 100 + hen1, sous1, 15)
                    gyou2(100 + m1 + 40, 125 * x1 + 125 - 100 + hen1 + 30, sous3, 15)
                    g.DrawLine(pen1b, 100 + m1, 125 * x1 + hen1 + 125 - 100 + 72, 100 + m1 + 180 + sat11, 125 * x1 + hen1 + 125 - 100 + 72)
                    gyou2(100 + m1 + 40, 125 * x1 + hen1 + 125 - 100 + 60, monkotas(x1), 15)
                End If
            Next

        End If


        ' The form shows the field bitmap itself, so anything that later draws on img is also seen
        ' in PictureBox1 and in what gets printed.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Clicking the picture asks whether to copy the sheet and, on Yes, puts the image on the
    ''' clipboard.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
                                                 MessageBoxButtons.YesNo,
                                                 MessageBoxIcon.Information)
        If (result = Windows.Forms.DialogResult.Yes) Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    ' The second argument True keeps the image on the clipboard after the
                    ' application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
