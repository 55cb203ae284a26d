' Lays out a printable test sheet as one bitmap. The load handler copies question data from Form51
' and picks a bold or regular font set. It then draws a question half at the top of a 1310x1940
' image and an answer half 1040 pixels lower. Every line of text goes through gyou2, which walks a
' marked-up string one character at a time, keeps a running x offset and width count, turns marker
' characters into superscripts, stretched brackets, roots, fractions and inline spans, and wraps
' to a new 40-pixel line when a width budget is used up. The finished bitmap goes into
' PictureBox1, where Button1 prints it scaled to the page margins and a click copies it to the
' clipboard. The fonttype fields are assigned only in the load handler, so gyou2 and gyou23 depend
' on it having run first.
Imports System.Text

Partial Public Class Form52
    ' 文字列の長さをバイト数で返す関数
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' Returns the byte count of the text in Shift_JIS, where half-width characters take one
        ' byte and full-width characters two. gyou2 and gyou23 compare this with the length of a
        ' single character to decide whether it is narrow or wide, so "a" gives 1 and "あ" gives 2.
        Dim cgSJis As Encoding
        cgSJis = Encoding.GetEncoding("Shift_JIS")
        LenB = cgSJis.GetByteCount(stTarget)
    End Function

    ' //文字列右取出関数
    '  //sTarget：対象文字列
    '  //iLenght：取り出す文字数
    '  //対象文字列の右部より、指定文字数分取り出し返す
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' Returns the last iLength characters, or the whole string when iLength exceeds its
        ' length. For example, sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab". A
        ' negative iLength puts the start index past the end, so Substring throws.
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If

    End Function

    ' //文字列左取出関数
    '  //sTarget：対象文字列
    '  //iLenght：取り出す文字数
    '  //対象文字列の左部より、指定文字数分取り出し返す
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' Returns the first iLength characters, or the whole string when iLength exceeds its
        ' length, so sLeft("abcde", 2) gives "ab". A negative iLength is passed straight to
        ' Substring, which throws ArgumentOutOfRangeException.
        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If

    End Function

    Dim memoryImage As Bitmap
    Public canvas As Bitmap = New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' Main sheet bitmap and its Graphics, drawn on by gyou2, gkakko and the load handler. The load
    ''' handler hands this same bitmap to PictureBox1, so printing and clipboard copy use whatever
    ''' was drawn here. At 1310x1940 it holds both halves, and the answer half starts at y = 1040.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As Bitmap = New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Smaller 300x600 surface that kakko and gyou23 draw onto instead of g. Coordinates passed to
    ''' those methods are relative to this bitmap, not to the sheet.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Font pool for the sheet. The load handler copies either the bold or the regular member of
    ''' each matching pair into fonttype1 to fonttype4. fnt, fntc, fnti, fntt and fntcc are used
    ''' directly by some drawing branches whichever set was chosen.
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
    ''' pen1b draws every fraction bar, root overline, arc and the name box on the sheet.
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
    ''' Question data copied from Form51 in the load handler. moniti(1) selects the layout (1, 2, 22
    ''' or 4) and moniti(10) selects offsets. mondai(0) is the first line under the title and
    ''' mondai(1..10) are the items. monstkota(i), monstkota(i + 10) and monstkota(i + 20) hold up
    ''' to three answer lines for item i, and monkotas(i) holds item i's answer in layout 4.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Active fonts: fonttype1 for ordinary characters, fonttype2 for small digits, fonttype3 for
    ''' lowercase Latin letters, fonttype4 for the title. They stay Nothing until the load handler
    ''' assigns them.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Builds a one-page print job for the sheet image. The print dialog and then the page-setup
    ''' dialog must both return OK, otherwise nothing is printed.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Dim pd As New Printing.PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        ' 印刷ダイアログ
        Dim pdialog As New PrintDialog()
        pdialog.Document = pd
        ' ページ設定ダイアログ
        Dim psdialog As New PageSetupDialog()
        psdialog.Document = pd
        ' PrintDocument.DefaultPageSettingsが設定される
        psdialog.PageSettings.Margins.Top = 150
        psdialog.PageSettings.Margins.Bottom = 150
        psdialog.PageSettings.Margins.Right = 150
        psdialog.PageSettings.Margins.Left = 150
        If pdialog.ShowDialog() = DialogResult.OK Then
            If psdialog.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws PictureBox1's image into the page's margin rectangle. It relies on the load handler
    ''' having set the image, since the Width reads need a non-Nothing image.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
        Dim target As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' The smaller of the two ratios keeps the whole image on the page. A 850x1100 page with
        ' 150 margins gives a 550x800 target. Since 550/1310 is about 0.42 and 800/1940 about
        ' 0.41, the scale is 0.41 and the image is drawn about 540x800, anchored at the top-left
        ' margin corner.
        Dim scale As Double = Math.Min(target.Width / pimg.Width, target.Height / pimg.Height)
        target = New Rectangle(target.X, target.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        ' The sheet is scaled to fit the margin bounds, keeping the proportions of the bitmap.
        e.Graphics.DrawImage(PictureBox1.Image, target)
        ' The sheet always fits on a single page, so no further PrintPage events are raised.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a "{" into a 30x60 white tile and stretches it onto g3 at width 30 and height bai, so
    ''' bai sets how tall the brace appears. The tile's top-left corner goes to (xx - 10, yy - 13).
    ''' The tile is opaque, so it paints white over anything already on g3 in that area.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim Img4BitMap5 As Bitmap = New Bitmap(30, 60)
        Dim Img4Graphics6 As Graphics = Graphics.FromImage(Img4BitMap5)
        Img4Graphics6.FillRectangle(Brushes.White, 0, 0, 30, 60)
        Img4Graphics6.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(Img4BitMap5, xx - 10, yy - 13, 30, bai)
        Img4Graphics6.Dispose()
        Img4BitMap5.Dispose()
    End Sub
    ''' <summary>
    ''' Works as kakko does, but stretches the brace onto the main sheet g instead of g3.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim Img4BitMap5 As Bitmap = New Bitmap(30, 60)
        Dim Img4Graphics6 As Graphics = Graphics.FromImage(Img4BitMap5)
        Img4Graphics6.FillRectangle(Brushes.White, 0, 0, 30, 60)
        Img4Graphics6.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(Img4BitMap5, xx - 10, yy - 13, 30, bai)
        Img4Graphics6.Dispose()
        Img4BitMap5.Dispose()
    End Sub


    ''' <summary>
    ''' Draws marked-up text st starting at (xx, yy) on g, handling one character per loop pass. nn
    ''' is the running x offset from xx, and bb is a width count in half-width units, where narrow
    ''' characters add 1 and wide ones 2. A new line starts when bb reaches su * 2 or nn passes 27 *
    ''' su, so with su = 35 a line holds up to 70 units or about 945 pixels. Spans opened by $,
    ''' &amp;, @, ¢ or # must be closed by the same marker, and # also needs a / inside; otherwise
    ''' IndexOf returns -1 and Strings.Left throws.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim nn, bb, bai1, k1s, i, iout1, iout1n1, iout1n2, iout1n2n, iout1n3, iout1s, iout1e, haba As Integer
        Dim rootx, rootn As Integer
        Dim s1, s2, s3 As String
        Dim bnn As Boolean

        Dim Img4BitMap As Bitmap = New Bitmap(50, 100)
        Dim Img4Graphics As Graphics = Graphics.FromImage(Img4BitMap)

        ' When bnn is on, plain denominator characters in fractions are drawn 4 pixels lower. Þ
        ' switches it on and Ý off, ß or á inside a denominator also switch it on, and it stays as
        ' set for the rest of the string.
        bnn = False
        bai1 = 40
        ' All positions below are relative to this shifted yy. Raised digits, numerators and
        ' stretched brackets are drawn at yy - 12, which is level with the caller's yy.
        yy = 12 + yy
        nn = 0
        bb = 0

        ' The pass count is fixed at the string's starting length, and each pass removes one
        ' character at its end. Span branches consume several characters at once, so they append
        ' spaces to keep st long enough. The extra passes draw those spaces, which are invisible
        ' but still advance nn and bb. An empty st draws nothing, because the loop runs zero
        ' times.
        For k1s = 1 To st.Length
            ' Strings.Left(st, 1) is the character being handled on this pass. It stays at the
            ' front of st until the Remove at the bottom of the loop.
            If Strings.Left(st, 1) = "Þ" Then
                bnn = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                bnn = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, k1s) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + nn, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    nn = nn + 22
                Else
                    nn = nn + 15
                End If
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "$" Then 'ルビ
                ' Span handling: drop the opening $ and append three spaces, find the closing $,
                ' and take the text between as s1. Then remove s1 and append s1.Length + 2 spaces,
                ' leaving the closing $ at the front for the loop's own Remove. For "$ab$x", s1 is
                ' "ab" and st becomes "$x" followed by seven spaces.
                st = st.Remove(0, 1) & "   "
                iout1 = st.IndexOf("$")
                s1 = Strings.Left(st, iout1)
                s3 = ""
                For i = 1 To s1.Length + 2
                    s3 = s3 & " "
                Next
                st = st.Remove(0, iout1) & s3
                g.DrawString(s1, fnti, Brushes.Black, xx + nn + 3, yy)
                ' Text in this span advances 32 pixels per character, wider than the 28 given to a
                ' normal full-width character, and adds one unit per character.
                nn = nn + s1.Length * 32
                bb = bb + s1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + nn + 3, yy - 12)
                nn = nn + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + nn + 3, yy - 12)
                nn = nn + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + nn + 3, yy)
                nn = nn + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + nn + 3, yy)
                nn = nn + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                Img4Graphics.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Img4Graphics.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(Img4BitMap, xx + nn + 5, yy - 12, 50, 200)
                nn = nn + 11
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                Img4Graphics.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Img4Graphics.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(Img4BitMap, xx + nn + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 pixels (14 - 5 + 3) against 11 for opening ones, and
                ' their tile is placed 2 pixels further left.
                nn = nn + 14 - 5 + 3
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                Img4Graphics.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Img4Graphics.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(Img4BitMap, xx + nn + 5, yy - 12, 50, 200)
                nn = nn + 11
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                Img4Graphics.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Img4Graphics.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(Img4BitMap, xx + nn + 3, yy - 12, 50, 200)
                nn = nn + 14 - 5 + 3
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                iout1 = st.IndexOf("&")
                s1 = Strings.Left(st, iout1)
                s3 = ""
                For i = 1 To s1.Length + 2
                    s3 = s3 & " "
                Next
                st = st.Remove(0, iout1) & s3
                g.DrawString("√", fnt, Brushes.Black, xx + nn + 3, yy)
                nn = nn + 19
                bb = bb + 1
                s2 = s1
                For i = 1 To s1.Length
                    If Strings.Left(s2, 1) >= "a" And Strings.Left(s2, k1s) < "{" Then
                        g.DrawString(Strings.Left(s2, 1), fonttype3, Brushes.Black, xx + nn, yy - 6 + 3)
                        If Strings.Left(s2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            nn = nn + 18
                        Else
                            nn = nn + 18
                        End If
                        bb = bb + 1
                    ElseIf Strings.Left(s2, 1) = "^" Then '7/5
                        g.DrawString("2", fntt, Brushes.Black, xx + nn, yy)
                        nn = nn + 10
                        bb = bb + 1
                    ElseIf Strings.Left(s2, 1) >= "'" And Strings.Left(s2, 1) < ":" Then '7/6
                        g.DrawString(Strings.Left(s2, 1), fonttype1, Brushes.Black, xx + nn, yy - 6 + 7)
                        nn = nn + 15
                        bb = bb + 1
                    Else
                        g.DrawString(Strings.Left(s2, 1), fonttype1, Brushes.Black, xx + nn, yy - 6 + 7)
                        nn = nn + 23
                        bb = bb + 1
                    End If
                    s2 = s2.Remove(0, 1)
                Next

                ' The overline ends 5 pixels past the last character and starts s1.Length * 16 -
                ' 10 pixels before the end of the span. For "&12&" the two digits take 30 pixels,
                ' so the line starts 22 pixels back from the end, 8 pixels inside the first digit.
                g.DrawLine(pen1b, xx + nn - s1.Length * 16 + 10, yy + 1, xx + nn + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                iout1 = st.IndexOf("@")
                s1 = Strings.Left(st, iout1)
                s3 = ""
                For i = 1 To s1.Length + 2
                    s3 = s3 & " "
                Next
                st = st.Remove(0, iout1) & s3
                g.DrawString(s1, fonttype1, Brushes.Black, xx + nn + 3, yy)
                nn = nn + s1.Length * 16
                bb = bb + s1.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                iout1 = st.IndexOf("¢")
                s1 = Strings.Left(st, iout1)
                s3 = ""
                For i = 1 To s1.Length + 2
                    s3 = s3 & " "
                Next
                st = st.Remove(0, iout1) & s3
                g.DrawString(s1, fonttype1, Brushes.Black, xx + nn + 3, yy)

                If s1.Length = 2 Then
                    g.DrawArc(pen1b, xx + nn + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + nn + 8, yy - 2, 36, 10, 185, 170)
                End If

                nn = nn + s1.Length * 16
                bb = bb + s1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + nn + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + nn + 3, yy + 8)
                nn = nn + 17
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + nn + 3, yy)
                nn = nn + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + nn + 3, yy - 12)
                nn = nn + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + nn + 3, yy - 12)
                nn = nn + 12
                bb = bb + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "
                iout1 = st.IndexOf("/")
                s1 = Strings.Left(st, iout1)
                ' The appended space runs, one of which contains a full-width space, keep st long
                ' enough for the fixed pass count after the fraction consumes many characters. As
                ' with other spans, the closing # is left for the loop's own Remove.
                st = st.Remove(0, iout1 + 1) & "                   　  "
                iout1 = st.IndexOf("#")
                s2 = Strings.Left(st, iout1)
                st = st.Remove(0, iout1) & "                    　 "
                nn = nn + 2
                If s1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + nn, yy)
                    nn = nn + 15
                    bb = bb + 1
                ElseIf s2 = "1" Then
                    g.DrawString(s1, fonttype1, Brushes.Black, xx + nn, yy)
                    nn = nn + s1.Length * 15
                    bb = bb + s1.ToString.Length
                Else
                    ' The shorter part is moved right by 7 pixels per missing character, about
                    ' half a character width, so it sits centred against the longer part. For
                    ' "#1/12#" iout1n1 is 7, so the numerator 1 starts 7 pixels right of the
                    ' denominator's start.
                    If s1.ToString.Length < s2.ToString.Length Then
                        iout1n1 = (s2.ToString.Length - s1.ToString.Length) * 7
                        iout1 = xx + nn + 5
                        iout1n2n = 0
                        iout1s = 0
                        iout1e = 0
                        iout1n3 = 0
                        iout1n2 = 0
                        For i = 0 To s1.Length - 1
                            ' A √ in the numerator sets iout1n2n to 6 and iout1n3 to 2, and
                            ' records rootx, the x where the radicand starts. rootn counts the
                            ' characters from the √ to the end of the numerator, and that count
                            ' sets the overline length.
                            If s1.Substring(i, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, iout1 + iout1n1, yy - 12)
                                iout1s = iout1 + 15 + 5
                                iout1 = iout1 + 15 + 2
                                iout1n2n = 6
                                iout1n3 = 2
                                rootx = iout1
                                rootn = s1.Length - s1.IndexOf("√")
                            ElseIf s1.Substring(i, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, iout1 + iout1n1, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, iout1 + iout1n1, yy - 4)
                                iout1 = iout1 + 14
                            ElseIf s1.Substring(i, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, iout1 + iout1n1 + 4, yy - 12)
                                iout1 = iout1 + 10
                            ElseIf s1.Substring(i, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, iout1 + iout1n1 + 4, yy - 12)
                                iout1 = iout1 + 10
                            ElseIf s1.Substring(i, 1) >= "a" And s1.Substring(i, 1) <= "z" Then
                                g.DrawString(s1.Substring(i, 1), fonttype3, Brushes.Black, iout1 + iout1n1, yy - 12 - 5 + 2)
                                iout1 = iout1 + 14
                            Else
                                g.DrawString(s1.Substring(i, 1), fonttype1, Brushes.Black, iout1 + iout1n1, yy - 12)
                                iout1 = iout1 + 14
                            End If
                            If iout1n2n = 6 Then
                                If s1.Substring(i, 1) = "+" Or s1.Substring(i, 1) = "-" Then iout1n2 = iout1 + 5 - 14
                            End If
                        Next i
                        ' The overline over the radicand runs 15 pixels per counted character
                        ' minus 7, shifted by the centring offset. For a numerator "√3" under a
                        ' longer denominator, rootn is 2, so the line is 23 pixels long, drawn at
                        ' yy - 11.
                        If s1.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, rootx + iout1n1, yy - 11, rootx + iout1n1 + 15 * rootn - 7, yy - 11)
                        End If
                        ' Denominator characters sit on a fixed 15-pixel grid one line below the
                        ' numerator. ß and á draw a √ followed by a short overline 10 or 25 pixels
                        ' long, and set bnn so the following plain characters drop 4 pixels.
                        For i = 0 To s2.Length - 1
                            If s2.Substring(i, 1) >= "a" And s2.Substring(i, 1) <= "z" Then
                                g.DrawString(s2.Substring(i, 1), fonttype3, Brushes.Black, xx + nn + 5 + 15 * i, 23 + yy - 12 - 5 + 2)
                            ElseIf s2.Substring(i, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + nn + 5 + 5 + 15 * i, 23 + yy - 12 + 2)
                            ElseIf s2.Substring(i, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, xx + nn + 5 + 5 + 15 * i, 23 + yy - 12 + 2)
                            ElseIf s2.Substring(i, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + nn + 5 + 15 * i, 23 + yy - 8)
                                bnn = True
                                g.DrawLine(pen1b, xx + nn + 15 + 15 * (i + 1), 25 + yy - 9, xx + nn + 15 + 15 * (i + 1) + 10, 25 + yy - 9)
                            ElseIf s2.Substring(i, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + nn + 5 + 15 * i, 23 + yy - 8)
                                bnn = True
                                g.DrawLine(pen1b, xx + nn + 15 + 15 * (i + 1), 25 + yy - 9, xx + nn + 15 + 15 * (i + 1) + 25, 25 + yy - 9)
                            Else
                                If Not bnn Then
                                    g.DrawString(s2.Substring(i, 1), fonttype1, Brushes.Black, xx + nn + 5 + 15 * i, 23 + yy - 12)
                                Else
                                    g.DrawString(s2.Substring(i, 1), fonttype1, Brushes.Black, xx + nn + 5 + 15 * i, 23 + yy - 8)
                                End If

                            End If
                        Next
                        ' Bar width is 13 pixels per denominator character plus 5. For "#1/12#"
                        ' haba is 31, so the bar runs from nn + 5 to nn + 44 at yy + 13 and nn
                        ' advances 43. bb adds the denominator length plus one, here 3.
                        haba = s2.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + nn + 5, 25 + yy - 12, xx + nn + haba + 13, 25 + yy - 12)
                        nn = nn + haba + 7 + 5
                        bb = bb + s2.ToString.Length + 1
                    Else
                        ' When the numerator is at least as long, the denominator is shifted right
                        ' by 7 pixels per missing character, plus 2 when the numerator holds a
                        ' root.
                        iout1n1 = (s1.ToString.Length - s2.ToString.Length) * 7
                        iout1 = xx + nn + 5
                        iout1n2n = 0
                        iout1s = 0
                        iout1e = 0
                        iout1n3 = 0
                        iout1n2 = 0
                        For i = 0 To s1.Length - 1
                            If s1.Substring(i, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, iout1, yy - 12)
                                iout1s = iout1 + 15 + 5
                                iout1 = iout1 + 15 + 2
                                iout1n2n = 6
                                iout1n3 = 2
                            ElseIf s1.Substring(i, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, iout1, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, iout1, yy - 4)
                                iout1 = iout1 + 14
                            ElseIf s1.Substring(i, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, iout1 + 4, yy - 12)
                                iout1 = iout1 + 10
                            ElseIf s1.Substring(i, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, iout1 + 4, yy - 12)
                                iout1 = iout1 + 10
                            ElseIf s1.Substring(i, 1) >= "a" And s1.Substring(i, 1) <= "z" Then
                                g.DrawString(s1.Substring(i, 1), fonttype3, Brushes.Black, iout1, yy - 12 - 5)
                                iout1 = iout1 + 14
                            Else
                                g.DrawString(s1.Substring(i, 1), fonttype1, Brushes.Black, iout1, yy - 12)
                                iout1 = iout1 + 14
                            End If
                            ' After a √, each + or - records a position 5 pixels into that sign; a
                            ' later sign overwrites an earlier one, so the last sign wins.
                            If iout1n2n = 6 Then
                                If s1.Substring(i, 1) = "+" Or s1.Substring(i, 1) = "-" Then
                                    iout1n2 = iout1 + 5 - 14
                                End If
                            End If
                        Next i
                        ' With a root in the numerator, the overline starts 3 pixels past the end
                        ' of the √. It stops at the recorded + or - if one followed the √,
                        ' otherwise 5 pixels past the last numerator character.
                        If iout1n2n = 6 Then
                            iout1e = iout1 + 5

                            If iout1e > iout1n2 And iout1n2 > 0 Then
                                g.DrawLine(pen1b, iout1s, yy - 11, iout1n2, yy - 11)
                            Else
                                g.DrawLine(pen1b, iout1s, yy - 11, iout1e, yy - 11)

                            End If
                        End If
                        For i = 0 To s2.Length - 1
                            If s2.Substring(i, 1) >= "a" And s2.Substring(i, 1) <= "z" Then
                                g.DrawString(s2.Substring(i, 1), fonttype3, Brushes.Black, xx + nn + 5 + iout1n1 + iout1n3 + 15 * i, 23 + yy - 12 - 5 + 2)
                            ElseIf s2.Substring(i, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + nn + 5 + iout1n1 + iout1n3 + 15 * i, 23 + yy - 12 + 2)
                            ElseIf s2.Substring(i, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, xx + nn + 5 + iout1n1 + iout1n3 + 15 * i, 23 + yy - 12 + 2)
                            ElseIf s2.Substring(i, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + nn + 5 + iout1n1 + iout1n3 + 15 * i, 23 + yy - 8)
                                bnn = True
                                g.DrawLine(pen1b, xx + nn + 15 + iout1n1 + iout1n3 + 15 * (i + 1), 25 + yy - 9, xx + nn + 15 + iout1n1 + iout1n3 + 15 * (i + 1) + 10, 25 + yy - 9)
                            ElseIf s2.Substring(i, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + nn + 5 + iout1n1 + iout1n3 + 15 * i, 23 + yy - 8)
                                bnn = True
                                g.DrawLine(pen1b, xx + nn + 15 + iout1n1 + iout1n3 + 15 * (i + 1), 25 + yy - 9, xx + nn + 15 + iout1n1 + iout1n3 + 15 * (i + 1) + 25, 25 + yy - 9)
                            Else
                                If Not bnn Then
                                    g.DrawString(s2.Substring(i, 1), fonttype1, Brushes.Black, xx + nn + 5 + iout1n1 + iout1n3 + 15 * i, 23 + yy - 12)
                                Else
                                    g.DrawString(s2.Substring(i, 1), fonttype1, Brushes.Black, xx + nn + 5 + iout1n1 + iout1n3 + 15 * i, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' Bar width is 14 pixels per numerator character plus 5, and a root widens
                        ' the bar by 6 more. For "#12/5#" haba is 33, the bar runs from nn + 5 to
                        ' nn + 40, the denominator is shifted 7 right, and nn advances 40.
                        haba = s1.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + nn + 5, 25 + yy - 12, xx + nn + haba + 7 + iout1n2n, 25 + yy - 12)
                        nn = nn + haba + 7 + 5 + iout1n2n - 5
                        bb = bb + s1.ToString.Length + 1
                    End If
                End If
            Else
                ' Any other character is drawn in fonttype1 on the line. If its Shift_JIS byte
                ' count equals its length it is narrow, taking 14 pixels and 1 unit. Otherwise it
                ' is wide, taking 28 pixels and 2 units, except the degree sign, which advances
                ' only 12 pixels.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + nn, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    nn = nn + 14
                    bb = bb + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        nn = nn + 12
                    Else
                        nn = nn + 28
                    End If
                    bb = bb + 2
                End If
            End If

            ' Wrap check, run after each character. If the next character is a Japanese or ASCII
            ' period or comma, it is drawn at the end of this line and dropped, with a space
            ' appended to keep the length, so it does not open the next line. Mid(st, 2, 1) looks
            ' one past the current character, which is still at the front.
            If bb >= su * 2 Or nn > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + nn, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                iout1 = nn
                bb = 0
                ' The next line starts 40 pixels lower, back at the left edge xx.
                yy = yy + bai1
                nn = 0
            End If

            ' Consumes the character just handled, so the next pass sees the following one at the
            ' front.
            st = st.Remove(0, 1)
        Next
        ' The tile bitmap and its Graphics are created per call and released here, after the loop
        ' has finished with them.
        Img4Graphics.Dispose()
        Img4BitMap.Dispose()
    End Sub
    ''' <summary>
    ''' Same walk, widths and wrapping as gyou2, but drawn onto g3. It has no Þ/Ý toggle, treats
    ''' exactly a to z as lowercase letters, and draws root-span characters in fntcc and fnt instead
    ''' of the chosen font set. Its fraction denominators distinguish only lowercase letters from
    ''' other characters, with no root markers or downward shift.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim nn, bb, bai1, k1s, i, iout1, iout1n1, iout1n2, iout1n2n, iout1n3, iout1s, iout1e, haba As Integer
        Dim rootx, rootn As Integer
        Dim s1, s2, s3 As String
        Dim Img4BitMap As Bitmap = New Bitmap(50, 100)
        Dim Img4Graphics As Graphics = Graphics.FromImage(Img4BitMap)

        bai1 = 40
        yy = 12 + yy
        nn = 0
        bb = 0

        ' As in gyou2, the pass count is the starting length, and span branches pad st with spaces
        ' so later passes have characters to remove.
        For k1s = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + nn, yy - 6 + 2)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    nn = nn + 22
                Else

                    nn = nn + 15
                End If
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "$" Then 'ルビ

                st = st.Remove(0, 1) & "   "
                iout1 = st.IndexOf("$")
                s1 = Strings.Left(st, iout1)
                s3 = ""
                For i = 1 To s1.Length + 2
                    s3 = s3 & " "
                Next
                st = st.Remove(0, iout1) & s3
                g3.DrawString(s1, fnti, Brushes.Black, xx + nn + 3, yy)
                nn = nn + s1.Length * 32
                bb = bb + s1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + nn + 3, yy - 12)
                nn = nn + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + nn + 3, yy - 12)
                nn = nn + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + nn + 3, yy)
                nn = nn + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + nn + 3, yy)
                nn = nn + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                Img4Graphics.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Img4Graphics.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(Img4BitMap, xx + nn + 5, yy - 12, 50, 200)
                nn = nn + 11
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                Img4Graphics.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Img4Graphics.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(Img4BitMap, xx + nn + 3, yy - 12, 50, 200)
                nn = nn + 14 - 5 + 3
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                Img4Graphics.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Img4Graphics.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(Img4BitMap, xx + nn + 5, yy - 12, 50, 200)
                nn = nn + 11
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                Img4Graphics.FillRectangle(Brushes.White, 0, 0, 50, 100)
                Img4Graphics.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(Img4BitMap, xx + nn + 3, yy - 12, 50, 200)
                nn = nn + 14 - 5 + 3
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                iout1 = st.IndexOf("&")
                s1 = Strings.Left(st, iout1)
                s3 = ""
                For i = 1 To s1.Length + 2
                    s3 = s3 & " "
                Next
                st = st.Remove(0, iout1) & s3
                g3.DrawString("√", fnt, Brushes.Black, xx + nn + 3, yy)
                nn = nn + 19
                bb = bb + 1
                s2 = s1
                For i = 1 To s1.Length
                    If Strings.Left(s2, 1) >= "a" And Strings.Left(s2, k1s) < "{" Then
                        g3.DrawString(Strings.Left(s2, 1), fntcc, Brushes.Black, xx + nn, yy - 6 + 3)
                        If Strings.Left(s2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            nn = nn + 18
                        Else
                            nn = nn + 18
                        End If
                        bb = bb + 1
                    ElseIf Strings.Left(s2, 1) = "^" Then '7/5
                        g3.DrawString("2", fntt, Brushes.Black, xx + nn, yy)
                        nn = nn + 10
                        bb = bb + 1
                    ElseIf Strings.Left(s2, 1) >= "'" And Strings.Left(s2, 1) < ":" Then
                        g3.DrawString(Strings.Left(s2, 1), fnt, Brushes.Black, xx + nn, yy - 6 + 7)
                        nn = nn + 15
                        bb = bb + 1
                    Else
                        g3.DrawString(Strings.Left(s2, 1), fnt, Brushes.Black, xx + nn, yy - 6 + 7)
                        nn = nn + 23
                        bb = bb + 1
                    End If
                    s2 = s2.Remove(0, 1)
                Next

                g3.DrawLine(pen1b, xx + nn - s1.Length * 16 + 10, yy + 1, xx + nn + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                iout1 = st.IndexOf("@")
                s1 = Strings.Left(st, iout1)
                s3 = ""
                For i = 1 To s1.Length + 2
                    s3 = s3 & " "
                Next
                st = st.Remove(0, iout1) & s3
                g3.DrawString(s1, fonttype1, Brushes.Black, xx + nn + 3, yy)
                nn = nn + s1.Length * 16
                bb = bb + s1.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                iout1 = st.IndexOf("¢")
                s1 = Strings.Left(st, iout1)
                s3 = ""
                For i = 1 To s1.Length + 2
                    s3 = s3 & " "
                Next
                st = st.Remove(0, iout1) & s3
                g3.DrawString(s1, fonttype1, Brushes.Black, xx + nn + 3, yy)
                If s1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + nn + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + nn + 8, yy - 2, 36, 10, 185, 170)
                End If
                nn = nn + s1.Length * 16
                bb = bb + s1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + nn + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + nn + 3, yy + 8)
                nn = nn + 17
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + nn + 3, yy)
                nn = nn + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + nn + 3, yy - 12)
                nn = nn + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + nn + 3, yy - 12)
                nn = nn + 12
                bb = bb + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "
                iout1 = st.IndexOf("/")
                s1 = Strings.Left(st, iout1)
                st = st.Remove(0, iout1 + 1) & "                   　  "
                iout1 = st.IndexOf("#")
                s2 = Strings.Left(st, iout1)
                st = st.Remove(0, iout1) & "                    　 "
                nn = nn + 2
                If s1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + nn, yy)
                    nn = nn + 15
                    bb = bb + 1
                ElseIf s2 = "1" Then
                    g3.DrawString(s1, fonttype1, Brushes.Black, xx + nn, yy)
                    nn = nn + s1.Length * 15
                    bb = bb + s1.ToString.Length
                Else
                    If s1.ToString.Length < s2.ToString.Length Then
                        iout1n1 = (s2.ToString.Length - s1.ToString.Length) * 7
                        iout1 = xx + nn + 5
                        iout1n2n = 0
                        iout1s = 0
                        iout1e = 0
                        iout1n3 = 0
                        iout1n2 = 0
                        For i = 0 To s1.Length - 1
                            If s1.Substring(i, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, iout1 + iout1n1, yy - 12)
                                iout1s = iout1 + 15 + 5
                                iout1 = iout1 + 15 + 2
                                iout1n2n = 6
                                iout1n3 = 2
                                rootx = iout1
                                rootn = s1.Length - s1.IndexOf("√")
                            ElseIf s1.Substring(i, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, iout1 + iout1n1, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, iout1 + iout1n1, yy - 4)
                                iout1 = iout1 + 14
                            ElseIf s1.Substring(i, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, iout1 + iout1n1 + 4, yy - 12)
                                iout1 = iout1 + 10
                            ElseIf s1.Substring(i, 1) >= "a" And s1.Substring(i, 1) <= "z" Then
                                g3.DrawString(s1.Substring(i, 1), fonttype3, Brushes.Black, iout1 + iout1n1, yy - 12 - 5 + 2)
                                iout1 = iout1 + 14
                            Else
                                g3.DrawString(s1.Substring(i, 1), fonttype1, Brushes.Black, iout1 + iout1n1, yy - 12)
                                iout1 = iout1 + 14
                            End If
                            If iout1n2n = 6 Then
                                If s1.Substring(i, 1) = "+" Or s1.Substring(i, 1) = "-" Then iout1n2 = iout1 + 5 - 14
                            End If
                        Next
                        If s1.IndexOf("√") >= 0 Then
                            g3.DrawLine(pen1b, rootx + iout1n1, yy - 11, rootx + iout1n1 + 15 * rootn - 7, yy - 11)
                        End If
                        For i = 0 To s2.Length - 1
                            If s2.Substring(i, 1) >= "a" And s2.Substring(i, 1) <= "z" Then
                                g3.DrawString(s2.Substring(i, 1), fonttype3, Brushes.Black, xx + nn + 5 + 15 * i, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(s2.Substring(i, 1), fonttype1, Brushes.Black, xx + nn + 5 + 15 * i, 23 + yy - 12)
                            End If
                        Next
                        haba = s2.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + nn + 5, 25 + yy - 12, xx + nn + haba + 13, 25 + yy - 12)
                        nn = nn + haba + 7 + 5
                        bb = bb + s2.ToString.Length + 1
                    Else
                        iout1n1 = (s1.ToString.Length - s2.ToString.Length) * 7
                        iout1 = xx + nn + 5
                        iout1n2n = 0
                        iout1s = 0
                        iout1e = 0
                        iout1n3 = 0
                        iout1n2 = 0
                        For i = 0 To s1.Length - 1
                            If s1.Substring(i, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, iout1, yy - 12)
                                iout1s = iout1 + 15 + 5
                                iout1 = iout1 + 15 + 2
                                iout1n2n = 6
                                iout1n3 = 2
                            ElseIf s1.Substring(i, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, iout1, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, iout1, yy - 4)
                                iout1 = iout1 + 14
                            ElseIf s1.Substring(i, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, iout1 + 4, yy - 12)
                                iout1 = iout1 + 10
                            ElseIf s1.Substring(i, 1) >= "a" And s1.Substring(i, 1) <= "z" Then
                                g3.DrawString(s1.Substring(i, 1), fonttype3, Brushes.Black, iout1, yy - 12 - 5 + 2)
                                iout1 = iout1 + 14
                            Else
                                g3.DrawString(s1.Substring(i, 1), fonttype1, Brushes.Black, iout1, yy - 12)
                                iout1 = iout1 + 14
                            End If
                            If iout1n2n = 6 Then
                                If s1.Substring(i, 1) = "+" Or s1.Substring(i, 1) = "-" Then
                                    iout1n2 = iout1 + 5 - 14
                                End If
                            End If
                        Next i
                        If iout1n2n = 6 Then
                            iout1e = iout1 + 5

                            If iout1e > iout1n2 And iout1n2 > 0 Then
                                g3.DrawLine(pen1b, iout1s, yy - 11, iout1n2, yy - 11)
                            Else
                                g3.DrawLine(pen1b, iout1s, yy - 11, iout1e, yy - 11)

                            End If

                        End If
                        For i = 0 To s2.Length - 1
                            If s2.Substring(i, 1) >= "a" And s2.Substring(i, 1) <= "z" Then
                                g3.DrawString(s2.Substring(i, 1), fonttype3, Brushes.Black, xx + nn + 5 + iout1n1 + iout1n3 + 15 * i, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(s2.Substring(i, 1), fonttype1, Brushes.Black, xx + nn + 5 + iout1n1 + iout1n3 + 15 * i, 23 + yy - 12)
                            End If
                        Next
                        haba = s1.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + nn + 5, 25 + yy - 12, xx + nn + haba + 7 + iout1n2n, 25 + yy - 12)
                        nn = nn + haba + 7 + 5 + iout1n2n - 5
                        bb = bb + s1.ToString.Length + 1
                    End If
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + nn, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then

                    nn = nn + 14

                    bb = bb + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        nn = nn + 12
                    Else
                        nn = nn + 28
                    End If

                    bb = bb + 2
                End If
            End If

            ' Same wrap rule as gyou2. With su = 15 a line ends after 30 units or more than 405
            ' pixels, and a trailing period or comma is kept on the line it follows.
            If bb >= su * 2 Or nn > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + nn, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                iout1 = nn
                bb = 0
                yy = yy + bai1
                nn = 0
            End If

            st = st.Remove(0, 1)
        Next
        Img4Graphics.Dispose()
        Img4BitMap.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the whole sheet: choose fonts, copy data from Form51, clear to white, draw the
    ''' titles, draw the question and answer halves for the layout in moniti(1), then show the
    ''' bitmap.
    ''' </summary>
    Private Sub Form52_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Form51.RadioButton1 selects the bold font set for characters, small digits, letters and
        ' title; otherwise the regular set is used.
        If Form51.RadioButton1.Checked Then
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
        Dim nn, bb, i, iout1, iout1n1 As Integer
        Dim s1, s2, s3, s4 As String

        ' Copies indices 0 through 100 from Form51. The layouts below read monstkota up to index
        ' 30.
        For i = 0 To 100
            mondai(i) = Form51.mondai(i)
            moniti(i) = Form51.moniti(i)
            monstkota(i) = Form51.monstkota(i)
            monkotas(i) = Form51.monkotas(i)
        Next

        ' A new Bitmap starts fully transparent, so this white fill gives the sheet an opaque
        ' background before anything is drawn.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' With Form51.RadioButton40 checked, the title is a fixed prefix plus TextBox1 at x 190;
        ' otherwise it is TextBox2 at x 100. RadioButton3 adds a boxed name field at the top
        ' right.
        If Form51.RadioButton40.Checked Then
            g.DrawString("小テスト" & Form51.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form51.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)

        End If
        If Form51.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If


        ' nn is reused as the vertical offset of the answer half, 1040. bb is reused as the x
        ' offset of answer lines from each item's column start: 400 or 300 for moniti(10) values 2
        ' and 3, and 350 otherwise.
        nn = 1040
        bb = 350
        If moniti(10) = 2 Then
            bb = 400
        End If
        If moniti(10) = 3 Then
            bb = 300
        End If
        If moniti(10) = 4 Then
            bb = 350
        End If

        ' The answer half repeats the title with a fixed suffix, 1040 pixels lower.
        If Form51.RadioButton40.Checked Then
            g.DrawString("小テスト" & Form51.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + nn)
        Else
            g.DrawString(Form51.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + nn)

        End If
        If Form51.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + nn)
            g.DrawRectangle(pen1b, 740, 30 + nn, 550, 60)
        End If


        ' Layout 1, question half: mondai(0) at y 90 with a narrower wrap budget of 20, then the
        ' items in two columns. Odd items go at x 0 and y 75i + 75, even items at x 650 and y 75i,
        ' so items 1 and 2 share y 150, 3 and 4 share y 300, and 9 and 10 share y 750. Labels 1 to
        ' 9 use full-width digits via StrConv, and item 10 is drawn separately with "(10)".
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 9

                If i Mod 2 = 0 Then
                    gyou2(650, 75 * i, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(i), 30)
                Else
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(i), 30)
                End If
            Next
            gyou2(650, 1 * 750, "(10)" & "  " & mondai(10), 30)
        End If
        ' Layout 1, answer half: the same grid moved down by nn, with a wrap budget of 35. Up to
        ' three answer lines prefixed "=" follow each item, bb pixels right of the column start
        ' and 50 pixels apart. An empty entry is skipped, and since VB compares Nothing equal to
        ' "", unset entries are skipped too.
        If moniti(1) = 1 Then

            gyou2(0, 90 + nn, mondai(0), 20)
            For i = 1 To 10

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 750 + nn, "(10)" & "  " & mondai(10), 35)
                    Else
                        gyou2(650, 75 * i + nn, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(i), 35)
                    End If
                    ' With moniti(10) = 6, bb becomes 70 and two answer lines go under the item,
                    ' 50 and 100 pixels below it. For item 3 the item is at y 1340 and its answers
                    ' at (70, 1390) and (70, 1440).
                    If moniti(10) = 6 Then
                        bb = 70
                        If monstkota(i) <> "" Then gyou2(bb + 650, 75 * i + 50 + nn, "=" & monstkota(i), 35)

                        If monstkota(i + 10) <> "" Then gyou2(bb + 650, 75 * i + 100 + nn, "=" & monstkota(i + 10), 35)
                    Else
                        ' Otherwise the answers start level with the item. For item 2 with the
                        ' default bb of 350, they go at x 1000 and y 1190, 1240 and 1290.
                        If monstkota(i) <> "" Then gyou2(bb + 650, 75 * i + nn, "=" & monstkota(i), 35)

                        If monstkota(i + 10) <> "" Then gyou2(bb + 650, 75 * i + 50 + nn, "=" & monstkota(i + 10), 35)
                        If monstkota(i + 20) <> "" Then gyou2(bb + 650, 75 * i + 100 + nn, "=" & monstkota(i + 20), 35)
                    End If

                Else
                    gyou2(0, 75 * i + 75 + nn, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(i), 35)
                    If moniti(10) = 6 Then
                        bb = 70
                        If monstkota(i) <> "" Then gyou2(bb, 75 * i + 75 + nn + 50, "=" & monstkota(i), 35)

                        If monstkota(i + 10) <> "" Then gyou2(bb, 75 * i + 75 + nn + 100, "=" & monstkota(i + 10), 35)
                    Else
                        '2020/07/01 20:48
                        If monstkota(i) <> "" Then gyou2(bb, 75 * i + 75 + nn, "=" & monstkota(i), 35)

                        If monstkota(i + 10) <> "" Then gyou2(bb, 75 * i + 75 + nn + 50, "=" & monstkota(i + 10), 35)
                        If monstkota(i + 20) <> "" Then gyou2(bb, 75 * i + 75 + nn + 100, "=" & monstkota(i + 20), 35)
                    End If
                End If
            Next
        End If

        ' Layout 2 draws the same question half as layout 1.
        If moniti(1) = 2 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 9

                If i Mod 2 = 0 Then
                    gyou2(650, 75 * i, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(i), 30)
                Else
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(i), 30)
                End If
            Next
            gyou2(650, 1 * 750, "(10)" & "  " & mondai(10), 30)
        End If
        ' Layout 2, answer half: bb is fixed at 70, and up to three answer lines go 37, 74 and 111
        ' pixels below the item's row. For item 1, whose row is at y 1190, they land at y 1227,
        ' 1264 and 1301, at x 70.
        If moniti(1) = 2 Then
            bb = 70
            gyou2(0, 90 + nn, mondai(0), 20)
            For i = 1 To 10

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 750 + nn, "(10)" & "  " & mondai(10), 35)
                    Else
                        gyou2(650, 75 * i + nn, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(i), 35)
                    End If
                    If monstkota(i) <> "" Then gyou2(bb + 650, 75 * i + 37 + nn, "=" & monstkota(i), 35)

                    If monstkota(i + 10) <> "" Then gyou2(bb + 650, 75 * i + 74 + nn, "=" & monstkota(i + 10), 35)
                    If monstkota(i + 20) <> "" Then gyou2(bb + 650, 75 * i + 111 + nn, "=" & monstkota(i + 20), 35)
                Else
                    gyou2(0, 75 * i + 75 + nn, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(i), 35)
                    If monstkota(i) <> "" Then gyou2(bb, 75 * i + 75 + nn + 37, "=" & monstkota(i), 35)

                    If monstkota(i + 10) <> "" Then gyou2(bb, 75 * i + 75 + nn + 74, "=" & monstkota(i + 10), 35)
                    If monstkota(i + 20) <> "" Then gyou2(bb, 75 * i + 75 + nn + 111, "=" & monstkota(i + 20), 35)
                End If
            Next
        End If


        ' Layout 22 draws the same question half as layout 1.
        If moniti(1) = 22 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 9

                If i Mod 2 = 0 Then
                    gyou2(650, 75 * i, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(i), 30)
                Else
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(i), 30)
                End If
            Next
            gyou2(650, 1 * 750, "(10)" & "  " & mondai(10), 30)
        End If
        ' Layout 22, answer half: bb is fixed at 70, and up to two answer lines go 50 and 100
        ' pixels below the item's row.
        If moniti(1) = 22 Then
            bb = 70
            gyou2(0, 90 + nn, mondai(0), 20)
            For i = 1 To 10

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 750 + nn, "(10)" & "  " & mondai(10), 35)
                    Else
                        gyou2(650, 75 * i + nn, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(i), 35)
                    End If
                    If monstkota(i) <> "" Then gyou2(bb + 650, 75 * i + 50 + nn, "=" & monstkota(i), 35)

                    If monstkota(i + 10) <> "" Then gyou2(bb + 650, 75 * i + 100 + nn, "=" & monstkota(i + 10), 35)


                Else
                    gyou2(0, 75 * i + 75 + nn, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(i), 35)
                    If monstkota(i) <> "" Then gyou2(bb, 75 * i + 75 + nn + 50, "=" & monstkota(i), 35)

                    If monstkota(i + 10) <> "" Then gyou2(bb, 75 * i + 75 + nn + 100, "=" & monstkota(i + 10), 35)

                End If
            Next
        End If

        ' iout1n1 lengthens the layout-4 rule by 30 pixels when moniti(10) is 3.
        If moniti(10) = 3 Then
            iout1n1 = 30
        Else
            iout1n1 = 0

        End If
        ' Layout 4 splits each mondai(i) for items 1 to 10 at backslashes: s1 is the text before
        ' the first, s2 the text between, and s3 the text after the second. Each item needs at
        ' least two backslashes, or IndexOf returns -1 and Substring throws.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 10
                s1 = ""
                s2 = ""
                s3 = ""
                s4 = mondai(i)
                iout1 = s4.IndexOf("\")
                s1 = s4.Substring(0, iout1)
                s4 = s4.Substring(iout1 + 1)
                iout1 = s4.IndexOf("\")
                s2 = s4.Substring(0, iout1)
                s3 = s4.Substring(iout1 + 1)

                ' Each item has its label at the column start, s2 at x + 100 on the second row, s1
                ' and s3 at x + 140 on the first and second rows, and a rule at y + 72 from x +
                ' 100 to x + 280. For item 3 the row is y 300: s1 at (140, 300), s2 at (100, 330),
                ' s3 at (140, 330), and the rule at y 372.
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i, "(" & i.ToString() & ")", 30)
                    Else
                        gyou2(650, 75 * i, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")", 30)
                    End If
                    gyou2(650 + 100, 75 * i + 30, s2, 15)
                    gyou2(650 + 100 + 40, 75 * i, s1, 15)
                    gyou2(650 + 100 + 40, 75 * i + 30, s3, 15)
                    g.DrawLine(pen1b, 650 + 100, 75 * i + 72, 650 + 100 + 180 + iout1n1, 75 * i + 72)
                Else
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")", 30)
                    gyou2(100, 75 * i + 75 + 30, s2, 15)
                    gyou2(100 + 40, 75 * i + 75, s1, 15)
                    gyou2(100 + 40, 75 * i + 75 + 30, s3, 15)
                    g.DrawLine(pen1b, 100, 75 * i + 75 + 72, 100 + 180 + iout1n1, 75 * i + 75 + 72)
                End If
            Next

        End If

        ' bb is reset to 0 so the layout-4 answer half uses the same columns as its question half.
        bb = 0
        If moniti(1) = 4 Then
            gyou2(0, 90 + nn, mondai(0), 20)
            For i = 1 To 10
                s1 = ""
                s2 = ""
                s3 = ""
                s4 = mondai(i)
                iout1 = s4.IndexOf("\")
                s1 = s4.Substring(0, iout1)
                s4 = s4.Substring(iout1 + 1)
                iout1 = s4.IndexOf("\")
                s2 = s4.Substring(0, iout1)
                s3 = s4.Substring(iout1 + 1)

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i + nn, "(" & i.ToString() & ")", 30)
                    Else
                        gyou2(650, 75 * i + nn, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")", 30)
                    End If
                    gyou2(650 + 100 + bb, 75 * i + 30 + nn, s2, 15)
                    gyou2(650 + 100 + bb + 40, 75 * i + nn, s1, 15)
                    gyou2(650 + 100 + bb + 40, 75 * i + 30 + nn, s3, 15)
                    g.DrawLine(pen1b, 650 + bb + 100, 75 * i + 72 + nn, 650 + bb + 100 + 180 + iout1n1, 75 * i + 72 + nn)
                    ' gyou2 adds 12 to y, so the answer's text top lands on the item's rule. For
                    ' item 4 both sit at y 1412, with the answer starting at x 790.
                    gyou2(650 + 100 + bb + 40, 75 * i + 60 + nn, monkotas(i), 15)
                Else
                    gyou2(0 + bb, 75 * i + 75 + nn, "(" & StrConv(i.ToString(), VbStrConv.Wide, 0) & ")", 30)
                    gyou2(100 + bb, 75 * i + 75 + 30 + nn, s2, 15)
                    gyou2(100 + bb + 40, 75 * i + 75 + nn, s1, 15)
                    gyou2(100 + bb + 40, 75 * i + 75 + 30 + nn, s3, 15)
                    g.DrawLine(pen1b, 100 + bb, 75 * i + 75 + 72 + nn, 100 + 180 + bb + iout1n1, 75 * i + 75 + 72 + nn)
                    gyou2(100 + 40 + bb, 75 * i + 75 + 60 + nn, monkotas(i), 15)
                End If
            Next

        End If

        ' The image shown, printed and copied is this same img bitmap drawn above.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Asks for confirmation, then puts the displayed image on the clipboard. Passing True to
    ''' SetDataObject keeps the data there after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        Dim result As DialogResult

        result = MessageBox.Show("クリックボードにコピーしますか？", "",
                                 MessageBoxButtons.YesNo,
                                 MessageBoxIcon.Information)

        If result = DialogResult.Yes Then
            ' PictureBox がビットマップを保持している場合はコピーし,
            '  そうでない場合は何もしない.
            With PictureBox1
                If .Image IsNot Nothing Then
                    'この方法を使うと、透過情報が失われるが、
                    'Word等にBMPのように貼り付けることができる
                    Clipboard.SetDataObject(.Image, True)

                End If
            End With
            ' This message appears whenever Yes was chosen.
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub
End Class
