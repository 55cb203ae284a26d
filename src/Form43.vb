' Builds a printable quiz sheet as one 1310x1940 bitmap. The upper part holds the questions, and
' the lower part, 1040 pixels down, repeats them with answers added. Form43_Load copies question
' data and options from Form41, chooses a regular or bold font set, and then calls gyou2 many
' times to lay out each piece of text at a given position. gyou2 reads a string one character at a
' time, turns marker characters into fractions, radicals, powers, tall brackets and similar
' notation, and wraps lines by width. The finished bitmap is shown in PictureBox1; the print
' handlers scale it onto a page and the click handler copies it to the clipboard.
Imports System.Drawing.Text
Imports System.Drawing.Printing
Public Class Form43
    Dim memoryImage As Bitmap
    ''' <summary>
    ''' Public bitmap the size of the sheet, with its own Graphics, open to other forms.
    ''' </summary>
    Public canvas As Bitmap = New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Main sheet bitmap. Form43_Load, gyou2 and gkakko draw into it through g, and the same object
    ''' becomes PictureBox1.Image, so printing and clipboard copies show whatever has been drawn
    ''' here.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As Bitmap = New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Second, smaller drawing surface, written by gyou23 and kakko through g3.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fixed fonts. Most drawing goes through fonttype1 to fonttype4, which Form43_Load points at
    ''' either the regular or the bold members of this set.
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
    ''' Black pens of widths 1 to 4 and a red pen; pen1b draws every fraction bar, radical bar and
    ''' arc.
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
    ''' Question data copied from Form41 on load. moniti(1) picks the layout, moniti(10) lengthens
    ''' the ruled line in layout 4, mondai(0) is the heading and mondai(1) to mondai(6) the
    ''' questions; monstkota and monkotas are drawn only on the lower, answer half.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Font set chosen in Form43_Load: fonttype1 for body text, fonttype2 for the small digits of
    ''' powers, fonttype3 for italic letters and fonttype4 for titles. They stay Nothing until the
    ''' load handler runs, so gyou2 and gyou23 must not be called before it.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS. gyou2 compares this with the character count
    ''' to tell a one-byte, half-width character from a two-byte one; for example "a" gives 1 byte
    ''' for 1 character, while "あ" gives 2 bytes for 1 character.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter; sRight("abcde",
    ''' 2) is "de". A negative length makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter; sLeft("abcde",
    ''' 2) is "ab". A negative length makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' The print dialog opens first and the page setup dialog second, and pd.Print runs only when
    ''' both return OK. The PrintPage handler is attached before Print so the page has content;
    ''' without it the page would print blank.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '印刷ボタン
        ' PrintDocumentオブジェクトを作成する
        Dim pd As New System.Drawing.Printing.PrintDocument
        '印刷するときに呼ばれるイベントハンドラを追加
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        'PrintDialogクラスの作成
        Dim pdlg As New PrintDialog()
        'documentプロパティにPrintDocumentオブジェクトを指定
        pdlg.Document = pd
        'PageSetupDialogクラスの作成
        Dim psdlg As New PageSetupDialog()
        'documentプロパティにPrintDocumentオブジェクトを指定
        psdlg.Document = pd
        ' Margins are in hundredths of an inch, so 150 gives 1.5 inches on each side. They are set
        ' before the page setup dialog opens, so the dialog starts from these values and the user
        ' can still change them.
        psdlg.PageSettings.Margins.Top = 150
        psdlg.PageSettings.Margins.Bottom = 150
        psdlg.PageSettings.Margins.Right = 150
        psdlg.PageSettings.Margins.Left = 150
        '印刷ダイアログを表示する
        If pdlg.ShowDialog() = DialogResult.OK Then
            'ページ設定ダイアログを表示する
            If psdlg.ShowDialog() = DialogResult.OK Then
                '印刷開始
                pd.Print()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws PictureBox1.Image at the top-left margin corner with one scale factor for both axes.
    ''' For example, an A4 page (827x1169 hundredths of an inch) less 150 on each side leaves
    ''' 527x869; the scale is min(527/1310, 869/1940) ≈ 0.402, so the sheet is drawn about 527x780.
    ''' The image must already be set by Form43_Load, because its Width is read directly.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object _
         , ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim rect As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        'Graphics オブジェクトを作成
        Dim g As Graphics = e.Graphics
        ' The whole sheet is scaled to fit the margin rectangle, keeping its 1310x1940 shape.
        g.DrawImage(PictureBox1.Image, rect)

        '印刷が複数ページになる場合は、
        'PrintPageEventArgsのHasMorePagesプロパティをTrueに設定する。
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Renders "{" in fntc into a white 30x60 tile, then stretches it on g3 to width 30 and height
    ''' bai, shifted 10 left and 13 up from (xx, yy). With bai = 120 the brace is twice the tile
    ''' height. The white tile paints over whatever is already under it, and the tile is created and
    ''' disposed on each call.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img10 As Bitmap = New Bitmap(30, 60)
        Dim g10 As Graphics = Graphics.FromImage(img10)
        g10.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g10.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img10, xx - 10, yy - 13, 30, bai)
        g10.Dispose()
        img10.Dispose()
    End Sub
    ''' <summary>
    ''' Same as kakko, but draws onto the main sheet through g.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img10 As Bitmap = New Bitmap(30, 60)
        Dim g10 As Graphics = Graphics.FromImage(img10)
        g10.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g10.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img10, xx - 10, yy - 13, 30, bai)
        g10.Dispose()
        img10.Dispose()
    End Sub
    ''' <summary>
    ''' Draws st on the main sheet starting at (xx, yy), wrapping into lines kukan (40) pixels
    ''' apart. Each pass of the loop looks at the first character of st and removes it at the end of
    ''' the pass. zind is the x offset within the current line, and w is the width used so far in
    ''' half-width units. Marker characters select special drawing, and paired markers ($, &amp;, @,
    ''' ¢, and # with /) consume a whole span in a single pass. su sets the line width: a line
    ''' breaks once w reaches 2*su or zind passes 27*su.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim w As Integer
        Dim x As Integer
        Dim w1 As Integer
        Dim w2 As Integer
        Dim w3 As Integer
        Dim kukan As Integer
        Dim img10 As Bitmap = New Bitmap(50, 100)
        Dim g10 As Graphics = Graphics.FromImage(img10)
        Dim space As Integer
        Dim zsoukatuka As Boolean = False
        Dim zind As Integer
        Dim sind As Integer
        Dim shead As String
        Dim sfoot As String
        Dim dc As String
        Dim dc1 As String
        Dim dc2 As String
        Dim p1 As Integer
        Dim p2 As Integer
        Dim p3 As Integer
        Dim p4 As Integer
        Dim p5 As Integer
        Dim pcon As Integer
        Dim pcon2 As Integer
        Dim i As Integer
        Dim k As Integer
        Dim moji As Integer
        Dim consou As Integer
        Dim r As String
        Dim q As String
        Dim zyo1 As Integer
        Dim zyo2 As Integer
        Dim smato As String
        Dim pmato As String
        Dim poka As Integer

        kukan = 40
        ' Everything is drawn 12 pixels below the requested y, so the raised and lowered offsets
        ' below are measured from this line.
        yy = 12 + yy
        zind = 0
        w = 0
        ' The loop bound is fixed at the starting length of st. Each span branch appends spaces to
        ' keep st from running out before the loop ends, and the passes left over draw blank
        ' characters.
        For i = 1 To st.Length
            ' Þ and Ý only set or clear zsoukatuka; they draw nothing and move neither zind nor w.
            ' The flag is read later when a fraction's denominator is drawn, where it lowers plain
            ' characters by 4 pixels.
            If Strings.Left(st, 1) = "Þ" Then
                zsoukatuka = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                zsoukatuka = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + zind, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    zind += 22
                Else
                    zind += 15
                End If
                w += 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                sind = st.IndexOf("$")
                shead = Strings.Left(st, sind)
                dc = ""
                moji = shead.Length + 2
                For poka = 1 To moji
                    dc = dc & " "
                Next

                st = st.Remove(0, sind) & dc
                g.DrawString(shead, fnti, Brushes.Black, xx + zind + 3, yy)
                zind += shead.Length * 32
                w += shead.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + zind + 3, yy - 12)
                zind += 12
                w += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + zind + 3, yy - 12)
                zind += 12
                w += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + zind + 3, yy)
                zind += 12
                w += 1

            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + zind + 3, yy)
                zind += 12
                w += 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g10.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g10.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img10, xx + zind + 5, yy - 12, 50, 200)
                zind += 11
                w += 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g10.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g10.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img10, xx + zind + 3, yy - 12, 50, 200)
                zind += 14 - 5 + 3

                w += 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g10.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g10.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img10, xx + zind + 5, yy - 12, 50, 200)
                zind += 11
                w += 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g10.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g10.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img10, xx + zind + 3, yy - 12, 50, 200)
                zind += 14 - 5 + 3
                w += 1
            ElseIf Strings.Left(st, 1) = "&" Then

                st = st.Remove(0, 1) & "   "
                sind = st.IndexOf("&")
                shead = Strings.Left(st, sind)
                dc = ""

                moji = shead.Length + 2
                For poka = 1 To moji
                    dc = dc & " "
                Next
                st = st.Remove(0, sind) & dc
                g.DrawString("√", fnt, Brushes.Black, xx + zind + 3, yy)
                zind += 19
                w += 1
                sfoot = shead

                ' sfoot walks the radicand, losing its first character each round.
                For k = 1 To shead.Length
                    If Strings.Left(sfoot, 1) >= "a" And Strings.Left(sfoot, i) < "{" Then
                        g.DrawString(Strings.Left(sfoot, 1), fonttype3, Brushes.Black, xx + zind, yy - 6 + 3)
                        If Strings.Left(sfoot, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            zind += 18
                        Else
                            zind += 18
                        End If
                        w += 1
                    ElseIf Strings.Left(sfoot, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + zind, yy)
                        zind += 10
                        w += 1
                    ElseIf Strings.Left(sfoot, 1) >= "'" And Strings.Left(sfoot, 1) < ":" Then
                        g.DrawString(Strings.Left(sfoot, 1), fonttype1, Brushes.Black, xx + zind, yy - 6 + 7)
                        zind += 15
                        w += 1
                    Else
                        g.DrawString(Strings.Left(sfoot, 1), fonttype1, Brushes.Black, xx + zind, yy - 6 + 7)
                        zind += 23
                        w += 1
                    End If
                    sfoot = sfoot.Remove(0, 1)
                Next
                ' The bar starts 16 pixels per radicand character minus 10 behind the current
                ' position and ends 5 pixels past it, at yy + 1. For "&12&" the √ takes 19 pixels
                ' and each digit 15, and the bar runs from 22 pixels before the end of the digits
                ' to 5 pixels past it.
                g.DrawLine(pen1b, xx + zind - shead.Length * 16 + 10, yy + 1, xx + zind + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then

                st = st.Remove(0, 1) & "   "
                sind = st.IndexOf("@")
                shead = Strings.Left(st, sind)
                dc = ""
                moji = shead.Length + 2
                For poka = 1 To moji
                    dc = dc & " "
                Next
                st = st.Remove(0, sind) & dc
                g.DrawString(shead, fonttype1, Brushes.Black, xx + zind + 3, yy)
                zind += shead.Length * 16
                w += shead.Length
            ElseIf Strings.Left(st, 1) = "¢" Then

                st = st.Remove(0, 1) & "   "
                sind = st.IndexOf("¢")
                shead = Strings.Left(st, sind)
                dc = ""

                moji = shead.Length + 2
                For poka = 1 To moji
                    dc = dc & " "
                Next
                st = st.Remove(0, sind) & dc
                g.DrawString(shead, fonttype1, Brushes.Black, xx + zind + 3, yy)
                If shead.Length = 2 Then
                    g.DrawArc(pen1b, xx + zind + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + zind + 8, yy - 2, 36, 10, 185, 170)
                End If

                zind += shead.Length * 16
                w += shead.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then

                g.DrawString("+", fonttype1, Brushes.Black, xx + zind + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + zind + 3, yy + 8)
                zind += 17
                w += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + zind + 3, yy)
                zind += 12
                w += 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + zind + 3, yy - 12)
                zind += 12
                w += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + zind + 3, yy - 12)
                zind += 12
                w += 1


            ElseIf Strings.Left(st, 1) = "#" Then

                st = st.Remove(0, 1) & "  "
                sind = st.IndexOf("/")
                shead = Strings.Left(st, sind)

                st = st.Remove(0, sind + 1) & "                   　  "
                sind = st.IndexOf("#")
                sfoot = Strings.Left(st, sind)
                st = st.Remove(0, sind) & "                    　 "
                zind = zind + 2
                '分子のみの時
                If shead = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + zind, yy)
                    zind += 15
                    w += 1
                ElseIf sfoot = "1" Then
                    g.DrawString(shead, fonttype1, Brushes.Black, xx + zind, yy)
                    zind += shead.Length * 15
                    w += shead.ToString.Length
                Else

                    ' Numerator shorter than the denominator: moji adds 7 pixels per character of
                    ' difference, which shifts the numerator right so it sits centred, and the bar
                    ' length follows the denominator. For #1/12#, moji is 7 and consou is 2*13+5 =
                    ' 31; the bar runs from zind+5 to zind+44, zind grows by 43 and w by 3.
                    If shead.ToString.Length < sfoot.ToString.Length Then
                        moji = (sfoot.ToString.Length - shead.ToString.Length) * 7
                        p1 = xx + zind + 5
                        p2 = 0
                        p3 = 0
                        p4 = 0
                        pcon2 = 0
                        p5 = 0
                        For k = 0 To shead.Length - 1
                            ' A √ in the numerator records where its overbar starts. w1 is the x
                            ' just after the sign, and w2 is the number of characters from the √
                            ' to the end of the numerator, so the bar drawn after this loop spans
                            ' 15*w2 - 7 pixels.
                            If shead.Substring(k, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, p1 + moji, yy - 12)
                                p3 = p1 + 15 + 5
                                p1 = p1 + 15 + 2
                                p2 = 6
                                pcon2 = 2
                                w1 = p1
                                w2 = shead.Length - shead.IndexOf("√")
                            ElseIf shead.Substring(k, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, p1 + moji, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, p1 + moji, yy - 4)
                                p1 = p1 + 14
                            ElseIf shead.Substring(k, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, p1 + moji + 4, yy - 12)
                                p1 = p1 + 10

                            ElseIf shead.Substring(k, 1) >= "a" And shead.Substring(k, 1) <= "z" Then
                                g.DrawString(shead.Substring(k, 1), fonttype3, Brushes.Black, p1 + moji, yy - 12 - 5 + 2)
                                p1 = p1 + 14
                            Else
                                g.DrawString(shead.Substring(k, 1), fonttype1, Brushes.Black, p1 + moji, yy - 12)
                                p1 = p1 + 14

                            End If
                            ' After a √ (p2 = 6), a + or - sets p5 to the x where that sign was
                            ' drawn plus 5 pixels.
                            If p2 = 6 Then
                                If shead.Substring(k, 1) = "+" Or shead.Substring(k, 1) = "-" Then
                                    p5 = p1 + 5 - 14
                                End If
                            End If
                        Next
                        If shead.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, w1 + moji, yy - 11, w1 + moji + 15 * w2 - 7, yy - 11)

                        End If
                        ' Denominator characters sit 15 pixels apart. ß and á draw a √ followed by
                        ' a 10- or 25-pixel overbar and set zsoukatuka. From then on, plain
                        ' characters in this and later denominators of the same call are drawn 4
                        ' pixels lower, under that bar, until Ý clears the flag.
                        For k = 0 To sfoot.Length - 1
                            If sfoot.Substring(k, 1) >= "a" And sfoot.Substring(k, 1) <= "z" Then
                                g.DrawString(sfoot.Substring(k, 1), fonttype3, Brushes.Black, xx + zind + 5 + 15 * k, 23 + yy - 12 - 5 + 2)
                            ElseIf sfoot.Substring(k, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + zind + 5 + 15 * k, 23 + yy - 12 + 2)
                            ElseIf sfoot.Substring(k, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + zind + 5 + 15 * k, 23 + yy - 8)
                                zsoukatuka = True
                                g.DrawLine(pen1b, xx + zind + 15 + 15 * (k + 1), 25 + yy - 9, xx + zind + 15 + 15 * (k + 1) + 10, 25 + yy - 9)
                            ElseIf sfoot.Substring(k, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + zind + 5 + 15 * k, 23 + yy - 8)
                                zsoukatuka = True
                                g.DrawLine(pen1b, xx + zind + 15 + 15 * (k + 1), 25 + yy - 9, xx + zind + 15 + 15 * (k + 1) + 25, 25 + yy - 9)
                            Else
                                If zsoukatuka = False Then
                                    g.DrawString(sfoot.Substring(k, 1), fonttype1, Brushes.Black, xx + zind + 5 + 15 * k, 23 + yy - 12)
                                Else
                                    g.DrawString(sfoot.Substring(k, 1), fonttype1, Brushes.Black, xx + zind + 5 + 15 * k, 23 + yy - 8)
                                End If
                            End If
                        Next
                        consou = sfoot.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + zind + 5, 25 + yy - 12, xx + zind + consou + 13, 25 + yy - 12)

                        zind += consou + 7 + 5
                        w += sfoot.ToString.Length + 1

                    Else

                        ' Numerator at least as long as the denominator: the numerator starts at
                        ' the left edge, and the denominator shifts right by moji plus pcon2,
                        ' which is 2 when the numerator holds a √. The bar is 14 pixels per
                        ' numerator character plus 5, lengthened by p2 (6) when a √ is present.
                        ' For #12/3#, moji is 7, the bar runs from zind+5 to zind+40, and zind
                        ' advances 40.
                        moji = (shead.ToString.Length - sfoot.ToString.Length) * 7
                        p1 = xx + zind + 5
                        p2 = 0
                        p3 = 0
                        p4 = 0
                        pcon2 = 0
                        p5 = 0
                        For k = 0 To shead.Length - 1
                            If shead.Substring(k, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, p1, yy - 12)
                                p3 = p1 + 15 + 5
                                p1 = p1 + 15 + 2
                                p2 = 6
                                pcon2 = 2
                            ElseIf shead.Substring(k, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, p1, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, p1, yy - 4)
                                p1 = p1 + 14
                            ElseIf shead.Substring(k, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, p1 + 4, yy - 12)
                                p1 = p1 + 10
                            ElseIf shead.Substring(k, 1) >= "a" And shead.Substring(k, 1) <= "z" Then
                                g.DrawString(shead.Substring(k, 1), fonttype3, Brushes.Black, p1, yy - 12 - 5)
                                p1 = p1 + 14
                            Else

                                g.DrawString(shead.Substring(k, 1), fonttype1, Brushes.Black, p1, yy - 12)

                                p1 = p1 + 14
                            End If
                            If p2 = 6 Then
                                If shead.Substring(k, 1) = "+" Or shead.Substring(k, 1) = "-" Then
                                    p5 = p1 + 5 - 14
                                End If
                            End If
                        Next
                        ' With a √ in the numerator, the overbar runs from just after the √ (p3)
                        ' to 5 pixels past the last character (p4). If a + or - came after the √,
                        ' it stops at p5 instead. For √3+1 the bar covers the 3 and ends 5 pixels
                        ' past where the + starts.
                        If p2 = 6 Then
                            p4 = p1 + 5
                            If p4 > p5 And p5 > 0 Then
                                g.DrawLine(pen1b, p3, yy - 11, p5, yy - 11)
                            Else
                                g.DrawLine(pen1b, p3, yy - 11, p4, yy - 11)


                            End If
                        End If
                        ' Denominator drawing matches the shorter-numerator branch, shifted right
                        ' by moji + pcon2 so it stays centred under the wider numerator.
                        For k = 0 To sfoot.Length - 1

                            If sfoot.Substring(k, 1) >= "a" And sfoot.Substring(k, 1) <= "z" Then
                                g.DrawString(sfoot.Substring(k, 1), fonttype3, Brushes.Black, xx + zind + 5 + moji + pcon2 + 15 * k, 23 + yy - 12 - 5 + 2)
                            ElseIf sfoot.Substring(k, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + zind + 5 + moji + pcon2 + 15 * k, 23 + yy - 12 + 2)
                            ElseIf sfoot.Substring(k, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + zind + 5 + moji + pcon2 + 15 * k, 23 + yy - 8)
                                zsoukatuka = True

                                g.DrawLine(pen1b, xx + zind + 15 + moji + pcon2 + 15 * (k + 1), 25 + yy - 9, xx + zind + 15 + moji + pcon2 + 15 * (k + 1) + 10, 25 + yy - 9)
                            ElseIf sfoot.Substring(k, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + zind + 5 + moji + pcon2 + 15 * k, 23 + yy - 8)
                                zsoukatuka = True

                                g.DrawLine(pen1b, xx + zind + 15 + moji + pcon2 + 15 * (k + 1), 25 + yy - 9, xx + zind + 15 + moji + pcon2 + 15 * (k + 1) + 25, 25 + yy - 9)
                            Else
                                If zsoukatuka = False Then
                                    g.DrawString(sfoot.Substring(k, 1), fonttype1, Brushes.Black, xx + zind + 5 + moji + pcon2 + 15 * k, 23 + yy - 12)
                                Else
                                    g.DrawString(sfoot.Substring(k, 1), fonttype1, Brushes.Black, xx + zind + 5 + moji + pcon2 + 15 * k, 23 + yy - 8)
                                End If
                            End If
                        Next
                        consou = shead.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + zind + 5, 25 + yy - 12, xx + zind + consou + 7 + p2, 25 + yy - 12)

                        zind += consou + 7 + 5 + p2 - 5
                        w += shead.ToString.Length + 1
                    End If


                End If
            Else
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + zind, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    zind += 14
                    w += 1
                ElseIf Strings.Left(st, 1) = "°" Then
                    zind += 12
                    w += 2
                Else
                    zind += 28
                    w += 2
                End If
            End If
            ' Line-break test after each character. With su = 20, a run of full-width characters
            ' breaks after the 20th one, where w = 40 and zind = 560 > 540. If the next character
            ' is a full stop or comma (full- or half-width), it is drawn at the end of this line
            ' instead of starting the next one. Appending a space and removing the current
            ' character leaves that mark first in st, so the removal at the end of the pass skips
            ' it.
            If w >= su * 2 Or zind > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + zind, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                space = zind
                w = 0
                yy += kukan
                zind = 0

            End If
            st = st.Remove(0, 1)
        Next
        g10.Dispose()
        img10.Dispose()
    End Sub
    ''' <summary>
    ''' Same layout rules as gyou2, but drawn onto img3 through g3. Differences: there are no Þ or Ý
    ''' markers, and lowercase letters are tested from a to z. Fraction denominators have no ß or á
    ''' radicals and no lowered characters. Line width, wrapping, span padding and the exception on
    ''' an unclosed span behave as in gyou2.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim w As Integer
        Dim x As Integer
        Dim w1 As Integer
        Dim w2 As Integer
        Dim w3 As Integer
        Dim kukan As Integer
        Dim img10 As Bitmap = New Bitmap(50, 100)
        Dim g10 As Graphics = Graphics.FromImage(img10)
        Dim space As Integer
        Dim zsoukatuka As Boolean = False
        Dim zind As Integer
        Dim sind As Integer
        Dim shead As String
        Dim sfoot As String
        Dim dc As String
        Dim dc1 As String
        Dim dc2 As String
        Dim p1 As Integer
        Dim p2 As Integer
        Dim p3 As Integer
        Dim p4 As Integer
        Dim p5 As Integer
        Dim pcon As Integer
        Dim pcon2 As Integer
        Dim i As Integer
        Dim k As Integer
        Dim moji As Integer
        Dim consou As Integer
        Dim r As String
        Dim q As String
        Dim zyo1 As Integer
        Dim zyo2 As Integer
        Dim smato As String
        Dim pmato As String
        Dim poka As Integer

        kukan = 40
        yy = 12 + yy
        zind = 0
        w = 0
        For i = 1 To st.Length

            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + zind, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    zind += 22
                Else
                    zind += 15
                End If
                w += 1

            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                sind = st.IndexOf("$")
                shead = Strings.Left(st, sind)
                dc = ""
                moji = shead.Length + 2
                For poka = 1 To moji
                    dc = dc & " "
                Next

                st = st.Remove(0, sind) & dc
                g3.DrawString(shead, fnti, Brushes.Black, xx + zind + 3, yy)
                zind += shead.Length * 32
                w += shead.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + zind + 3, yy - 12)
                zind += 12
                w += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + zind + 3, yy - 12)
                zind += 12
                w += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + zind + 3, yy)
                zind += 12
                w += 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + zind + 3, yy)
                zind += 12
                w += 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g10.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g10.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img10, xx + zind + 5, yy - 12, 50, 200)
                zind += 11
                w += 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g10.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g10.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img10, xx + zind + 3, yy - 12, 50, 200)
                zind += 14 - 5 + 3

                w += 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g10.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g10.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img10, xx + zind + 5, yy - 12, 50, 200)
                zind += 11
                w += 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g10.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g10.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img10, xx + zind + 3, yy - 12, 50, 200)
                zind += 14 - 5 + 3
                w += 1
            ElseIf Strings.Left(st, 1) = "&" Then

                st = st.Remove(0, 1) & "   "
                sind = st.IndexOf("&")
                shead = Strings.Left(st, sind)
                dc = ""
                moji = shead.Length + 2
                For poka = 1 To moji
                    dc = dc & " "
                Next
                st = st.Remove(0, sind) & dc
                g3.DrawString("√", fnt, Brushes.Black, xx + zind + 3, yy)
                zind += 19
                w += 1
                sfoot = shead

                For k = 1 To shead.Length
                    ' The radicand of an & span uses fntcc for letters and fnt for everything
                    ' else, not the chosen font set, so it stays regular weight even when the bold
                    ' set is selected.
                    If Strings.Left(sfoot, 1) >= "a" And Strings.Left(sfoot, i) < "{" Then
                        g3.DrawString(Strings.Left(sfoot, 1), fntcc, Brushes.Black, xx + zind, yy - 6 + 3)
                        If Strings.Left(sfoot, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            zind += 18
                        Else
                            zind += 18
                        End If
                        w += 1
                    ElseIf Strings.Left(sfoot, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + zind, yy)
                        zind += 10
                        w += 1
                    ElseIf Strings.Left(sfoot, 1) >= "'" And Strings.Left(sfoot, 1) < ":" Then
                        g3.DrawString(Strings.Left(sfoot, 1), fnt, Brushes.Black, xx + zind, yy - 6 + 7)
                        zind += 15
                        w += 1
                    Else
                        g3.DrawString(Strings.Left(sfoot, 1), fnt, Brushes.Black, xx + zind, yy - 6 + 7)
                        zind += 23
                        w += 1
                    End If
                    sfoot = sfoot.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + zind - shead.Length * 16 + 10, yy + 1, xx + zind + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then

                st = st.Remove(0, 1) & "   "
                sind = st.IndexOf("@")
                shead = Strings.Left(st, sind)
                dc = ""
                moji = shead.Length + 2
                For poka = 1 To moji
                    dc = dc & " "
                Next
                st = st.Remove(0, sind) & dc
                g3.DrawString(shead, fonttype1, Brushes.Black, xx + zind + 3, yy)
                zind += shead.Length * 16
                w += shead.Length
            ElseIf Strings.Left(st, 1) = "¢" Then

                st = st.Remove(0, 1) & "   "
                sind = st.IndexOf("¢")
                shead = Strings.Left(st, sind)
                dc = ""
                moji = shead.Length + 2
                For poka = 1 To moji
                    dc = dc & " "
                Next
                st = st.Remove(0, sind) & dc
                g3.DrawString(shead, fonttype1, Brushes.Black, xx + zind + 3, yy)
                If shead.Length = 2 Then
                    g3.DrawArc(pen1b, xx + zind + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + zind + 8, yy - 2, 36, 10, 185, 170)
                End If

                zind += shead.Length * 16
                w += shead.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then

                g3.DrawString("+", fonttype1, Brushes.Black, xx + zind + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + zind + 3, yy + 8)
                zind += 17
                w += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + zind + 3, yy)
                zind += 12
                w += 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + zind + 3, yy - 12)
                zind += 12
                w += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + zind + 3, yy - 12)
                zind += 12
                w += 1

            ElseIf Strings.Left(st, 1) = "#" Then

                st = st.Remove(0, 1) & "  "
                sind = st.IndexOf("/")
                shead = Strings.Left(st, sind)
                st = st.Remove(0, sind + 1) & "                   　  "
                sind = st.IndexOf("#")
                sfoot = Strings.Left(st, sind)
                st = st.Remove(0, sind) & "                    　 "
                zind = zind + 2
                '分子のみの時
                If shead = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + zind, yy)
                    zind += 15
                    w += 1
                ElseIf sfoot = "1" Then
                    g3.DrawString(shead, fonttype1, Brushes.Black, xx + zind, yy)
                    zind += shead.Length * 15
                    w += shead.ToString.Length
                Else

                    If shead.ToString.Length < sfoot.ToString.Length Then
                        moji = (sfoot.ToString.Length - shead.ToString.Length) * 7
                        p1 = xx + zind + 5
                        p2 = 0
                        p3 = 0
                        p4 = 0
                        pcon2 = 0
                        p5 = 0

                        For k = 0 To shead.Length - 1
                            If shead.Substring(k, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, p1 + moji, yy - 12)
                                p3 = p1 + 15 + 5
                                p1 = p1 + 15 + 2
                                p2 = 6
                                pcon2 = 2
                                w1 = p1
                                w2 = shead.Length - shead.IndexOf("√")
                            ElseIf shead.Substring(k, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, p1 + moji, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, p1 + moji, yy - 4)
                                p1 = p1 + 14
                            ElseIf shead.Substring(k, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, p1 + moji + 4, yy - 12)
                                p1 = p1 + 10

                            ElseIf shead.Substring(k, 1) >= "a" And shead.Substring(k, 1) <= "z" Then
                                g3.DrawString(shead.Substring(k, 1), fonttype3, Brushes.Black, p1 + moji, yy - 12 - 5 + 2)
                                p1 = p1 + 14
                            Else
                                g3.DrawString(shead.Substring(k, 1), fonttype1, Brushes.Black, p1 + moji, yy - 12)
                                p1 = p1 + 14

                            End If
                            If p2 = 6 Then
                                If shead.Substring(k, 1) = "+" Or shead.Substring(k, 1) = "-" Then
                                    p5 = p1 + 5 - 14
                                End If
                            End If
                        Next
                        If shead.IndexOf("√") >= 0 Then
                            g3.DrawLine(pen1b, w1 + moji, yy - 11, w1 + moji + 15 * w2 - 7, yy - 11)
                        End If
                        ' Denominator characters are only split into lowercase letters (fonttype3,
                        ' raised 3 pixels) and everything else (fonttype1).
                        For k = 0 To sfoot.Length - 1
                            If sfoot.Substring(k, 1) >= "a" And sfoot.Substring(k, 1) <= "z" Then
                                g3.DrawString(sfoot.Substring(k, 1), fonttype3, Brushes.Black, xx + zind + 5 + 15 * k, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(sfoot.Substring(k, 1), fonttype1, Brushes.Black, xx + zind + 5 + 15 * k, 23 + yy - 12)
                            End If
                        Next
                        consou = sfoot.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + zind + 5, 25 + yy - 12, xx + zind + consou + 13, 25 + yy - 12)

                        zind += consou + 7 + 5
                        w += sfoot.ToString.Length + 1

                    Else

                        moji = (shead.ToString.Length - sfoot.ToString.Length) * 7
                        p1 = xx + zind + 5
                        p2 = 0
                        p3 = 0
                        p4 = 0
                        pcon2 = 0
                        p5 = 0


                        For k = 0 To shead.Length - 1
                            If shead.Substring(k, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, p1, yy - 12)
                                p3 = p1 + 15 + 5
                                p1 = p1 + 15 + 2
                                p2 = 6
                                pcon2 = 2
                            ElseIf shead.Substring(k, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, p1, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, p1, yy - 4)
                                p1 = p1 + 14
                            ElseIf shead.Substring(k, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, p1 + 4, yy - 12)
                                p1 = p1 + 10
                            ElseIf shead.Substring(k, 1) >= "a" And shead.Substring(k, 1) <= "z" Then
                                g3.DrawString(shead.Substring(k, 1), fonttype3, Brushes.Black, p1, yy - 12 - 5 + 2)
                                p1 = p1 + 14
                            Else
                                g3.DrawString(shead.Substring(k, 1), fonttype1, Brushes.Black, p1, yy - 12)
                                p1 = p1 + 14
                            End If
                            If p2 = 6 Then
                                If shead.Substring(k, 1) = "+" Or shead.Substring(k, 1) = "-" Then
                                    p5 = p1 + 5 - 14
                                End If
                            End If
                        Next
                        If p2 = 6 Then
                            p4 = p1 + 5
                            If p4 > p5 And p5 > 0 Then
                                g3.DrawLine(pen1b, p3, yy - 11, p5, yy - 11)
                            Else
                                g3.DrawLine(pen1b, p3, yy - 11, p4, yy - 11)
                            End If
                        End If
                        For k = 0 To sfoot.Length - 1
                            If sfoot.Substring(k, 1) >= "a" And sfoot.Substring(k, 1) <= "z" Then
                                g3.DrawString(sfoot.Substring(k, 1), fonttype3, Brushes.Black, xx + zind + 5 + moji + pcon2 + 15 * k, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(sfoot.Substring(k, 1), fonttype1, Brushes.Black, xx + zind + 5 + moji + pcon2 + 15 * k, 23 + yy - 12)
                            End If
                        Next
                        consou = shead.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + zind + 5, 25 + yy - 12, xx + zind + consou + 7 + p2, 25 + yy - 12)
                        zind += consou + 7 + 5 + p2 - 5
                        w += shead.ToString.Length + 1
                    End If
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + zind, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    zind += 14
                    w += 1
                ElseIf Strings.Left(st, 1) = "°" Then
                    zind += 12
                    w += 2
                Else
                    zind += 28
                    w += 2
                End If
            End If
            ' Wrapping and the carry-over of a trailing full stop or comma work as in gyou2.
            If w >= su * 2 Or zind > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + zind, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                space = zind
                w = 0
                yy += kukan
                zind = 0

            End If
            st = st.Remove(0, 1)
        Next
        g10.Dispose()
        img10.Dispose()
    End Sub


    ''' <summary>
    ''' Draws the whole sheet once when the form loads, reading options and question data from
    ''' Form41. The upper half is the question sheet, and the lower half repeats it 1040 pixels down
    ''' with answers added. moniti(1) chooses layout 1 (a numbered question text) or layout 4 (each
    ''' question split into three parts around a ruled line). Any other value leaves only the titles
    ''' and name boxes.
    ''' </summary>
    Private Sub Form43_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim qnum As Integer
        Dim qsu As Integer

        ' RadioButton1 selects the bold font set; every later call to gyou2 draws with these
        ' choices.
        If Form41.RadioButton1.Checked = True Then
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
        Dim kotae As String
        Dim bunsi As String
        Dim bunbo As String
        Dim stk As String
        Dim stc As String
        Dim sind As Integer
        Dim w As Integer
        Dim w1 As Integer


        ' Copies indexes 0 to 100 from Form41; mondai has room for 121 entries, but only these are
        ' filled here.
        For i = 0 To 100
            mondai(i) = Form41.mondai(i)
            moniti(i) = Form41.moniti(i)
            monstkota(i) = Form41.monstkota(i)
            monkotas(i) = Form41.monkotas(i)

        Next

        ' Values 2 and 22 are drawn with layout 1.
        If moniti(1) = 2 Or moniti(1) = 22 Then
            moniti(1) = 1
        End If

        ' The new bitmap starts out transparent, so it is filled white before anything is drawn.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 picks a title of 小テスト plus TextBox1 at x 190; otherwise TextBox2 alone is
        ' drawn at x 100.
        If Form41.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form41.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form41.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        ' RadioButton3 adds a boxed line for class, number and name at the top right.
        If Form41.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' tx is the vertical offset of the answer half, and ty is the indent of the "=" lines
        ' under each question on that half.
        Dim tx As Integer
        Dim ty As Integer
        tx = 1040
        ty = 70

        If Form41.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form41.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + tx)
        Else
            g.DrawString(Form41.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + tx)
        End If

        If Form41.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + tx)
            g.DrawRectangle(pen1b, 740, 30 + tx, 550, 60)
        End If

        ' Layout 1: the heading mondai(0) wraps at su 20, then questions 1 to 6 are laid out in
        ' two columns, odd ones at x 0 and even ones at x 650. Each pair shares a row, and rows
        ' are 250 pixels apart: (1) and (2) start at y 150, (3) and (4) at 400, and (5) and (6) at
        ' 650. Each number is written with full-width digits.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)

            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i - 100, "(" & StrConv(i.ToString, vbWide) & ")  " & mondai(i), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" & StrConv(i.ToString, vbWide) & ")  " & mondai(i), 30)

                End If
            Next
        End If
        ' The answer half uses the same positions 1040 pixels lower but wraps at su 35, so lines
        ' may break differently. Under each question it draws up to three lines: "=" plus
        ' monstkota(i), monstkota(i + 10) and monstkota(i + 20), indented by ty and placed 50, 100
        ' and 150 pixels down. An entry that is empty or Nothing is skipped, because VB compares
        ' Nothing as equal to "".
        If moniti(1) = 1 Then
            gyou2(0, 90 + tx, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + tx - 100, "(" & StrConv(i.ToString, vbWide) & ")  " & mondai(i), 35)
                    If monstkota(i) <> "" Then
                        gyou2(ty + 650, 125 * i + tx - 100 + 50, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(ty + 650, 125 * i + tx + 50 - 100 + 50, "=" & monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(ty + 650, 125 * i + tx + 100 - 100 + 50, "=" & monstkota(i + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * i + 125 + tx - 100, "(" & StrConv(i.ToString, vbWide) & ")  " & mondai(i), 35)
                    If monstkota(i) <> "" Then
                        gyou2(ty, 125 * i + 125 + tx - 100 + 50, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(ty, 125 * i + 125 + tx + 50 - 100 + 50, "=" & monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(ty, 125 * i + 125 + tx + 100 - 100 + 50, "=" & monstkota(i + 20), 35)
                    End If
                End If
            Next
        End If


        ' Back to the question half for layout 4.
        tx = 0
        ' moniti(10) = 3 lengthens each ruled line in layout 4 by 30 pixels.
        If moniti(10) = 3 Then
            w1 = 30
        Else
            w1 = 0
        End If

        ' Layout 4: each mondai(i) holds three parts separated by backslashes, which split into
        ' stk, stc and bunsi; for example, "a\b\c" gives "a", "b" and "c". A question with fewer
        ' than two backslashes makes IndexOf return -1, and Substring throws. stc is drawn 100
        ' pixels right of the number and 30 pixels lower, stk at x + 140 on the top line, and
        ' bunsi at x + 140 on the lower line. A rule 72 pixels down runs 180 pixels from x + 100,
        ' or 210 when moniti(10) is 3.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                stk = ""
                stc = ""
                bunsi = ""
                kotae = mondai(i)
                sind = kotae.IndexOf("\")

                stk = kotae.Substring(0, sind)
                kotae = kotae.Substring(sind + 1)
                sind = kotae.IndexOf("\")
                stc = kotae.Substring(0, sind)
                bunsi = kotae.Substring(sind + 1)
                If i Mod 2 = 0 Then
                    gyou2(650, 125 * i + tx - 100, "(" & StrConv(i.ToString, vbWide) & ")", 35)
                    gyou2(750, 125 * i + tx - 100 + 30, stc, 15)
                    gyou2(790, 125 * i + tx - 100, stk, 15)
                    gyou2(790, 125 * i + tx - 100 + 30, bunsi, 15)
                    g.DrawLine(pen1b, 750, 125 * i + tx - 100 + 72, 930 + w1, 125 * i + tx - 100 + 72)

                Else
                    gyou2(0, 125 * i + 125 + tx - 100, "(" & StrConv(i.ToString, vbWide) & ")", 35)
                    gyou2(0 + 100, 125 * i + 125 - 100 + tx + 30, stc, 15)
                    gyou2(0 + 40 + 100, 125 * i + 125 - 100 + tx, stk, 15)
                    gyou2(0 + 40 + 100, 125 * i + 125 - 100 + tx + 30, bunsi, 15)
                    g.DrawLine(pen1b, 100, 125 * i + 125 - 100 + 72, 280 + w1, 125 * i + 125 - 100 + 72)
                End If
            Next
        End If
        ' w is reused here as a horizontal shift for the answer half; at 0 it keeps the columns
        ' where they are on the question half.
        w = 0
        tx = 1040

        ' The answer half repeats layout 4 with tx = 1040 and adds monkotas(i) at x + 140, 60
        ' pixels below the top of the row.
        If moniti(1) = 4 Then
            gyou2(0, 90 + tx, mondai(0), 20)
            For i = 1 To 6
                stk = ""
                stc = ""
                bunsi = ""
                kotae = mondai(i)
                sind = kotae.IndexOf("\")

                stk = kotae.Substring(0, sind)
                kotae = kotae.Substring(sind + 1)
                sind = kotae.IndexOf("\")
                stc = kotae.Substring(0, sind)
                bunsi = kotae.Substring(sind + 1)
                If i Mod 2 = 0 Then
                    gyou2(650 + w, 125 * i + tx - 100, "(" & StrConv(i.ToString, vbWide) & ")", 35)
                    gyou2(650 + w + 100, 125 * i + tx - 100 + 30, stc, 15)
                    gyou2(650 + w + 100 + 40, 125 * i + tx - 100, stk, 15)
                    gyou2(650 + w + 100 + 40, 125 * i + tx - 100 + 30, bunsi, 15)
                    g.DrawLine(pen1b, 650 + w + 100, 125 * i + tx - 100 + 72, 650 + w + 100 + 180 + w1, 125 * i + tx - 100 + 72)
                    gyou2(650 + w + 100 + 40, 125 * i + tx - 100 + 60, monkotas(i), 15)
                Else
                    gyou2(0 + w, 125 * i + 125 + tx - 100, "(" & StrConv(i.ToString, vbWide) & ")", 35)
                    gyou2(0 + w + 100, 125 * i + 125 - 100 + tx + 30, stc, 15)
                    gyou2(0 + w + 40 + 100, 125 * i + 125 - 100 + tx, stk, 15)
                    gyou2(0 + w + 40 + 100, 125 * i + 125 - 100 + tx + 30, bunsi, 15)
                    g.DrawLine(pen1b, 100 + w, 125 * i + tx + 125 - 100 + 72, 100 + w + 180 + w1, 125 * i + tx + 125 - 100 + 72)
                    gyou2(0 + w + 40 + 100, 125 * i + tx + 125 - 100 + 60, monkotas(i), 15)
                End If
            Next
        End If


        ' pd_PrintPage and PictureBox1_Click read the image back from PictureBox1.Image, so both
        ' see this bitmap.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks before copying the displayed sheet to the clipboard. Passing True to SetDataObject
    ''' keeps the data on the clipboard after the application exits. When no image is set nothing is
    ''' copied, but the confirmation message still appears.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim r As DialogResult
        r = MessageBox.Show("クリックボードにコピーしますか？",
    "",
     MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
        If r = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then Clipboard.SetDataObject(.Image, True)
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
