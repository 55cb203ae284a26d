' Builds a printable quiz sheet and its answer sheet as one 1310×1940 bitmap from problem data
' held by Form81, then shows, prints or copies that bitmap. Form84_Load copies Form81's arrays,
' picks regular or bold fonts, and draws the title and name box twice: the question half at y 0
' and the answer half at y 1040. It then lays out four questions in the layout chosen by
' moniti(1). Question and answer strings go through gyou2, which parses a small inline markup for
' fractions, roots, small digits and tall brackets and wraps long rows. GyouIti applies the same
' width rules without drawing and returns the x offset of an "=", so answer rows can be lined up
' on their = signs. The finished bitmap goes into PictureBox1, which pd_PrintPage scales onto one
' page and the click handler copies to the clipboard.
Imports System.Text
Imports System.Drawing.Printing


Public Class Form84
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' img is the sheet itself. The question half is drawn from y 0 and the answer half from y
    ''' 1040. g draws on it for gyou2, gkakko and Form84_Load, and img is the bitmap finally placed
    ''' in PictureBox1.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' kakko and gyou23 draw through g3 onto this 300×600 bitmap, which is separate from img.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)

    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fixed fonts. Form84_Load copies a regular or a bold set into fonttype1 to fonttype4. fnt,
    ''' fnti, fntt, fntc and fntcc are used directly by some markup branches, whatever the bold
    ''' choice.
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
    ''' Every line, box and arc drawn in this class uses pen1b.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)               ' 線の幅
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)               ' 線の幅
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)               ' 線の幅

    Dim rnd As New Random()                            ' 乱数の作成

    ''' <summary>
    ''' Filled from Form81 in Form84_Load for indexes 0 to 100. moniti(1) picks the sheet layout (1,
    ''' 3, 4, 5, 6 or 7), and moniti(2) and moniti(10) adjust offsets. mondai(0) is the unit
    ''' heading; mondai(7) to mondai(10) hold the four questions of every layout.
    ''' </summary>
    Public moniti(100) As Integer '問題パターン
    ''' <summary>
    ''' Copied from Form81 in Form84_Load. Layouts 5, 6 and 7 split monkotas(ss + 6) at its first \
    ''' into two parts printed as "first,second". Layout 4 prints it whole just under its rule.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' Has 121 slots, but Form84_Load copies only 0 to 100. Layout 4 splits mondai(ss + 6) at two \
    ''' into three parts. Layouts 5 to 7 split it at one \ into the two rows joined by a brace.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Answer text per question: index ss + 6 for the first row, and ss + 16 and ss + 26 for
    ''' further rows. Layouts 1 and 3 skip empty entries. Layouts 5 to 7 split some entries at \,
    ''' and a missing separator makes Substring throw.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Set in Form84_Load from Form81.RadioButton1: fonttype1 for ordinary characters, fonttype2
    ''' for small digits, fonttype3 for italic Latin letters and fonttype4 for the title. They start
    ''' as Nothing, so gyou2, gyou23 and GyouIti must not run before Form84_Load has assigned them.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Counts bytes in Shift_JIS, so a half-width letter, digit or half-width kana gives 1 and a
    ''' full-width kanji or kana gives 2. The renderers compare this count with the character count
    ''' to choose a 14 px or a 28 px advance. The degree sign is two bytes in Shift_JIS, so it gets
    ''' its own 12 px case.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is longer. For
    ''' example, sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab". A negative iLength
    ''' passes the test, and Substring then throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        End If
        Return stTarget
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is longer. For
    ''' example, sLeft("abcde", 2) gives "ab". A negative iLength reaches Substring(0, iLength),
    ''' which throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        End If
        Return stTarget
    End Function

    ''' <summary>
    ''' Printing needs two confirmations in order: the printer dialog first, then the page setup
    ''' dialog, both bound to the same PrintDocument. Cancelling either one prints nothing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        Dim pdlg As New PrintDialog()
        pdlg.Document = pd
        Dim psd As New PageSetupDialog()
        psd.Document = pd
        ' PageSettings margins are in hundredths of an inch, so each margin starts at 1.5 inches
        ' before the page setup dialog opens. pd_PrintPage fits the sheet inside whatever margins
        ' remain.
        psd.PageSettings.Margins.Top = 150
        psd.PageSettings.Margins.Bottom = 150
        psd.PageSettings.Margins.Right = 150
        psd.PageSettings.Margins.Left = 150
        If pdlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If psd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Print raises PrintPage for each page, and pd_PrintPage sets HasMorePages to
                ' False, so exactly one page is produced.
                pd.Print()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scales the whole 1310×1940 sheet, question and answer halves together, to fit the margin
    ''' rectangle of a single page, keeping the image's aspect ratio.
    ''' PictureBox1.Image is set at the end of Form84_Load and must be set before printing.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As PrintPageEventArgs)
        Dim rect As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' The smaller of the two ratios makes the image fit both ways. For example, a 650×900
        ' margin area gives min(650/1310, 900/1940) = min(0.496, 0.464) = 0.464, so the image is
        ' drawn 608×900 at the margin's top-left corner.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        e.Graphics.DrawImage(PictureBox1.Image, rect)
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a "{" in fntc into a 30×60 scratch bitmap, then stretches it to 30 px wide and bai px
    ''' tall on img3 at (xx - 10, yy - 13). The scratch is filled white first, so the whole 30×bai
    ''' rectangle is painted white, not just the brace. The scratch bitmap and its Graphics are
    ''' disposed on every call.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img22 As New Bitmap(30, 60)
        Dim g22 As Graphics = Graphics.FromImage(img22)
        g22.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g22.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img22, xx - 10, yy - 13, 30, bai)
        g22.Dispose()
        img22.Dispose()
    End Sub
    ''' <summary>
    ''' Same as kakko but drawn onto img through g. Form84_Load passes bai 150, which stretches the
    ''' 60 px scratch 2.5 times, so one brace spans a row and the row 55 px below it. The white
    ''' background of the scratch covers anything already drawn in that 30×150 area.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img22 As New Bitmap(30, 60)
        Dim g22 As Graphics = Graphics.FromImage(img22)
        g22.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g22.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img22, xx - 10, yy - 13, 30, bai)
        g22.Dispose()
        img22.Dispose()
    End Sub

    ''' <summary>
    ''' Draws st on img starting at (xx, yy), one character or marked-up token per pass. ai is the x
    ''' advance within the current row, and aa counts half-width units. Markup: #num/den# is a
    ''' stacked fraction, &amp;...&amp; a root with an overline, and $...$, @...@ and ¢...¢ are
    ''' runs. Í Ì Ú Ù are tall brackets, ^ Ò Ó ~ ¡ small digits, Æ a plus over a minus, and Þ/Ý
    ''' switch a flag that lowers plain denominator characters. Anything else is drawn as a plain
    ''' character.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim ai, jj, aa, i, sa, del, oam, gam, syaa, sakix, sa5, sa3n, sn, sz, iti, isu, isu2, haba As Integer     'ai:文字の幅 ,jj:文字の高さ
        Dim seisuuno1 As String
        Dim seisuuno2 As String
        Dim seisuuno As String
        Dim seisuuno22 As String
        Dim seisuuno23 As String
        Dim ruEiSuu As Boolean
        Const ROOT = "√"

        ' Scratch bitmap reused for every tall bracket in this call. It is cleared to white before
        ' each glyph is drawn into it.
        Dim img22 As New Bitmap(50, 100)
        Dim g22 As Graphics = Graphics.FromImage(img22)

        ' jj is the row pitch, so each wrap moves yy down 40 px. yy is shifted 12 px down at the
        ' start, so fraction numerators drawn at yy - 12 begin exactly at the y passed in.
        jj = 40
        yy = 12 + yy
        ai = 0
        aa = 0
        ' ki counts the numerator characters from the √ to the end. It is set in the
        ' shorter-numerator fraction branch and read for that branch's overline. It is not cleared
        ' between fractions in the same call.
        Dim ki As Integer
        ki = 0
        ' The loop bound is read from st.Length once, at entry, and each pass removes one
        ' character at its end. Tokens that consume several characters in a single pass append
        ' spaces to st, so the remaining passes still find characters to remove. Those trailing
        ' spaces are then drawn as blank advances and still count toward wrapping.
        For isu = 1 To st.Length
            ' Þ and Ý draw nothing and do not advance. They only switch ruEiSuu, which while on
            ' draws the plain denominator characters of later fractions 4 px lower.
            If Strings.Left(st, 1) = "Þ" Then
                ruEiSuu = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                ruEiSuu = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, isu) < "{" Then

                ' Latin letters are drawn in the italic fonttype3, 4 px above the row's y. m and w
                ' advance 22 px and other letters 15 px, each counting one unit toward the wrap
                ' limit.
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + ai, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    ai = ai + 22
                Else
                    ai = ai + 15
                End If
                aa = aa + 1

            ElseIf Strings.Left(st, 1) = "$" Then
                ' $ run: the text up to the next $ is drawn as one string in the italic fnti,
                ' advancing 32 px per character. For example, "$ab$x": after the $ is dropped and
                ' 3 spaces added, sz is 2, "ab" is cut and 4 spaces added, and the pass ends by
                ' removing the closing $. ai grows by 64. Without a closing $, sz is -1 and
                ' Strings.Left throws.
                st = st.Remove(0, 1) + "   "
                sz = st.IndexOf("$")
                seisuuno22 = Strings.Left(st, sz)
                seisuuno = ""
                For iti = 1 To seisuuno22.Length + 2
                    seisuuno = seisuuno + " "
                Next
                st = st.Remove(0, sz) + seisuuno
                g.DrawString(seisuuno22, fnti, Brushes.Black, xx + ai + 3, yy)
                ai = ai + seisuuno22.Length * 32
                aa = aa + seisuuno22.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + ai + 3, yy - 12)
                ai = ai + 12
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + ai + 3, yy - 12)
                ai = ai + 12
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + ai + 3, yy)
                ai = ai + 12
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + ai + 3, yy)
                ai = ai + 12
                aa = aa + 1

            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Tall brackets draw a fonttype1 glyph into the 50×100 scratch, which is then
                ' stretched to 50×200 starting 12 px above the row, so a bracket is twice as tall
                ' as a fraction. The white fill is copied too, covering anything already drawn in
                ' that 50×200 area before later characters are drawn over it.
                g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g22.DrawString("(", fonttype1, Brushes.Black, -7, 0)

                g.DrawImage(img22, xx + ai + 5, yy - 12, 50, 200)

                ai = ai + 11
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g22.DrawString(")", fonttype1, Brushes.Black, -4, 0)

                g.DrawImage(img22, xx + ai + 3, yy - 12, 50, 200)

                ai = ai + 14 - 5 + 3
                aa = aa + 1

            ElseIf Strings.Left(st, 1) = "Ú" Then
                g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g22.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                g.DrawImage(img22, xx + ai + 5, yy - 12, 50, 200)

                ai = ai + 11
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g22.DrawString("}", fonttype1, Brushes.Black, -4, 0)

                g.DrawImage(img22, xx + ai + 3, yy - 12, 50, 200)

                ai = ai + 14 - 5 + 3
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                sz = st.IndexOf("&")
                seisuuno22 = Strings.Left(st, sz)
                seisuuno = ""
                For iti = 1 To seisuuno22.Length + 2
                    seisuuno = seisuuno + " "
                Next
                st = st.Remove(0, sz) + seisuuno
                g.DrawString(ROOT, fnt, Brushes.Black, xx + ai + 3, yy)
                ai = ai + 19
                aa = aa + 1

                seisuuno23 = seisuuno22
                For isu2 = 1 To seisuuno22.Length
                    If Strings.Left(seisuuno23, 1) >= "a" And Strings.Left(seisuuno23, isu) < "{" Then
                        g.DrawString(Strings.Left(seisuuno23, 1), fonttype3, Brushes.Black, xx + ai, yy - 6 + 3)
                        If Strings.Left(seisuuno23, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            ai = ai + 18
                        Else
                            ai = ai + 18
                        End If
                        aa = aa + 1
                    ElseIf Strings.Left(seisuuno23, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + ai, yy)
                        ai = ai + 10
                        aa = aa + 1
                    ElseIf Strings.Left(seisuuno23, 1) >= "'" And Strings.Left(seisuuno23, 1) < ":" Then
                        g.DrawString(Strings.Left(seisuuno23, 1), fonttype1, Brushes.Black, xx + ai, yy - 6 + 7)
                        ai = ai + 15
                        aa = aa + 1
                    Else
                        g.DrawString(Strings.Left(seisuuno23, 1), fonttype1, Brushes.Black, xx + ai, yy - 6 + 7)
                        ai = ai + 23
                        aa = aa + 1

                    End If
                    seisuuno23 = seisuuno23.Remove(0, 1)
                Next
                ' The overline runs at yy + 1 from 16 px per radicand character back from the end,
                ' plus 10, to 5 px past the end. For "&2&" ending at ai0 + 34, it spans ai0 + 28
                ' to ai0 + 39.
                g.DrawLine(pen1b, xx + ai - seisuuno22.Length * 16 + 10, yy + 1, xx + ai + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                ' @ run: the text up to the next @ is drawn as one fonttype1 string, advancing 16
                ' px per character and one unit per character. As with $, the closing marker is
                ' required, or Strings.Left receives -1 and throws.
                st = st.Remove(0, 1) + "   "
                sz = st.IndexOf("@")
                seisuuno22 = Strings.Left(st, sz)
                seisuuno = ""
                For iti = 1 To seisuuno22.Length + 2
                    seisuuno = seisuuno + " "
                Next
                st = st.Remove(0, sz) + seisuuno
                g.DrawString(seisuuno22, fonttype1, Brushes.Black, xx + ai + 3, yy)
                ai = ai + seisuuno22.Length * 16
                aa = aa + seisuuno22.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                sz = st.IndexOf("¢")
                seisuuno22 = Strings.Left(st, sz)
                seisuuno = ""
                For iti = 1 To seisuuno22.Length + 2
                    seisuuno = seisuuno + " "
                Next
                st = st.Remove(0, sz) + seisuuno
                g.DrawString(seisuuno22, fonttype1, Brushes.Black, xx + ai + 3, yy)
                If seisuuno22.Length = 2 Then
                    g.DrawArc(pen1b, xx + ai + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + ai + 8, yy - 2 - 4 + 4, 36, 10, 185, 170)
                End If
                ai = ai + seisuuno22.Length * 16
                aa = aa + seisuuno22.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + ai + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + ai + 3, yy + 8)
                ai = ai + 17
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + ai + 3, yy)
                ai = ai + 12
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + ai + 3, yy - 12)
                ai = ai + 12
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + ai + 3, yy - 12)
                ai = ai + 12
                aa = aa + 1

                '＋＿＿＿＿＿＿＿＿＿
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                sz = st.IndexOf("/")
                seisuuno1 = Strings.Left(st, sz)
                st = st.Remove(0, sz + 1) + "                   　  "
                sz = st.IndexOf("#")
                seisuuno2 = Strings.Left(st, sz)
                st = st.Remove(0, sz) + "                    　 "
                ' Every fraction starts with a 2 px gap.
                ai = ai + 2
                ' A numerator of exactly "0" is printed as a lone 0 and the denominator is
                ' dropped.
                If seisuuno1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + ai, yy)
                    ai = ai + 15
                    aa = aa + 1
                Else
                    ' A denominator of exactly "1" prints only the numerator, inline at 15 px per
                    ' character, with no bar.
                    If seisuuno2 = "1" Then
                        g.DrawString(seisuuno1, fonttype1, Brushes.Black, xx + ai, yy)
                        ai = ai + seisuuno1.Length * 15
                        aa = aa + (seisuuno1.ToString.Length)
                    Else
                        ' Shorter numerator: it is shifted right by del, 7 px per character of
                        ' difference (half its 14 px advance), to centre it over the denominator.
                        ' For example, #1/12#: del = 7, the 1 is drawn at xx + ai + 12, the
                        ' denominator digits at xx + ai + 5 and + 20, and haba = 31. The bar runs
                        ' from xx + ai + 5 to + 44 at yy + 13, and ai grows by 43.
                        If seisuuno1.ToString.Length < seisuuno2.ToString.Length Then
                            del = (seisuuno2.ToString.Length - seisuuno1.ToString.Length) * 7
                            gam = xx + ai + 5
                            sa3n = 0
                            sa5 = 0
                            sa = 0
                            syaa = 0
                            oam = 0

                            ' gam is the absolute x of the next numerator character. A √ advances
                            ' it 17 px, Æ 14 px, ^ and ~ (small 2 and 3) 10 px, and letters and
                            ' other characters 14 px. At a √, sa3n becomes 6 and syaa 2, and sakix
                            ' records where the radicand starts.
                            For i = 0 To seisuuno1.Length - 1
                                If seisuuno1.Substring(i, 1) = ROOT Then
                                    g.DrawString(ROOT, fonttype1, Brushes.Black, gam + del, yy - 12)
                                    sa5 = gam + 15 + 5
                                    gam = gam + 15 + 2
                                    sa3n = 6
                                    syaa = 2
                                    sakix = gam
                                    ' IndexOf finds the first √, so ki runs from that √ to the end
                                    ' of the numerator, the √ itself included.
                                    ki = seisuuno1.Length - seisuuno1.IndexOf(ROOT)
                                ElseIf seisuuno1.Substring(i, 1) = "Æ" Then
                                    g.DrawString("+", fonttype1, Brushes.Black, gam + del, yy - 12 - 2)
                                    g.DrawString("-", fonttype1, Brushes.Black, gam + del, yy - 12 + 8)
                                    gam = gam + 14
                                ElseIf seisuuno1.Substring(i, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, gam + del + 4, yy - 12)
                                    gam = gam + 10
                                ElseIf seisuuno1.Substring(i, 1) = "~" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, gam + del + 4, yy - 12)
                                    gam = gam + 10
                                ElseIf seisuuno1.Substring(i, 1) >= "a" And seisuuno1.Substring(i, 1) <= "z" Then
                                    g.DrawString(seisuuno1.Substring(i, 1), fonttype3, Brushes.Black, gam + del, yy - 12 - 5 + 2)
                                    gam = gam + 14
                                Else
                                    g.DrawString(seisuuno1.Substring(i, 1), fonttype1, Brushes.Black, gam + del, yy - 12)
                                    gam = gam + 14
                                End If
                                If sa3n = 6 Then
                                    If seisuuno1.Substring(i, 1) = "+" Or seisuuno1.Substring(i, 1) = "-" Then
                                        oam = gam + 5 - 14
                                    End If
                                End If
                            Next

                            ' In this branch the overline covers ki characters, from the √ to the
                            ' end of the numerator, at 15 px each less 7. It is drawn whenever
                            ' the numerator holds a √.
                            If seisuuno1.IndexOf(ROOT) >= 0 Then
                                g.DrawLine(pen1b, sakix + del, yy - 12 + 1, sakix + del + 15 * ki - 7, yy - 12 + 1)
                            End If
                            ' Denominator characters sit at a fixed 15 px pitch from xx + ai + 5,
                            ' 23 px below the numerator row. Letters use fonttype3, and ^ and ~
                            ' become small 2 and 3.
                            For i = 0 To seisuuno2.Length - 1
                                If seisuuno2.Substring(i, 1) >= "a" And seisuuno2.Substring(i, 1) <= "z" Then
                                    g.DrawString(seisuuno2.Substring(i, 1), fonttype3, Brushes.Black, xx + ai + 5 + 15 * i, 23 + yy - 12 - 5 + 2)
                                ElseIf seisuuno2.Substring(i, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + ai + 5 + 5 + 15 * i, 23 + yy - 12 + 2)
                                ElseIf seisuuno2.Substring(i, 1) = "~" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + ai + 5 + 5 + 15 * i, 23 + yy - 12 + 2)
                                ElseIf seisuuno2.Substring(i, 1) = "ß" Then
                                    g.DrawString(ROOT, fonttype1, Brushes.Black, xx + ai + 5 + 15 * i, 23 + yy - 12 + 4)
                                    ruEiSuu = True
                                    ' ß and á draw a √ followed by a 10 px or 25 px overline that
                                    ' begins 25 px right of the √. They turn ruEiSuu on, so the
                                    ' following plain denominator characters drop 4 px for the
                                    ' rest of this call.
                                    g.DrawLine(pen1b, xx + ai + 15 + 15 * (i + 1), 25 + yy - 12 + 3, xx + ai + 15 + 15 * (i + 1) + 10, 25 + yy - 12 + 3)
                                ElseIf seisuuno2.Substring(i, 1) = "á" Then
                                    g.DrawString(ROOT, fonttype1, Brushes.Black, xx + ai + 5 + 15 * i, 23 + yy - 12 + 4)
                                    ruEiSuu = True
                                    g.DrawLine(pen1b, xx + ai + 15 + 15 * (i + 1), 25 + yy - 12 + 3, xx + ai + 15 + 15 * (i + 1) + 25, 25 + yy - 12 + 3)
                                Else
                                    If ruEiSuu = False Then
                                        g.DrawString(seisuuno2.Substring(i, 1), fonttype1, Brushes.Black, xx + ai + 5 + 15 * i, 23 + yy - 12)
                                    Else
                                        g.DrawString(seisuuno2.Substring(i, 1), fonttype1, Brushes.Black, xx + ai + 5 + 15 * i, 23 + yy - 12 + 4)
                                    End If
                                End If
                            Next
                            ' The bar follows the denominator's length: 13 px per character plus 5
                            ' gives haba, and the line runs 8 px past that. ai then advances by
                            ' haba + 12.
                            haba = seisuuno2.ToString.Length * 13 + 5
                            g.DrawLine(pen1b, xx + ai + 5, 25 + yy - 12, xx + ai + haba + 13, 25 + yy - 12)
                            ai = ai + haba + 7 + 5
                            aa = aa + seisuuno2.ToString.Length + 1
                        Else
                            ' Numerator at least as long: the denominator is shifted right by del,
                            ' plus syaa = 2 when the numerator holds a √. The bar is sized from
                            ' the numerator. For example, #35/4#: del = 7, the 4 is drawn at xx +
                            ' ai + 12, haba = 2 × 14 + 5 = 33, the bar runs from xx + ai + 5 to +
                            ' 40, and ai grows by 40. Equal lengths give del = 0.
                            del = (seisuuno1.ToString.Length - seisuuno2.ToString.Length) * 7
                            gam = xx + ai + 5
                            sa3n = 0
                            sa5 = 0
                            sa = 0
                            syaa = 0
                            oam = 0

                            For i = 0 To seisuuno1.Length - 1
                                If seisuuno1.Substring(i, 1) = ROOT Then
                                    g.DrawString(ROOT, fonttype1, Brushes.Black, gam, yy - 12)
                                    sa5 = gam + 15 + 5
                                    gam = gam + 15 + 2
                                    sa3n = 6
                                    syaa = 2
                                ElseIf seisuuno1.Substring(i, 1) = "Æ" Then
                                    g.DrawString("+", fonttype1, Brushes.Black, gam, yy - 12 - 2)
                                    g.DrawString("-", fonttype1, Brushes.Black, gam, yy - 12 + 8)
                                    gam = gam + 14
                                ElseIf seisuuno1.Substring(i, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, gam + 4, yy - 12)
                                    gam = gam + 10
                                ElseIf seisuuno1.Substring(i, 1) = "~" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, gam + 4, yy - 12)
                                    gam = gam + 10
                                ElseIf seisuuno1.Substring(i, 1) >= "a" And seisuuno1.Substring(i, 1) <= "z" Then
                                    g.DrawString(seisuuno1.Substring(i, 1), fonttype3, Brushes.Black, gam, yy - 12 - 5)
                                    gam = gam + 14
                                Else
                                    g.DrawString(seisuuno1.Substring(i, 1), fonttype1, Brushes.Black, gam, yy - 12)
                                    gam = gam + 14
                                End If
                                ' After a √, each + or - moves oam to 5 px right of that sign's
                                ' left edge, so oam ends at the last such sign.
                                If sa3n = 6 Then
                                    If seisuuno1.Substring(i, 1) = "+" Or seisuuno1.Substring(i, 1) = "-" Then
                                        oam = gam + 5 - 14
                                    End If
                                End If
                            Next
                            ' The overline starts at sa5 and stops at oam when a sign followed the
                            ' √, otherwise 5 px past the numerator. For example, #√3+1/2# from
                            ' gam0: sa5 = gam0 + 20, the 3 is at gam0 + 17, and the + at gam0 + 31
                            ' sets oam to gam0 + 36. The line covers only the 3.
                            If sa3n = 6 Then
                                sa = gam + 5
                                If sa > oam And oam > 0 Then
                                    g.DrawLine(pen1b, sa5, yy - 12 + 1, oam, yy - 12 + 1)
                                Else
                                    g.DrawLine(pen1b, sa5, yy - 12 + 1, sa, yy - 12 + 1)
                                End If
                            End If

                            For i = 0 To seisuuno2.Length - 1
                                If seisuuno2.Substring(i, 1) >= "a" And seisuuno2.Substring(i, 1) <= "z" Then
                                    g.DrawString(seisuuno2.Substring(i, 1), fonttype3, Brushes.Black, xx + ai + 5 + del + syaa + 15 * i, 23 + yy - 12 - 5 + 2)
                                ElseIf seisuuno2.Substring(i, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + ai + 5 + 5 + del + syaa + 15 * i, 23 + yy - 12 + 2)
                                ElseIf seisuuno2.Substring(i, 1) = "~" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + ai + 5 + 5 + del + syaa + 15 * i, 23 + yy - 12 + 2)
                                ElseIf seisuuno2.Substring(i, 1) = "ß" Then
                                    g.DrawString(ROOT, fonttype1, Brushes.Black, xx + ai + 5 + del + syaa + 15 * i, 23 + yy - 12 + 4)
                                    ruEiSuu = True
                                    g.DrawLine(pen1b, xx + ai + 15 + del + syaa + 15 * (i + 1), 25 + yy - 12 + 3, xx + ai + 15 + del + syaa + 15 * (i + 1) + 10, 25 + yy - 12 + 3)
                                ElseIf seisuuno2.Substring(i, 1) = "á" Then
                                    g.DrawString(ROOT, fonttype1, Brushes.Black, xx + ai + 5 + del + syaa + 15 * i, 23 + yy - 12 + 4)
                                    ruEiSuu = True
                                    g.DrawLine(pen1b, xx + ai + 15 + del + syaa + 15 * (i + 1), 25 + yy - 12 + 3, xx + ai + 15 + del + syaa + 15 * (i + 1) + 25, 25 + yy - 12 + 3)
                                Else
                                    If Not ruEiSuu Then
                                        g.DrawString(seisuuno2.Substring(i, 1), fonttype1, Brushes.Black, xx + ai + 5 + del + syaa + 15 * i, 23 + yy - 12)
                                    Else
                                        g.DrawString(seisuuno2.Substring(i, 1), fonttype1, Brushes.Black, xx + ai + 5 + del + syaa + 15 * i, 23 + yy - 12 + 4)
                                    End If
                                End If
                            Next
                            haba = seisuuno1.ToString.Length * 14 + 5
                            ' The bar is 14 px per numerator character plus 12, plus sa3n = 6 when
                            ' a √ is present. ai advances to the bar's end, so the next character
                            ' starts right after it.
                            g.DrawLine(pen1b, xx + ai + 5, 25 + yy - 12, xx + ai + haba + 7 + sa3n, 25 + yy - 12)
                            ai = ai + haba + 7 + 5 + sa3n - 5
                            aa = aa + seisuuno1.ToString.Length + 1
                        End If
                    End If
                End If
                '＿＿＿＿＿＿＿＿＿
            Else
                ' Other characters are drawn in fonttype1. One Shift_JIS byte counts as half width
                ' (14 px, one unit), ° advances 12 px and two units, and anything else is full
                ' width (28 px, two units).
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + ai, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then '英数字なら"1"
                    ai = ai + 14
                    aa = aa + 1
                ElseIf Strings.Left(st, 1) = "°" Then
                    ai = ai + 12
                    aa = aa + 2
                Else
                    ai = ai + 28
                    aa = aa + 2
                End If
            End If
            ' Wrapping is tested after every pass: aa reaching 2 × su, or ai passing 27 × su. With
            ' su = 20, the limits are 40 units or 540 px, and twenty kanji reach both at once (560
            ' px, 40 units). If the next character is a period or comma, it is drawn at the end of
            ' the current row and removed, with a space appended, so the mark stays on the row it
            ' follows.
            If aa >= su * 2 Or ai > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + ai, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                sn = ai
                aa = 0
                ' The next row starts 40 px lower at xx, and the unit count restarts.
                yy = yy + jj
                ai = 0

            End If

            ' Drops the character handled in this pass. After a token, this is its closing marker.
            st = st.Remove(0, 1)
        Next
        g22.Dispose()
        img22.Dispose()
    End Sub



    ''' <summary>
    ''' Variant of gyou2 for the same markup. Its branches draw through g3 onto img3. It has no Þ/Ý
    ''' flag, and its denominators take no √ markers.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim sakix As Integer
        Dim ki As Integer
        Dim ai, jj, aa, i, sa, del, oam, gam, syaa, sa5, sa3n, sn, sz, iti, isu, isu2, haba As Integer     'ai:文字の幅 ,jj:文字の高さ
        Dim seisuuno1 As String
        Dim seisuuno2 As String
        Dim seisuuno As String
        Dim seisuuno22 As String
        Dim seisuuno23 As String
        Const ROOT = "√"

        Dim img22 As New Bitmap(50, 100)
        Dim g22 As Graphics = Graphics.FromImage(img22)

        jj = 40
        yy = 12 + yy
        ai = 0
        aa = 0
        ' Same pass counting and space padding as gyou2: the loop bound is fixed at entry, and
        ' multi-character tokens pad st so later passes still find characters.
        For isu = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + ai, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    ai = ai + 22
                Else
                    ai = ai + 15
                End If
                aa = aa + 1

            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                sz = st.IndexOf("$")
                seisuuno22 = Strings.Left(st, sz)
                seisuuno = ""
                For iti = 1 To seisuuno22.Length + 2
                    seisuuno = seisuuno + " "
                Next
                st = st.Remove(0, sz) + seisuuno
                g3.DrawString(seisuuno22, fnti, Brushes.Black, xx + ai + 3, yy)
                ai = ai + seisuuno22.Length * 32
                aa = aa + seisuuno22.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ai + 3, yy - 12)
                ai = ai + 12
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ai + 3, yy - 12)
                ai = ai + 12
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ai + 3, yy)
                ai = ai + 12
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + ai + 3, yy)
                ai = ai + 12
                aa = aa + 1

            ElseIf Strings.Left(st, 1) = "Í" Then
                g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g22.DrawString("(", fonttype1, Brushes.Black, -7, 0)

                g3.DrawImage(img22, xx + ai + 5, yy - 12, 50, 200)

                ai = ai + 11
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g22.DrawString(")", fonttype1, Brushes.Black, -4, 0)

                g3.DrawImage(img22, xx + ai + 3, yy - 12, 50, 200)

                ai = ai + 14 - 5 + 3
                aa = aa + 1

            ElseIf Strings.Left(st, 1) = "Ú" Then
                g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g22.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                g3.DrawImage(img22, xx + ai + 5, yy - 12, 50, 200)

                ai = ai + 11
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g22.DrawString("}", fonttype1, Brushes.Black, -4, 0)

                g3.DrawImage(img22, xx + ai + 3, yy - 12, 50, 200)

                ai = ai + 14 - 5 + 3
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                sz = st.IndexOf("&")
                seisuuno22 = Strings.Left(st, sz)
                seisuuno = ""
                For iti = 1 To seisuuno22.Length + 2
                    seisuuno = seisuuno + " "
                Next
                st = st.Remove(0, sz) + seisuuno
                g3.DrawString(ROOT, fnt, Brushes.Black, xx + ai + 3, yy)

                ai = ai + 19
                aa = aa + 1

                seisuuno23 = seisuuno22
                For isu2 = 1 To seisuuno22.Length
                    ' Radicand letters use the fixed fntcc and other characters the fixed fnt, so
                    ' this root ignores the bold choice made in Form84_Load.
                    If Strings.Left(seisuuno23, 1) >= "a" And Strings.Left(seisuuno23, isu) < "{" Then
                        g3.DrawString(Strings.Left(seisuuno23, 1), fntcc, Brushes.Black, xx + ai, yy - 6 + 3)
                        If Strings.Left(seisuuno23, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            ai = ai + 18
                        Else
                            ai = ai + 18
                        End If
                        aa = aa + 1
                    ElseIf Strings.Left(seisuuno23, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + ai, yy)
                        ai = ai + 10
                        aa = aa + 1
                    ElseIf Strings.Left(seisuuno23, 1) >= "'" And Strings.Left(seisuuno23, 1) < ":" Then
                        g3.DrawString(Strings.Left(seisuuno23, 1), fnt, Brushes.Black, xx + ai, yy - 6 + 7)
                        ai = ai + 15
                        aa = aa + 1
                    Else
                        g3.DrawString(Strings.Left(seisuuno23, 1), fnt, Brushes.Black, xx + ai, yy - 6 + 7)
                        ai = ai + 23
                        aa = aa + 1

                    End If
                    seisuuno23 = seisuuno23.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + ai - seisuuno22.Length * 16 + 10, yy + 1, xx + ai + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                sz = st.IndexOf("@")
                seisuuno22 = Strings.Left(st, sz)
                seisuuno = ""
                For iti = 1 To seisuuno22.Length + 2
                    seisuuno = seisuuno + " "
                Next
                st = st.Remove(0, sz) + seisuuno
                g3.DrawString(seisuuno22, fonttype1, Brushes.Black, xx + ai + 3, yy)
                ai = ai + seisuuno22.Length * 16
                aa = aa + seisuuno22.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                sz = st.IndexOf("¢")
                seisuuno22 = Strings.Left(st, sz)
                seisuuno = ""
                For iti = 1 To seisuuno22.Length + 2
                    seisuuno = seisuuno + " "
                Next
                st = st.Remove(0, sz) + seisuuno
                g3.DrawString(seisuuno22, fonttype1, Brushes.Black, xx + ai + 3, yy)
                If seisuuno22.Length = 2 Then
                    g3.DrawArc(pen1b, xx + ai + 8, yy - 2, 24, 10, 185, 170)
                Else

                    g3.DrawArc(pen1b, xx + ai + 8, yy - 2, 36, 10, 185, 170)
                End If

                ai = ai + seisuuno22.Length * 16
                aa = aa + seisuuno22.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + ai + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + ai + 3, yy + 8)
                ai = ai + 17
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ai + 3, yy)
                ai = ai + 12
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ai + 3, yy - 12)
                ai = ai + 12
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ai + 3, yy - 12)
                ai = ai + 12
                aa = aa + 1

                '＋＿＿＿＿＿＿＿＿＿
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                sz = st.IndexOf("/")
                seisuuno1 = Strings.Left(st, sz)
                st = st.Remove(0, sz + 1) + "                   　  "
                sz = st.IndexOf("#")
                seisuuno2 = Strings.Left(st, sz)
                st = st.Remove(0, sz) + "                    　 "
                ai = ai + 2
                If seisuuno1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + ai, yy)
                    ai = ai + 15
                    aa = aa + 1
                Else
                    If seisuuno2 = "1" Then
                        g3.DrawString(seisuuno1, fonttype1, Brushes.Black, xx + ai, yy)
                        ai = ai + seisuuno1.Length * 15
                        aa = aa + (seisuuno1.ToString.Length)
                    Else
                        If seisuuno1.ToString.Length < seisuuno2.ToString.Length Then
                            del = (seisuuno2.ToString.Length - seisuuno1.ToString.Length) * 7
                            gam = xx + ai + 5
                            sa3n = 0
                            sa5 = 0
                            sa = 0
                            syaa = 0
                            oam = 0

                            For i = 0 To seisuuno1.Length - 1
                                If seisuuno1.Substring(i, 1) = ROOT Then
                                    g3.DrawString(ROOT, fonttype1, Brushes.Black, gam + del, yy - 12)
                                    sa5 = gam + 15 + 5
                                    gam = gam + 15 + 2
                                    sa3n = 6
                                    syaa = 2
                                    sakix = gam
                                    ki = seisuuno1.Length - seisuuno1.IndexOf(ROOT)
                                Else
                                    If seisuuno1.Substring(i, 1) = "Æ" Then
                                        g3.DrawString("+", fonttype1, Brushes.Black, gam + del, yy - 12 - 2)
                                        g3.DrawString("-", fonttype1, Brushes.Black, gam + del, yy - 12 + 8)
                                        gam = gam + 14
                                    Else
                                        If seisuuno1.Substring(i, 1) = "^" Then
                                            g3.DrawString("2", fonttype2, Brushes.Black, gam + del + 4, yy - 12)
                                            gam = gam + 10
                                        Else
                                            If seisuuno1.Substring(i, 1) >= "a" And seisuuno1.Substring(i, 1) <= "z" Then
                                                g3.DrawString(seisuuno1.Substring(i, 1), fonttype3, Brushes.Black, gam + del, yy - 12 - 5 + 2)
                                            Else
                                                g3.DrawString(seisuuno1.Substring(i, 1), fonttype1, Brushes.Black, gam + del, yy - 12)
                                            End If
                                            gam = gam + 14
                                        End If
                                    End If
                                    If sa3n = 6 Then
                                        If seisuuno1.Substring(i, 1) = "+" Or seisuuno1.Substring(i, 1) = "-" Then
                                            oam = gam + 5 - 14
                                        End If
                                    End If
                                End If
                            Next
                            If seisuuno1.IndexOf(ROOT) >= 0 Then
                                g3.DrawLine(pen1b, sakix + del, yy - 12 + 1, sakix + del + 15 * ki - 7, yy - 12 + 1)
                            End If

                            ' In this variant's shorter-numerator fraction, denominator characters
                            ' are either letters in fonttype3 or plain fonttype1 characters at a
                            ' 15 px pitch. A ^ or ~ here is printed as the character itself, not
                            ' as a small digit.
                            For i = 0 To seisuuno2.Length - 1
                                If seisuuno2.Substring(i, 1) >= "a" And seisuuno2.Substring(i, 1) <= "z" Then
                                    g3.DrawString(seisuuno2.Substring(i, 1), fonttype3, Brushes.Black, xx + ai + 5 + 15 * i, 23 + yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(seisuuno2.Substring(i, 1), fonttype1, Brushes.Black, xx + ai + 5 + 15 * i, 23 + yy - 12)
                                End If
                            Next
                            haba = seisuuno2.ToString.Length * 13 + 5
                            g3.DrawLine(pen1b, xx + ai + 5, 25 + yy - 12, xx + ai + haba + 13, 25 + yy - 12)
                            ai = ai + haba + 7 + 5
                            aa = aa + seisuuno2.ToString.Length + 1
                        Else
                            del = (seisuuno1.ToString.Length - seisuuno2.ToString.Length) * 7
                            gam = xx + ai + 5
                            sa3n = 0
                            sa5 = 0
                            sa = 0
                            syaa = 0
                            oam = 0

                            For i = 0 To seisuuno1.Length - 1
                                If seisuuno1.Substring(i, 1) = ROOT Then
                                    g3.DrawString(ROOT, fonttype1, Brushes.Black, gam, yy - 12)
                                    sa5 = gam + 15 + 5
                                    gam = gam + 15 + 2
                                    sa3n = 6
                                    syaa = 2
                                Else
                                    If seisuuno1.Substring(i, 1) = "Æ" Then
                                        g3.DrawString("+", fonttype1, Brushes.Black, gam, yy - 12 - 2)
                                        g3.DrawString("-", fonttype1, Brushes.Black, gam, yy - 12 + 8)
                                        gam = gam + 14
                                    Else
                                        If seisuuno1.Substring(i, 1) = "^" Then
                                            g3.DrawString("2", fonttype2, Brushes.Black, gam + 4, yy - 12)
                                            gam = gam + 10
                                        Else
                                            If seisuuno1.Substring(i, 1) >= "a" And seisuuno1.Substring(i, 1) <= "z" Then
                                                g3.DrawString(seisuuno1.Substring(i, 1), fonttype3, Brushes.Black, gam, yy - 12 - 5 + 2)
                                            Else
                                                g3.DrawString(seisuuno1.Substring(i, 1), fonttype1, Brushes.Black, gam, yy - 12)
                                            End If
                                            gam = gam + 14
                                        End If
                                    End If
                                    If sa3n = 6 Then
                                        If seisuuno1.Substring(i, 1) = "+" Or seisuuno1.Substring(i, 1) = "-" Then
                                            oam = gam + 5 - 14
                                        End If
                                    End If
                                End If
                            Next
                            If sa3n = 6 Then
                                sa = gam + 5
                                If sa > oam And oam > 0 Then

                                    g3.DrawLine(pen1b, sa5, yy - 12 + 1, oam, yy - 12 + 1)
                                Else
                                    g3.DrawLine(pen1b, sa5, yy - 12 + 1, sa, yy - 12 + 1)

                                End If
                            End If
                            For i = 0 To seisuuno2.Length - 1
                                If seisuuno2.Substring(i, 1) >= "a" And seisuuno2.Substring(i, 1) <= "z" Then
                                    g3.DrawString(seisuuno2.Substring(i, 1), fonttype3, Brushes.Black, xx + ai + 5 + del + syaa + 15 * i, 23 + yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(seisuuno2.Substring(i, 1), fonttype1, Brushes.Black, xx + ai + 5 + del + syaa + 15 * i, 23 + yy - 12)
                                End If
                            Next
                            haba = seisuuno1.ToString.Length * 14 + 5
                            g3.DrawLine(pen1b, xx + ai + 5, 25 + yy - 12, xx + ai + haba + 7 + sa3n, 25 + yy - 12)
                            ai = ai + haba + 7 + 5 + sa3n - 5
                            aa = aa + seisuuno1.ToString.Length + 1

                        End If
                    End If
                End If
                '＿＿＿＿＿＿＿＿＿
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + ai, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then '英数字なら"1"
                    ai = ai + 14
                    aa = aa + 1
                ElseIf Strings.Left(st, 1) = "°" Then
                    ai = ai + 12
                    aa = aa + 2
                Else
                    ai = ai + 28
                    aa = aa + 2
                End If
            End If
            ' Same wrap rule as gyou2: 2 × su units or 27 × su px. A following period or comma is
            ' kept on the finished row.
            If aa >= su * 2 Or ai > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + ai, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                sn = ai
                aa = 0
                yy = yy + jj
                ai = 0

            End If
            st = st.Remove(0, 1)
        Next
        g22.Dispose()
        img22.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the x offset, within its row, of the last top-level "=" in st, as gyou2 would place
    ''' it. It runs gyou2's parsing, advances and wrapping, but draws nothing on img, and returns 0
    ''' when there is no "=". Only st and su affect the result. For example, "x=3" gives 15 and
    ''' "2x=6" gives 29, so drawing the second row 14 px further left lines up the two = signs.
    ''' </summary>
    Function GyouIti(xx As Integer, yy As Integer, st As String, su As Integer) As Integer
        Dim ai, jj, aa, i, sa, del, oam, gam, syaa, sakix, sa5, sa3n, sn, sz, iti, isu, isu2, haba As Integer     'ai:文字の幅 ,jj:文字の高さ
        Dim kotae As Integer
        Dim seisuuno1 As String
        Dim seisuuno2 As String
        Dim seisuuno As String
        Dim seisuuno22 As String
        Dim seisuuno23 As String
        Dim ruEiSuu As Boolean
        Const ROOT = "√"

        Dim img22 As New Bitmap(50, 100)
        Dim g22 As Graphics = Graphics.FromImage(img22)

        jj = 40
        yy = 12 + yy
        ai = 0
        aa = 0
        Dim ki As Integer
        ki = 0
        ' The pass count, space padding and token cuts match gyou2 exactly, so each advance lands
        ' where gyou2 would draw.
        For isu = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                ruEiSuu = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                ruEiSuu = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, isu) < "{" Then

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    ai = ai + 22
                Else
                    ai = ai + 15
                End If
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "=" Then
                ' "=" records the offset here, then advances 14 px as in gyou2.
                kotae = ai
                ai = ai + 14
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                sz = st.IndexOf("$")
                seisuuno22 = Strings.Left(st, sz)
                seisuuno = ""
                For iti = 1 To seisuuno22.Length + 2
                    seisuuno = seisuuno + " "
                Next
                st = st.Remove(0, sz) + seisuuno
                ai = ai + seisuuno22.Length * 32
                aa = aa + seisuuno22.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ai = ai + 12
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                ai = ai + 12
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ai = ai + 12
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                ai = ai + 12
                aa = aa + 1

            ElseIf Strings.Left(st, 1) = "Í" Then
                g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g22.DrawString("(", fonttype1, Brushes.Black, -7, 0)

                ai = ai + 11
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g22.DrawString(")", fonttype1, Brushes.Black, -4, 0)

                ai = ai + 14 - 5 + 3
                aa = aa + 1

            ElseIf Strings.Left(st, 1) = "Ú" Then
                g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g22.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                ai = ai + 11
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g22.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g22.DrawString("}", fonttype1, Brushes.Black, -4, 0)

                ai = ai + 14 - 5 + 3
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                sz = st.IndexOf("&")
                seisuuno22 = Strings.Left(st, sz)
                seisuuno = ""
                For iti = 1 To seisuuno22.Length + 2
                    seisuuno = seisuuno + " "
                Next
                st = st.Remove(0, sz) + seisuuno

                ai = ai + 19
                aa = aa + 1

                seisuuno23 = seisuuno22
                For isu2 = 1 To seisuuno22.Length
                    If Strings.Left(seisuuno23, 1) >= "a" And Strings.Left(seisuuno23, isu) < "{" Then
                        If Strings.Left(seisuuno23, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            ai = ai + 18
                        Else
                            ai = ai + 18
                        End If
                        aa = aa + 1
                    ElseIf Strings.Left(seisuuno23, 1) = "^" Then
                        ai = ai + 10
                        aa = aa + 1
                    ElseIf Strings.Left(seisuuno23, 1) >= "'" And Strings.Left(seisuuno23, 1) < ":" Then
                        ai = ai + 15
                        aa = aa + 1
                    Else
                        ai = ai + 23
                        aa = aa + 1

                    End If
                    seisuuno23 = seisuuno23.Remove(0, 1)
                Next

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                sz = st.IndexOf("@")
                seisuuno22 = Strings.Left(st, sz)
                seisuuno = ""
                For iti = 1 To seisuuno22.Length + 2
                    seisuuno = seisuuno + " "
                Next
                st = st.Remove(0, sz) + seisuuno
                ai = ai + seisuuno22.Length * 16
                aa = aa + seisuuno22.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                sz = st.IndexOf("¢")
                seisuuno22 = Strings.Left(st, sz)
                seisuuno = ""
                For iti = 1 To seisuuno22.Length + 2
                    seisuuno = seisuuno + " "
                Next
                st = st.Remove(0, sz) + seisuuno
                If seisuuno22.Length = 2 Then
                Else
                End If
                ai = ai + seisuuno22.Length * 16
                aa = aa + seisuuno22.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ai = ai + 17
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ai = ai + 12
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ai = ai + 12
                aa = aa + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                ai = ai + 12
                aa = aa + 1

                '＋＿＿＿＿＿＿＿＿＿
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                sz = st.IndexOf("/")
                seisuuno1 = Strings.Left(st, sz)
                st = st.Remove(0, sz + 1) + "                   　  "
                sz = st.IndexOf("#")
                seisuuno2 = Strings.Left(st, sz)
                st = st.Remove(0, sz) + "                    　 "
                ai = ai + 2
                If seisuuno1 = "0" Then

                    ai = ai + 15
                    aa = aa + 1
                Else
                    If seisuuno2 = "1" Then

                        ai = ai + seisuuno1.Length * 15
                        aa = aa + (seisuuno1.ToString.Length)
                    Else
                        If seisuuno1.ToString.Length < seisuuno2.ToString.Length Then
                            del = (seisuuno2.ToString.Length - seisuuno1.ToString.Length) * 7
                            gam = xx + ai + 5
                            sa3n = 0
                            sa5 = 0
                            sa = 0
                            syaa = 0
                            oam = 0

                            For i = 0 To seisuuno1.Length - 1
                                If seisuuno1.Substring(i, 1) = ROOT Then
                                    sa5 = gam + 15 + 5
                                    gam = gam + 15 + 2
                                    sa3n = 6
                                    syaa = 2
                                    sakix = gam
                                    ki = seisuuno1.Length - seisuuno1.IndexOf(ROOT)
                                Else
                                    If seisuuno1.Substring(i, 1) = "Æ" Then
                                        gam = gam + 14
                                    Else
                                        If seisuuno1.Substring(i, 1) = "^" Then
                                            gam = gam + 10
                                        Else
                                            If seisuuno1.Substring(i, 1) >= "a" And seisuuno1.Substring(i, 1) <= "z" Then
                                            Else
                                            End If
                                            gam = gam + 14
                                        End If
                                    End If
                                    If sa3n = 6 Then
                                        If seisuuno1.Substring(i, 1) = "+" Or seisuuno1.Substring(i, 1) = "-" Then
                                            oam = gam + 5 - 14
                                        End If
                                    End If
                                End If
                            Next

                            If seisuuno1.IndexOf(ROOT) > 0 Then
                            End If
                            For i = 0 To seisuuno2.Length - 1
                                If seisuuno2.Substring(i, 1) >= "a" And seisuuno2.Substring(i, 1) <= "z" Then
                                ElseIf seisuuno2.Substring(i, 1) = "^" Then
                                ElseIf seisuuno2.Substring(i, 1) = "ß" Then
                                    ruEiSuu = True
                                ElseIf seisuuno2.Substring(i, 1) = "á" Then
                                    ruEiSuu = True
                                Else
                                    If ruEiSuu = False Then
                                    Else
                                    End If
                                End If
                            Next
                            haba = seisuuno2.ToString.Length * 13 + 5
                            ai = ai + haba + 7 + 5
                            aa = aa + seisuuno2.ToString.Length + 1
                        Else
                            del = (seisuuno1.ToString.Length - seisuuno2.ToString.Length) * 7
                            gam = xx + ai + 5
                            sa3n = 0
                            sa5 = 0
                            sa = 0
                            syaa = 0
                            oam = 0

                            For i = 0 To seisuuno1.Length - 1
                                If seisuuno1.Substring(i, 1) = ROOT Then
                                    sa5 = gam + 15 + 5
                                    gam = gam + 15 + 2
                                    sa3n = 6
                                    syaa = 2
                                Else
                                    If seisuuno1.Substring(i, 1) = "Æ" Then
                                        gam = gam + 14
                                    Else
                                        If seisuuno1.Substring(i, 1) = "^" Then
                                            gam = gam + 10
                                        Else
                                            If seisuuno1.Substring(i, 1) >= "a" And seisuuno1.Substring(i, 1) <= "z" Then
                                            Else
                                            End If
                                            gam = gam + 14
                                        End If
                                    End If
                                    If sa3n = 6 Then
                                        If seisuuno1.Substring(i, 1) = "+" Or seisuuno1.Substring(i, 1) = "-" Then
                                            oam = gam + 5 - 14
                                        End If
                                    End If
                                End If
                            Next
                            If sa3n = 6 Then
                                sa = gam + 5
                                If sa > oam And oam > 0 Then
                                Else
                                End If
                            End If
                            For i = 0 To seisuuno2.Length - 1
                                If seisuuno2.Substring(i, 1) >= "a" And seisuuno2.Substring(i, 1) <= "z" Then
                                ElseIf seisuuno2.Substring(i, 1) = "^" Then
                                ElseIf seisuuno2.Substring(i, 1) = "ß" Then
                                    ruEiSuu = True
                                ElseIf seisuuno2.Substring(i, 1) = "á" Then
                                    ruEiSuu = True
                                Else
                                    If ruEiSuu = False Then
                                    Else
                                    End If
                                End If
                            Next
                            haba = seisuuno1.ToString.Length * 14 + 5
                            ai = ai + haba + 7 + 5 + sa3n - 5
                            aa = aa + seisuuno1.ToString.Length + 1

                        End If
                    End If
                End If
                '＿＿＿＿＿＿＿＿＿
            Else
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then '英数字なら"1"
                    ai = ai + 14
                    aa = aa + 1
                ElseIf Strings.Left(st, 1) = "°" Then
                    ai = ai + 12
                    aa = aa + 2
                Else
                    ai = ai + 28
                    aa = aa + 2
                End If
            End If
            ' A wrap resets ai, so an "=" after a wrap is measured from the start of its own row.
            If aa >= su * 2 Or ai > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                sn = ai
                aa = 0
                yy = yy + jj
                ai = 0

            End If

            st = st.Remove(0, 1)
        Next
        g22.Dispose()
        img22.Dispose()
        Return kotae
    End Function


    ''' <summary>
    ''' Builds the whole sheet on img. It copies Form81's data, draws the titles, then draws the
    ''' layout chosen by moniti(1). Each layout block draws the question half with ya = 0 and the
    ''' answer half with ya = 1040. Finally img is shown in PictureBox1. Every input is read from
    ''' Form81's default instance.
    ''' </summary>
    Private Sub Form84_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' RadioButton1 selects the bold set. The fonttype fields must be set here, before any
        ' gyou2 or GyouIti call, because they draw with them.
        If Form81.RadioButton1.Checked = True Then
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

        Dim i As Integer
        Dim sx, sz As Integer
        Dim seiSs1, seiSk, seiss, seiskk, seiss2, seiskk2, seisuuno22, seisuuno23, seisuuno24, seisuuno25, seiskota1, seisuuK1, seisuuK2, seisuuK3, seisuuK4, seisuuK5, seisuuK6 As String
        ' Indexes 0 to 100 are copied. If Form81 leaves an entry as Nothing, gyou2 would throw at
        ' st.Length when given it.
        For i = 0 To 100
            mondai(i) = Form81.mondai(i)
            moniti(i) = Form81.moniti(i)
            monstkota(i) = Form81.monstkota(i)
            monkotas(i) = Form81.monkotas(i)
        Next
        ' Patterns 2 and 22 are drawn with layout 1.
        If moniti(1) = 2 Or moniti(1) = 22 Then
            moniti(1) = 1
        End If

        ' A new Bitmap starts fully transparent, so img is painted white before anything is drawn
        ' on it.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' The top title is "小テスト" plus TextBox1 at x 190 when RadioButton40 is checked, otherwise
        ' TextBox2 at x 100.
        If Form81.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form81.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form81.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        ' RadioButton3 adds a name line in a 550×60 box at the top right, from x 740 to 1290. The
        ' answer half repeats it 1040 px lower.
        If Form81.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)

            g.DrawRectangle(pen1b, 740, 30, 550, 60)


        End If
        Dim ya As Integer
        Dim gaa As Integer
        ' ya is the vertical offset of the half being drawn: 0 for questions, 1040 for answers.
        ' gaa indents layout 1's answer rows by 70 px.
        ya = 1040
        gaa = 70
        If Form81.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form81.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + ya)

        Else
            g.DrawString(Form81.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + ya)
        End If
        If Form81.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + ya)

            g.DrawRectangle(pen1b, 740, 30 + ya, 550, 60)
        End If


        Dim ss As Integer
        ' Questions sit in a 2×2 grid. Odd ss go in the left column at x 0 and even ss at x 650.
        ' ss 1 and 2 share y 180, and ss 3 and 4 share y 560 (ss = 3 gives 190 × 3 + 190 - 200 =
        ' 560; ss = 4 gives 190 × 4 - 200 = 560). The label is "(" plus the full-width digit plus
        ' ")".
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20) '単元名1

            ' The question half wraps at su = 30 and the answer half at su = 35, so a long
            ' question can break at different points in the two halves.
            For ss = 1 To 4
                If ss Mod 2 = 0 Then
                    gyou2(650, 190 * ss - 200, "(" + StrConv(ss.ToString, vbWide) + ")" + "  " + mondai(ss + 6), 30)
                Else
                    gyou2(0, 190 * ss + 190 - 200, "(" + StrConv(ss.ToString, vbWide) + ")" + "  " + mondai(ss + 6), 30)
                End If
            Next
        End If
        If moniti(1) = 1 Then
            gyou2(0, 90 + ya, mondai(0), 20) '単元名1

            For ss = 1 To 4
                If ss Mod 2 = 0 Then
                    gyou2(650, 190 * ss + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")" + "  " + mondai(ss + 6), 35)

                    ' Up to three answer rows follow, 50, 100 and 150 px below the question, each
                    ' prefixed with "=" and indented by gaa. An empty entry is skipped but keeps
                    ' its row. In VB, Nothing compares equal to "", so Nothing entries are skipped
                    ' too.
                    If monstkota(ss + 6) <> "" Then
                        gyou2(gaa + 650, 190 * ss + ya - 200 + 50, "=" + monstkota(ss + 6), 35) 'ア
                    End If
                    If monstkota(ss + 10 + 6) <> "" Then
                        gyou2(gaa + 650, 190 * ss + ya + 50 - 200 + 50, "=" + monstkota(ss + 10 + 6), 35)
                    End If
                    If monstkota(ss + 20 + 6) <> "" Then
                        gyou2(gaa + 650, 190 * ss + ya + 100 - 200 + 50, "=" + monstkota(ss + 20 + 6), 35)
                    End If
                Else
                    gyou2(0, 190 * ss + 190 + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")" + "  " + mondai(ss + 6), 35)

                    If monstkota(ss + 6) <> "" Then
                        gyou2(gaa, 190 * ss + 190 + ya - 200 + 50, "=" + monstkota(ss + 6), 35)
                    End If
                    If monstkota(ss + 10 + 6) <> "" Then
                        gyou2(gaa, 190 * ss + 190 + ya + 50 - 200 + 50, "=" + monstkota(ss + 10 + 6), 35)
                    End If
                    If monstkota(ss + 20 + 6) <> "" Then
                        gyou2(gaa, 190 * ss + 190 + ya + 100 - 200 + 50, "=" + monstkota(ss + 20 + 6), 35)
                    End If
                End If
            Next
        End If

        ' Reset, because layout 1's block left ya at 1040 and gaa at 70.
        ya = 0
        gaa = 0
        Dim ggaa As Integer
        Dim ggaa2 As Integer
        Dim ggaa3 As Integer
        ' ggaa3 makes layout 4's rule 30 px longer when moniti(10) is 3.
        If moniti(10) = 3 Then
            ggaa3 = 30
        Else
            ggaa3 = 0
        End If


        ' Each question splits at the first two \ of mondai(ss + 6). The first part goes at x +
        ' 140 on the label row, the second at x + 100 and the third at x + 140 on the row 30 px
        ' lower. A 180 px rule sits 72 px below the label. Both \ are required: a missing one
        ' gives sx = -1, and Substring throws.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20) '単元名1

            For ss = 1 To 4
                seiSs1 = ""
                seiSk = ""
                seiskota1 = ""
                seisuuK1 = mondai(ss + 6)
                sx = seisuuK1.IndexOf("\")
                seiSs1 = seisuuK1.Substring(0, sx)
                seisuuK1 = seisuuK1.Substring(sx + 1)
                sx = seisuuK1.IndexOf("\")
                seiSk = seisuuK1.Substring(0, sx)
                seiskota1 = seisuuK1.Substring(sx + 1)


                If ss Mod 2 = 0 Then

                    gyou2(650 + gaa, 190 * ss + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")", 35)
                    gyou2(650 + gaa + 100, 190 * ss + ya - 200 + 30, seiSk, 15)
                    gyou2(650 + gaa + 100 + 40, 190 * ss + ya - 200, seiSs1, 15)
                    gyou2(650 + gaa + 100 + 40, 190 * ss + ya - 200 + 30, seiskota1, 15)

                    g.DrawLine(pen1b, 650 + gaa + 100, 190 * ss + ya - 200 + 72, 650 + gaa + 100 + 180 + ggaa3, 190 * ss + ya - 200 + 72)
                Else
                    gyou2(0 + gaa, 190 * ss + 190 + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")", 35)
                    gyou2(100 + gaa, 190 * ss + 190 - 200 + ya + 30, seiSk, 15)
                    gyou2(100 + gaa + 40, 190 * ss + 190 - 200 + ya, seiSs1, 15)
                    gyou2(100 + gaa + 40, 190 * ss + 190 - 200 + ya + 30, seiskota1, 15)

                    g.DrawLine(pen1b, 100 + gaa, 190 * ss + ya + 190 - 200 + 72, 100 + gaa + 180 + ggaa3, 190 * ss + ya + 190 - 200 + 72)
                End If
            Next
        End If
        ya = 1040
        ' The answer half of layout 4 uses the same positions, 1040 px lower.
        gaa = 0
        If moniti(1) = 4 Then
            gyou2(0, 90 + ya, mondai(0), 20) '単元名1

            For ss = 1 To 4
                seiSs1 = ""
                seiSk = ""
                seiskota1 = ""
                seisuuK1 = mondai(ss + 6)
                sx = seisuuK1.IndexOf("\")
                seiSs1 = seisuuK1.Substring(0, sx)
                seisuuK1 = seisuuK1.Substring(sx + 1)
                sx = seisuuK1.IndexOf("\")
                seiSk = seisuuK1.Substring(0, sx)
                seiskota1 = seisuuK1.Substring(sx + 1)


                If ss Mod 2 = 0 Then

                    gyou2(650 + gaa, 190 * ss + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")", 35)
                    gyou2(650 + gaa + 100, 190 * ss + ya - 200 + 30, seiSk, 15)
                    gyou2(650 + gaa + 100 + 40, 190 * ss + ya - 200, seiSs1, 15)
                    gyou2(650 + gaa + 100 + 40, 190 * ss + ya - 200 + 30, seiskota1, 15)
                    g.DrawLine(pen1b, 650 + gaa + 100, 190 * ss + ya - 200 + 72, 650 + gaa + 100 + 180 + ggaa3, 190 * ss + ya - 200 + 72)
                    ' monkotas(ss + 6) goes under the rule. gyou2 adds 12 to y, so its text starts
                    ' at +72, the rule's own y.
                    gyou2(650 + gaa + 100 + 40, 190 * ss + ya - 200 + 60, monkotas(ss + 6), 15)
                Else
                    gyou2(0 + gaa, 190 * ss + 190 + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")", 35)
                    gyou2(100 + gaa, 190 * ss + 190 - 200 + ya + 30, seiSk, 15)
                    gyou2(100 + gaa + 40, 190 * ss + 190 - 200 + ya, seiSs1, 15)
                    gyou2(100 + gaa + 40, 190 * ss + 190 - 200 + ya + 30, seiskota1, 15)
                    g.DrawLine(pen1b, 100 + gaa, 190 * ss + ya + 190 - 200 + 72, 100 + gaa + 180 + ggaa3, 190 * ss + ya + 190 - 200 + 72)
                    gyou2(100 + gaa + 40, 190 * ss + ya + 190 - 200 + 60, monkotas(ss + 6), 15)
                End If
            Next
        End If

        ggaa = 0
        ggaa2 = 20
        ' ya returns to 0 because layout 4's answer block left it at 1040.
        ya = 0

        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20) '単元名1

            For ss = 1 To 4
                If ss Mod 2 = 0 Then
                    gyou2(650, 190 * ss + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")" + "  " + mondai(ss + 6), 30)
                Else
                    gyou2(0, 190 * ss + 190 + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")" + "  " + mondai(ss + 6), 30)
                End If
            Next
        End If
        ' gaa is how far right of the question's x layout 3's answer rows start: 300 px, or 350
        ' and 420 when moniti(2) is 2 and 3. The moniti(2) tests do not check the layout, so they
        ' also set gaa for layouts 5, 6 and 7, where it is otherwise 0.
        ya = 1040
        If moniti(1) = 3 Then
            gaa = 300
        End If
        If moniti(2) = 2 Then
            gaa = 350
        End If
        If moniti(2) = 3 Then
            gaa = 420
        End If
        If moniti(1) = 3 Then
            gyou2(0, 90 + ya, mondai(0), 20) '単元名1

            For ss = 1 To 4
                If ss Mod 2 = 0 Then
                    gyou2(650, 190 * ss + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")" + "  " + mondai(ss + 6), 35)

                    If monstkota(ss + 6) <> "" Then
                        ' The first answer line sits on the question's own row, gaa px to the
                        ' right. Lines from monstkota(ss + 10 + 6) and (ss + 20 + 6) follow 50 and 100 px
                        ' lower.
                        gyou2(gaa + 650, 190 * ss + ya - 200, monstkota(ss + 6), 35) 'ア
                        ' ggaa is the offset of the first row's "=". Each later row is drawn at
                        ' gaa + 650 + ggaa - ggaa2, so its own "=" falls under the first. For
                        ' example, "x=3" gives 15 and "2x=6" gives 29, so the second row starts 14
                        ' px left.
                        ggaa = GyouIti(gaa + 650, 190 * ss + ya - 200, monstkota(ss + 6), 35)
                    End If
                    If monstkota(ss + 10 + 6) <> "" Then
                        ' GyouIti receives the first row's coordinates, but only the string and su
                        ' change what it returns.
                        ggaa2 = GyouIti(gaa + 650, 190 * ss + ya - 200, monstkota(ss + 10 + 6), 35)

                        gyou2(gaa + 650 + ggaa - ggaa2, 190 * ss + ya - 200 + 50, monstkota(ss + 10 + 6), 35)
                    End If
                    If monstkota(ss + 20 + 6) <> "" Then
                        ggaa2 = GyouIti(gaa + 650, 190 * ss + ya - 200, monstkota(ss + 20 + 6), 35)

                        gyou2(gaa + 650 + ggaa - ggaa2, 190 * ss + ya - 200 + 100, monstkota(ss + 20 + 6), 35)
                    End If
                Else
                    gyou2(0, 190 * ss + 190 + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")" + "  " + mondai(ss + 6), 35)

                    ' When monstkota(ss + 6) is empty, ggaa keeps the value from the previous
                    ' question, or 0 before the first.
                    If monstkota(ss + 6) <> "" Then
                        gyou2(gaa, 190 * ss + 190 + ya - 200, monstkota(ss + 6), 35)
                        ggaa = GyouIti(gaa, 190 * ss + 190 + ya - 200, monstkota(ss + 6), 35)
                    End If
                    If monstkota(ss + 10 + 6) <> "" Then
                        ggaa2 = GyouIti(gaa, 190 * ss + 190 + ya - 200, monstkota(ss + 10 + 6), 35)
                        gyou2(gaa + ggaa - ggaa2, 190 * ss + 190 + ya - 200 + 50, monstkota(ss + 10 + 6), 35)
                    End If
                    If monstkota(ss + 20 + 6) <> "" Then
                        ggaa2 = GyouIti(gaa, 190 * ss + 190 + ya - 200, monstkota(ss + 20 + 6), 35)
                        gyou2(gaa + ggaa - ggaa2, 190 * ss + 190 + ya - 200 + 100, monstkota(ss + 20 + 6), 35)
                    End If
                End If
            Next
        End If

        'question5
        ya = 0
        ' Layout 5 labels each question and draws mondai(ss + 6), split at its first \, as two
        ' rows 55 px apart joined by a 150 px brace at x + 70. The text starts at x + 86 + gaa.
        ' Without a \, IndexOf returns -1 and Substring(0, -1) throws.
        If moniti(1) = 5 Then
            gyou2(0, 90 + ya, mondai(0), 25) '単元名1

            For ss = 1 To 4
                seisuuK1 = mondai(ss + 6)
                sz = seisuuK1.IndexOf("\")
                seisuuK2 = seisuuK1.Substring(0, sz)
                seisuuK3 = seisuuK1.Substring(sz + 1)

                If ss Mod 2 = 0 Then
                    If ss = 10 Then
                        gyou2(650, 190 * ss + ya - 200, "(10)", 35)
                    Else
                        gyou2(650, 190 * ss + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")", 35)
                    End If
                    gkakko(650 + 70, 190 * ss + ya - 200 + 20 - 10, 150)
                    gyou2(86 + gaa + 650, 190 * ss + ya - 200, seisuuK2, 20) 'ア
                    gyou2(86 + gaa + 650, 190 * ss + ya - 200 + 55, seisuuK3, 20)
                Else
                    gyou2(0, 190 * ss + 190 + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")", 35)
                    gkakko(70, 190 * ss + 190 + ya - 200 + 20 - 10, 150)
                    gyou2(86 + gaa, 190 * ss + 190 + ya - 200, seisuuK2, 20)

                    gyou2(86 + gaa, 190 * ss + 190 + ya - 200 + 55, seisuuK3, 20)

                End If
            Next
            ' The answer half repeats the question rows at ya = 1040 and adds the worked answer to
            ' their right.
            ya = 1040
            gyou2(0, 90 + ya, mondai(0), 25) '単元名1

            For ss = 1 To 4
                seisuuK1 = mondai(ss + 6)
                sz = seisuuK1.IndexOf("\")
                seisuuK2 = seisuuK1.Substring(0, sz)
                seisuuK3 = seisuuK1.Substring(sz + 1)

                ' monkotas(ss + 6) holds two parts split at \, printed as "first,second" 210 px down.
                seisuuK1 = monkotas(ss + 6)
                sz = seisuuK1.IndexOf("\")
                seisuuK4 = seisuuK1.Substring(0, sz)
                seisuuK5 = seisuuK1.Substring(sz + 1)

                ' monstkota(ss + 6) needs at least four \ separators. The first four fields are placed
                ' around the rule at +70. The rest is drawn at +90 only when it differs from the
                ' fourth field with its spaces trimmed.
                seisuuK1 = monstkota(ss + 6)
                sz = seisuuK1.IndexOf("\")
                seiss = seisuuK1.Substring(0, sz)
                seisuuK1 = seisuuK1.Substring(sz + 1)

                sz = seisuuK1.IndexOf("\")
                seiskk = seisuuK1.Substring(0, sz)
                seisuuK1 = seisuuK1.Substring(sz + 1)

                sz = seisuuK1.IndexOf("\")
                seisuuno22 = seisuuK1.Substring(0, sz)
                seisuuK1 = seisuuK1.Substring(sz + 1)

                sz = seisuuK1.IndexOf("\")
                seiskota1 = seisuuK1.Substring(0, sz)
                seisuuK1 = seisuuK1.Substring(sz + 1)
                If ss Mod 2 = 0 Then
                    If ss = 10 Then
                        gyou2(650, 190 * ss + ya - 200, "(10)", 35)
                    Else
                        gyou2(650, 190 * ss + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")", 35)
                    End If
                    gkakko(650 + 70, 190 * ss + ya - 200 + 20 - 10, 150)
                    gyou2(86 + gaa + 650, 190 * ss + ya - 200, seisuuK2, 20) 'ア
                    gyou2(86 + gaa + 650, 190 * ss + ya - 200 + 55, seisuuK3, 20)
                    ' The monkotas pair goes 210 px below the label and 400 px right of where the
                    ' question rows start. The right column reaches the same offset as 350 + 50.
                    gyou2(86 + gaa + 650 + 350 + 50, 190 * ss + ya - 200 + 210, seisuuK4 + "," + seisuuK5, 20)

                    ' Positions from the question text's start: the first field at +220 on the
                    ' label row, the third at +220 and the second at +200 on the row 30 px down,
                    ' and the fourth at +220 on the row 60 px down. gyou2 draws that row from +72,
                    ' just under the rule at +70.
                    gyou2(86 + gaa + 650 + 220, 190 * ss + ya - 200, seiss, 20) 'ア
                    gyou2(86 + gaa + 650 + 220, 190 * ss + ya - 200 + 30, seisuuno22, 20)
                    gyou2(86 + gaa + 650 + 200, 190 * ss + ya - 200 + 30, seiskk, 20)

                    gyou2(86 + gaa + 650 + 220, 190 * ss + ya - 200 + 60, seiskota1, 20)
                    ' Only the fourth field is trimmed, so a fourth field " 5" with remainder "5"
                    ' compares equal and the remainder is not drawn.
                    If seiskota1.Trim <> seisuuK1 Then
                        gyou2(86 + gaa + 650 + 250 + 70, 190 * ss + ya - 200 + 90, seisuuK1, 20)
                    End If
                    ' monstkota(ss + 10 + 6) and (ss + 20 + 6) add two more answer rows, at +120 and +150.
                    gyou2(86 + gaa + 650 + 250, 190 * ss + ya - 200 + 120, monstkota(ss + 10 + 6), 20)
                    gyou2(86 + gaa + 650 + 250 + 70, 190 * ss + ya - 200 + 150, monstkota(ss + 20 + 6), 20)

                    ' The rule runs 200 px, from +200 to +400 of the question text's start.
                    g.DrawLine(pen1b, 86 + gaa + 650 + 200, 190 * ss + ya - 200 + 70, 86 + gaa + 650 + 400, 190 * ss + ya - 200 + 70)

                Else
                    gyou2(0, 190 * ss + 190 + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")", 35)
                    gkakko(70, 190 * ss + 190 + ya - 200 + 20 - 10, 150)
                    gyou2(86 + gaa, 190 * ss + 190 + ya - 200, seisuuK2, 20)

                    gyou2(86 + gaa, 190 * ss + 190 + ya - 200 + 55, seisuuK3, 20)

                    gyou2(86 + gaa + 400, 190 * ss + 190 + ya - 200 + 210, seisuuK4 + "," + seisuuK5, 20)

                    gyou2(86 + gaa + 220, 190 * ss + 190 + ya - 200, seiss, 20) 'ア
                    gyou2(86 + gaa + 220, 190 * ss + 190 + ya - 200 + 30, seisuuno22, 20)
                    gyou2(86 + gaa + 200, 190 * ss + 190 + ya - 200 + 30, seiskk, 20)

                    gyou2(86 + gaa + 220, 190 * ss + 190 + ya - 200 + 60, seiskota1, 20)
                    If seiskota1.Trim <> seisuuK1 Then
                        gyou2(86 + gaa + 250 + 70, 190 * ss + 190 + ya - 200 + 90, seisuuK1, 20)
                    End If
                    gyou2(86 + gaa + 250, 190 * ss + 190 + ya - 200 + 120, monstkota(ss + 10 + 6), 20)
                    gyou2(86 + gaa + 250 + 70, 190 * ss + 190 + ya - 200 + 150, monstkota(ss + 20 + 6), 20)
                    g.DrawLine(pen1b, 86 + gaa + 200, 190 * ss + 190 + ya - 200 + 70, 86 + gaa + 400, 190 * ss + 190 + ya - 200 + 70)

                End If
            Next
        End If

        'question6
        If moniti(1) = 6 Then
            ' Layout 6 draws the question half the same way as layout 5. ya is still 0 here, and
            ' gaa depends only on moniti(2).
            gyou2(0, 90 + ya, mondai(0), 25) '単元名1

            For ss = 1 To 4
                seisuuK1 = mondai(ss + 6)
                sz = seisuuK1.IndexOf("\")
                seisuuK2 = seisuuK1.Substring(0, sz)
                seisuuK3 = seisuuK1.Substring(sz + 1)

                If ss Mod 2 = 0 Then
                    If ss = 10 Then
                        gyou2(650, 190 * ss + ya - 200, "(10)", 35)
                    Else
                        gyou2(650, 190 * ss + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")", 35)
                    End If
                    gkakko(650 + 70, 190 * ss + ya - 200 + 20 - 10, 150)

                    gyou2(86 + gaa + 650, 190 * ss + ya - 200, seisuuK2, 20) 'ア
                    gyou2(86 + gaa + 650, 190 * ss + ya - 200 + 55, seisuuK3, 20)


                Else
                    gyou2(0, 190 * ss + 190 + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")", 35)
                    gkakko(70, 190 * ss + 190 + ya - 200 + 20 - 10, 150)
                    gyou2(86 + gaa, 190 * ss + 190 + ya - 200, seisuuK2, 20)
                    gyou2(86 + gaa, 190 * ss + 190 + ya - 200 + 55, seisuuK3, 20)

                End If
            Next
            ' The answer half of layout 6 repeats the question rows 1040 px lower and adds three
            ' aligned answer rows beside them.
            ya = 1040
            gyou2(0, 90 + ya, mondai(0), 25) '単元名1

            For ss = 1 To 4
                seisuuK1 = mondai(ss + 6)
                sz = seisuuK1.IndexOf("\")
                seisuuK2 = seisuuK1.Substring(0, sz)
                seisuuK3 = seisuuK1.Substring(sz + 1)

                seisuuK1 = monkotas(ss + 6)
                sz = seisuuK1.IndexOf("\")
                seisuuK4 = seisuuK1.Substring(0, sz)
                seisuuK5 = seisuuK1.Substring(sz + 1)

                ' In layout 6, monstkota(ss + 6) has three fields split by two \, and the second and
                ' third rows are aligned on the = of the first.
                seisuuK1 = monstkota(ss + 6)
                sz = seisuuK1.IndexOf("\")
                seiss = seisuuK1.Substring(0, sz)
                seisuuK1 = seisuuK1.Substring(sz + 1)

                sz = seisuuK1.IndexOf("\")
                seiskk = seisuuK1.Substring(0, sz)
                seisuuno23 = seisuuK1.Substring(sz + 1)

                If ss Mod 2 = 0 Then
                    If ss = 10 Then
                        gyou2(650, 190 * ss + ya - 200, "(10)", 35)
                    Else
                        gyou2(650, 190 * ss + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")", 35)
                    End If
                    gkakko(650 + 70, 190 * ss + ya - 200 + 20 - 10, 150)
                    gyou2(86 + gaa + 650, 190 * ss + ya - 200, seisuuK2, 20) 'ア
                    gyou2(86 + gaa + 650, 190 * ss + ya - 200 + 55, seisuuK3, 20)
                    ' The monkotas pair goes 130 px below the label here, higher than layout 5's
                    ' 210.
                    gyou2(86 + gaa + 650 + 350 + 50, 190 * ss + ya - 200 + 130, seisuuK4 + "," + seisuuK5, 20)
                    gyou2(86 + gaa + 650 + 220, 190 * ss + ya - 200, seiss, 20) 'ア=3/5 

                    ' Aligned as in layout 3. ggaa is the offset of the = in seiss, and seiskk and
                    ' seisuuno23 are each shifted by ggaa minus their own = offset, so all three =
                    ' signs share one x.
                    ggaa = GyouIti(86 + gaa + 650 + 220, 190 * ss + ya - 200, seiss, 20)
                    ggaa2 = GyouIti(86 + gaa + 650 + 220, 190 * ss + ya - 200, seiskk, 20)

                    gyou2(86 + gaa + 650 + 220 + ggaa - ggaa2, 190 * ss + ya - 200 + 30, seiskk, 20)
                    ggaa2 = GyouIti(86 + gaa + 650 + 220, 190 * ss + ya - 200 + 60, seisuuno23, 20)

                    gyou2(86 + gaa + 650 + 220 + ggaa - ggaa2, 190 * ss + ya - 200 + 60, seisuuno23, 20)
                    ' monstkota(ss + 16) is drawn 90 px down at the seiss x, with no = alignment.
                    gyou2(86 + gaa + 650 + 220, 190 * ss + ya - 200 + 90, monstkota(ss + 10 + 6), 20)

                Else
                    gyou2(0, 190 * ss + 190 + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")", 35)
                    gkakko(70, 190 * ss + 190 + ya - 200 + 20 - 10, 150)
                    gyou2(86 + gaa, 190 * ss + 190 + ya - 200, seisuuK2, 20)
                    gyou2(86 + gaa, 190 * ss + 190 + ya - 200 + 55, seisuuK3, 20)
                    gyou2(86 + gaa + 400, 190 * ss + 190 + ya - 200 + 130, seisuuK4 + "," + seisuuK5, 20)

                    gyou2(86 + gaa + 220, 190 * ss + 190 + ya - 200, seiss, 20) 'ア=3/5 

                    ggaa = GyouIti(86 + gaa + 220, 190 * ss + ya - 200, seiss, 20)
                    ' These GyouIti y arguments differ from the rows actually drawn, but y does
                    ' not affect the returned offset.
                    ggaa2 = GyouIti(86 + gaa + 220, 190 * ss + ya - 200 + 190 + 30, seiskk, 20)

                    gyou2(86 + gaa + 220 + ggaa - ggaa2, 190 * ss + 190 + ya - 200 + 30, seiskk, 20)
                    ggaa2 = GyouIti(86 + gaa + 220, 190 * ss + ya - 200 + 190 + 60, seisuuno23, 20)

                    gyou2(86 + gaa + 220 + ggaa - ggaa2, 190 * ss + 190 + ya - 200 + 60, seisuuno23, 20)
                    gyou2(86 + gaa + 220, 190 * ss + 190 + ya - 200 + 90, monstkota(ss + 10 + 6), 20)

                End If
            Next
        End If
        'q7
        If moniti(1) = 7 Then
            ' Layout 7's question half matches layouts 5 and 6. Only its answer half differs.
            gyou2(0, 90 + ya, mondai(0), 25) '単元名1

            For ss = 1 To 4
                seisuuK1 = mondai(ss + 6)
                sz = seisuuK1.IndexOf("\")
                seisuuK2 = seisuuK1.Substring(0, sz)
                seisuuK3 = seisuuK1.Substring(sz + 1)

                If ss Mod 2 = 0 Then
                    If ss = 10 Then
                        gyou2(650, 190 * ss + ya - 200, "(10)", 35)
                    Else
                        gyou2(650, 190 * ss + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")", 35)
                    End If
                    gkakko(650 + 70, 190 * ss + ya - 200 + 20 - 10, 150)

                    gyou2(86 + gaa + 650, 190 * ss + ya - 200, seisuuK2, 20) 'ア
                    gyou2(86 + gaa + 650, 190 * ss + ya - 200 + 55, seisuuK3, 20)


                Else
                    gyou2(0, 190 * ss + 190 + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")", 35)
                    gkakko(70, 190 * ss + 190 + ya - 200 + 20 - 10, 150)
                    gyou2(86 + gaa, 190 * ss + 190 + ya - 200, seisuuK2, 20)
                    gyou2(86 + gaa, 190 * ss + 190 + ya - 200 + 55, seisuuK3, 20)

                End If
            Next
            ' The answer half of layout 7 parses two blocks of fields per question before drawing.
            ' A missing separator in either monstkota entry makes Substring throw.
            ya = 1040
            gyou2(0, 90 + ya, mondai(0), 25) '単元名1

            For ss = 1 To 4
                seisuuK1 = mondai(ss + 6)
                sz = seisuuK1.IndexOf("\")
                seisuuK2 = seisuuK1.Substring(0, sz)
                seisuuK3 = seisuuK1.Substring(sz + 1)

                seisuuK1 = monkotas(ss + 6)
                sz = seisuuK1.IndexOf("\")
                seisuuK4 = seisuuK1.Substring(0, sz)
                seisuuK5 = seisuuK1.Substring(sz + 1)

                ' Layout 7 needs four \ (five fields) in monstkota(ss + 6) and three \ (four fields)
                ' in monstkota(ss + 10 + 6). Each set forms a block with a 250 px rule, the first at
                ' +70 and the second at +170. The last field of each block sits 250 px to the
                ' right and 20 px above its lower row.
                seisuuK1 = monstkota(ss + 6)
                sz = seisuuK1.IndexOf("\")
                seiss = seisuuK1.Substring(0, sz)
                seisuuK1 = seisuuK1.Substring(sz + 1)

                sz = seisuuK1.IndexOf("\")
                seiskk = seisuuK1.Substring(0, sz)
                seisuuK1 = seisuuK1.Substring(sz + 1)

                sz = seisuuK1.IndexOf("\")
                seisuuno22 = seisuuK1.Substring(0, sz)
                seisuuK1 = seisuuK1.Substring(sz + 1)

                sz = seisuuK1.IndexOf("\")
                seiskota1 = seisuuK1.Substring(0, sz)
                seisuuK6 = seisuuK1.Substring(sz + 1)

                seisuuK1 = monstkota(ss + 10 + 6)
                sz = seisuuK1.IndexOf("\")
                seiss2 = seisuuK1.Substring(0, sz)
                seisuuK1 = seisuuK1.Substring(sz + 1)

                sz = seisuuK1.IndexOf("\")
                seiskk2 = seisuuK1.Substring(0, sz)
                seisuuK1 = seisuuK1.Substring(sz + 1)

                sz = seisuuK1.IndexOf("\")
                seisuuno23 = seisuuK1.Substring(0, sz)
                seisuuK1 = seisuuK1.Substring(sz + 1)

                sz = seisuuK1.IndexOf("\")
                seisuuno24 = seisuuK1.Substring(0, sz)
                seisuuno25 = seisuuK1.Substring(sz + 1)

                If ss Mod 2 = 0 Then
                    gyou2(650, 190 * ss + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")", 35)
                    gkakko(650 + 70, 190 * ss + ya - 200 + 20 - 10, 150)
                    gyou2(86 + gaa + 650, 190 * ss + ya - 200, seisuuK2, 20) 'ア
                    gyou2(86 + gaa + 650, 190 * ss + ya - 200 + 55, seisuuK3, 20)
                    ' The monkotas pair goes 200 px down and 350 px right of the question text's
                    ' start.
                    gyou2(86 + gaa + 650 + 350, 190 * ss + ya - 200 + 200, seisuuK4 + "," + seisuuK5, 20)
                    ' First block: seiss at +220 on the label row, seiskk at +220 and seisuuno22
                    ' at +200 on the row 30 px down, seiskota1 at +220 60 px down, and seisuuK6
                    ' 250 px further right, 20 px higher. The second and third fields swap places
                    ' compared with layout 5.
                    gyou2(86 + gaa + 650 + 220, 190 * ss + ya - 200, seiss, 20) 'ア=3/5 
                    gyou2(86 + gaa + 650 + 220, 190 * ss + ya - 200 + 30, seiskk, 20)
                    gyou2(86 + gaa + 650 + 200, 190 * ss + ya - 200 + 30, seisuuno22, 20)
                    gyou2(86 + gaa + 650 + 220, 190 * ss + ya - 200 + 60, seiskota1, 20)
                    gyou2(86 + gaa + 650 + 220 + 250, 190 * ss + ya - 200 + 60 - 20, seisuuK6, 20)
                    g.DrawLine(pen1b, 86 + gaa + 650 + 200, 190 * ss + ya - 200 + 70, 86 + gaa + 650 + 200 + 250, 190 * ss + ya - 200 + 70)

                    ' The second block repeats the first block's placement 100 px lower, with its
                    ' own 250 px rule at +170.
                    gyou2(86 + gaa + 650 + 220, 190 * ss + ya - 200 + 100, seiss2, 20)
                    gyou2(86 + gaa + 650 + 220, 190 * ss + ya - 200 + 130, seiskk2, 20)
                    gyou2(86 + gaa + 650 + 200, 190 * ss + ya - 200 + 130, seisuuno23, 20)
                    gyou2(86 + gaa + 650 + 220, 190 * ss + ya - 200 + 160, seisuuno24, 20)
                    gyou2(86 + gaa + 650 + 220 + 250, 190 * ss + ya - 200 + 160 - 20, seisuuno25, 20)
                    g.DrawLine(pen1b, 86 + gaa + 650 + 200, 190 * ss + ya - 200 + 170, 86 + gaa + 650 + 200 + 250, 190 * ss + ya - 200 + 170)
                Else
                    gyou2(0, 190 * ss + 190 + ya - 200, "(" + StrConv(ss.ToString, vbWide) + ")", 35)
                    gkakko(70, 190 * ss + 190 + ya - 200 + 20 - 10, 150)
                    gyou2(86 + gaa, 190 * ss + 190 + ya - 200, seisuuK2, 20)
                    gyou2(86 + gaa, 190 * ss + 190 + ya - 200 + 55, seisuuK3, 20)
                    gyou2(86 + gaa + 350, 190 * ss + 190 + ya - 200 + 200, seisuuK4 + "," + seisuuK5, 20)
                    gyou2(86 + gaa + 220, 190 * ss + 190 + ya - 200, seiss, 20) 'ア=3/5 
                    gyou2(86 + gaa + 220, 190 * ss + 190 + ya - 200 + 30, seiskk, 20)
                    gyou2(86 + gaa + 200, 190 * ss + 190 + ya - 200 + 30, seisuuno22, 20)
                    gyou2(86 + gaa + 220, 190 * ss + 190 + ya - 200 + 60, seiskota1, 20)
                    gyou2(86 + gaa + 220 + 250, 190 * ss + 190 + ya - 200 + 60 - 20, seisuuK6, 20)
                    g.DrawLine(pen1b, 86 + gaa + 200, 190 * ss + 190 + ya - 200 + 70, 86 + gaa + 200 + 250, 190 * ss + 190 + ya - 200 + 70)

                    gyou2(86 + gaa + 220, 190 * ss + 190 + ya - 200 + 100, seiss2, 20)
                    gyou2(86 + gaa + 220, 190 * ss + 190 + ya - 200 + 130, seiskk2, 20)
                    gyou2(86 + gaa + 200, 190 * ss + 190 + ya - 200 + 130, seisuuno23, 20)
                    gyou2(86 + gaa + 220, 190 * ss + 190 + ya - 200 + 160, seisuuno24, 20)
                    gyou2(86 + gaa + 220 + 250, 190 * ss + 190 + ya - 200 + 160 - 20, seisuuno25, 20)
                    g.DrawLine(pen1b, 86 + gaa + 200, 190 * ss + 190 + ya - 200 + 170, 86 + gaa + 450, 190 * ss + 190 + ya - 200 + 170)

                End If
            Next
        End If

        ' img itself becomes the PictureBox image, so pd_PrintPage and the clipboard copy both
        ' read this bitmap.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Asks first. On Yes, the image goes on the clipboard with copy set to True, so it stays
    ''' available after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", _
                                                     "", _
                                                     MessageBoxButtons.YesNo, _
                                                     MessageBoxIcon.Information)
        If result = System.Windows.Forms.DialogResult.Yes Then

            'クリップボードにコピーする
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            'メッセージを表示する
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
