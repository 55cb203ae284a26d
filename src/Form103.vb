' Builds a printable worksheet image from problem data held by Form101, then lets the user print
' it or copy it to the clipboard. On load, the form copies Form101's problem arrays and option
' settings. It paints the problems onto the upper part of a 1310×1940 bitmap, and paints the same
' problems with their answer lines onto the lower part, starting 1040 pixels down. Every line of
' text goes through gyou2, which reads inline marker characters for fractions, roots, small digits
' and stretched brackets, places glyphs with fixed pixel advances and wraps at a width limit. The
' finished bitmap becomes PictureBox1's image, which both the print handler and the clipboard
' handler read, so Form103_Load has to run first.
Imports System.Drawing.Printing

''' <summary>
''' Keeps the drawing surfaces, fonts and pens as fields so gyou2, gyou23, kakko and gkakko can draw
''' onto shared bitmaps without passing them around. The font choice held in fonttype1 to fonttype4
''' is fixed once, at load time.
''' </summary>
Public Class Form103
    Dim memoryImage As Bitmap
    ''' <summary>
    ''' A public sheet-sized bitmap with its Graphics; the worksheet itself is painted on img, not
    ''' on this one.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' The worksheet bitmap. Problems go in the upper part and answers start at y 1040.
    ''' Form103_Load paints it white and assigns it to PictureBox1, which printing and the clipboard
    ''' copy both read.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)

    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)

    ''' <summary>
    ''' A 300×600 surface that gyou23 and kakko draw on. gyou2 and gkakko declare locals with these
    ''' same names, and those locals hide this field inside those two methods.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)


    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)


    ''' <summary>
    ''' The font set. Form103_Load copies four of these into fonttype1 to fonttype4. fnti, fnt, fntt
    ''' and fntcc are also used directly by the markup renderers for $…$ text, the &amp; root sign
    ''' and root contents.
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
    ''' pen1b draws every fraction bar, root overbar, arc and the rule under the four-part problems.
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
    ''' Problem data copied from Form101 on load, indexes 0 to 120. moniti(k) picks the layout of
    ''' problem k (values 1 and 4 are drawn), and mondai(k) is its markup text. monstkota0 to
    ''' monstkota2 and monkotas are drawn only in the answer half.
    ''' </summary>
    Public moniti(120) As Integer
    Public monkotas(120) As String
    Public mondai(120) As String
    Public monstkota(120) As String
    Public monstkota0(120) As String
    Public monstkota1(120) As String
    Public monstkota2(120) As String
    Public monnum As Integer
    ''' <summary>
    ''' Set in Form103_Load: fonttype1 for body text, fonttype2 for small digits, fonttype3 for
    ''' lowercase letters and fonttype4 for the title. They stay Nothing until Load runs, so gyou2
    ''' and gyou23 cannot draw before that.
    ''' </summary>
    Private fonttype1 As Font
    Private fonttype2 As Font
    Private fonttype3 As Font
    Private fonttype4 As Font


    ''' <summary>
    ''' Counts bytes in Shift_JIS. gyou2 and gyou23 compare this with the character count to tell a
    ''' one-byte character ("A" gives 1) from a two-byte one ("あ" gives 2). They then advance the
    ''' pen 14 or 28 pixels.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter. For example,
    ''' sRight("abcde", 2) gives "de". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, _
                     ByVal iLength As Integer) As String

        '文字列がiLengthより短い場合、そのまま返す
        If iLength > stTarget.Length Then Return stTarget

        '右からiLength分の文字列を返す
        Return stTarget.Substring(stTarget.Length - iLength)
    End Function

    ''' <summary>
    ''' Applies the same rule from the left: sLeft("abcde", 2) gives "ab", and a length past the end
    ''' returns the input unchanged.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, _
                     ByVal iLength As Integer) As String

        If iLength > stTarget.Length Then Return stTarget

        Return stTarget.Substring(0, iLength)
    End Function

    ''' <summary>
    ''' Shows the print dialog and then the page setup dialog, both bound to the same PrintDocument.
    ''' Printing starts only when both return OK, and pd_PrintPage draws the page.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        'プリントドキュメントオブジェクトを生成
        Dim pd As New PrintDocument()
        'イベントハンドラを設定
        AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage

        'プリントダイアログを作成
        Dim printdlg As PrintDialog = New PrintDialog
        printdlg.Document = pd  '対象のドキュメントを関連付け

        Dim pageset As PageSetupDialog = New PageSetupDialog
        pageset.Document = pd


        'ページ設定上下左右マージン
        pageset.PageSettings.Margins.Top = 150
        ' Margins are in hundredths of an inch, so 150 is 1.5 inches on each side. They are set
        ' before the page setup dialog opens, so the dialog shows them as its starting values.
        pageset.PageSettings.Margins.Bottom = 150
        pageset.PageSettings.Margins.Right = 150
        pageset.PageSettings.Margins.Left = 150

        'プリントダイアログを実行
        If (printdlg.ShowDialog() = DialogResult.OK) Then
            ' Page setup appears only after a printer has been chosen; cancelling either dialog
            ' leaves without printing.
            If (pageset.ShowDialog() = DialogResult.OK) Then
                'プリント開始
                pd.Print()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Draws PictureBox1's image inside the page's margin area. pimg.Width is read without a check,
    ''' so Form103_Load must already have set the image.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, _
    ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim mr As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' The smaller of the two ratios keeps the whole image inside the margins. On a page of 850
        ' by 1100 hundredths of an inch with 150 margins, the bounds are 550×800. Then 550/1310 ≈
        ' 0.42 and 800/1940 ≈ 0.41, so 0.41 is used and the image becomes about 540×800.
        Dim scale As Double = Math.Min(mr.Width / pimg.Width, mr.Height / pimg.Height)
        ' The top-left corner stays at the margin and only the size changes, so any spare width or
        ' height is left at the right or bottom.
        mr = New Rectangle(mr.X, mr.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))


        ' The whole sheet is scaled to fit MarginBounds, keeping its 1310:1940 ratio, and always
        ' prints as a single page.
        e.Graphics.DrawImage(PictureBox1.Image, mr) '印字領域に倍率を適用する
        e.HasMorePages = False

    End Sub


    ''' <summary>
    ''' Draws "{" into a 30×60 scratch bitmap with a white background, then stretches it onto g3
    ''' (the 300×600 field) at width 30 and height bai, so bai sets how tall the brace is. The copy
    ''' lands 10 pixels left of and 13 above (xx, yy), and its white box covers whatever was there.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)


        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        '背景の描画
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        '文字の描画
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        'サイズの変更
        g3.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        ' The scratch bitmap and its Graphics are created on every call, so both are released
        ' here.
        g4.Dispose()
        img4.Dispose()

    End Sub

    ''' <summary>
    ''' Same as kakko, but the stretched brace lands on g, the worksheet bitmap. The local img3 and
    ''' g3 here hide the fields of those names, so disposing them at the end leaves the 300×600
    ''' field surface intact.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)


        Dim img3 As New Bitmap(30, 60)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        '背景の描画
        g3.FillRectangle(Brushes.White, 0, 0, 30, 60)
        '文字の描画
        g3.DrawString("{", fntc, Brushes.Black, 0, 0)
        'サイズの変更
        g.DrawImage(img3, xx - 10, yy - 13, 30, bai)
        g3.Dispose()
        img3.Dispose()

    End Sub

    ''' <summary>
    ''' Renders one marked-up string onto the worksheet, moving a pen position x by a fixed pixel
    ''' width per glyph and wrapping 40 pixels lower. su is the line width in full-width characters.
    ''' A break comes once y reaches su × 2, where one-byte characters count 1 and two-byte ones
    ''' count 2, or once x passes 27 × su pixels. Marker characters switch to special drawing, and
    ''' each handler ends with GoTo lab, so the wrap test and the one-character removal run for
    ''' every token.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        ' A local scratch bitmap for stretched brackets. For the whole method it hides the 300×600
        ' img3/g3 fields, so g3 below means this 50×100 surface.
        Dim img3 As New Bitmap(50, 100)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        ' flg starts False on each call. "Þ" and the denominator roots set it, and "Ý" clears it.
        ' While it is True, plain denominator characters are drawn 4 pixels lower.
        Dim flg As Boolean = False
        Dim x, y, ych, sx, mx As Integer
        Dim sb, aaa, sy, tigi, tigi0, tigi1, tigi2, mi, mn As Integer
        Dim moji, stspace, mojia, moji1, moji2 As String
        Dim dy As Integer = 40
        ' yy becomes the drawing y of the first line, and each wrap adds dy to it.
        yy = 12 + yy
        x = 0 : y = 0
        ' The loop bound is taken from st's length once, before anything changes. Each pass
        ' removes one leading character at the bottom. Multi-character tokens remove their inner
        ' text and append at least as many spaces, so st never runs empty and the spare passes
        ' just draw blanks.
        For z As Integer = 1 To st.Length
            ' Þ and Ý draw nothing and only toggle flg; the marker itself is still removed at the
            ' end of the pass.
            If Strings.Left(st, 1) = "Þ" Then
                flg = True
                GoTo lab
            End If
            If Strings.Left(st, 1) = "Ý" Then
                flg = False
                GoTo lab
            End If
            ' Characters in the range starting at "a" (the lowercase letters) are drawn in the
            ' italic fonttype3, 4 pixels above the baseline. They advance 22 pixels for m and w
            ' and 15 for the rest.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, z) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                y = y + 1
                GoTo lab
            End If
            ' $text$ draws the enclosed text in one call with the italic fnti, counting 32 pixels
            ' and 1 unit per character. After the removals, st starts with the closing $, which
            ' the removal at the end of the pass takes away. Example: "$ab$c" draws "ab", moves x
            ' by 64 and y by 2, and leaves "c" next.
            If Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                ych = st.IndexOf("$")
                moji = Strings.Left(st, ych)
                stspace = ""
                For sp As Integer = 1 To moji.Length + 2
                    stspace = stspace & " "
                Next

                st = st.Remove(0, ych) & stspace
                g.DrawString(moji, fnti, Brushes.Black, xx + x + 3, yy)
                x = x + CInt(moji.Length * 32)
                y = y + CInt(moji.Length)
                GoTo lab
            End If

            ' Ò and Ó draw a small 2 or 3 in fonttype2, 12 pixels above the baseline. ~ and ¡ draw
            ' a small 3 or 4 at the baseline. All four advance 12 pixels.
            If Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "~" Then

                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "¡" Then

                g.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                y = y + 1
                GoTo lab
            End If
            ' Í, Ì, Ú and Ù draw (, ), { or } in the 50×100 scratch, shifted left inside it, then
            ' stretch it to 50×200 on the sheet. This doubles the glyph's height, starting 12
            ' pixels above the baseline. The opaque white scratch paints over anything already
            ' inside that 50×200 area.
            If Strings.Left(st, 1) = "Í" Then


                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                '文字の描画
                g3.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                'サイズの変更
                g.DrawImage(img3, xx + x + 5, yy - 12, 50, 200)


                x = x + 11
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "Ì" Then


                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                '文字の描画
                g3.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                'サイズの変更
                g.DrawImage(img3, xx + x + 3, yy - 12, 50, 200)


                ' Closing brackets advance 12 pixels (14 - 5 + 3) and opening ones 11.
                x = x + 14 - 5 + 3
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "Ú" Then


                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                '文字の描画
                g3.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                'サイズの変更
                g.DrawImage(img3, xx + x + 5, yy - 12, 50, 200)


                x = x + 11
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "Ù" Then


                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                '文字の描画
                g3.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                'サイズの変更
                g.DrawImage(img3, xx + x + 3, yy - 12, 50, 200)


                x = x + 14 - 5 + 3
                y = y + 1
                GoTo lab
            End If

            ' &text& draws a root sign in fnt, then the inner text glyph by glyph, then an overbar
            ' at yy + 1. Inner lowercase letters advance 18 and "^" draws a small 2 advancing 10.
            ' Characters from the apostrophe up to just below the colon, digits among them,
            ' advance 15, and anything else advances 23.
            If Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                ych = st.IndexOf("&")
                moji = Strings.Left(st, ych)
                stspace = ""
                For sp As Integer = 1 To moji.Length + 2
                    stspace = stspace & " "
                Next

                st = st.Remove(0, ych) & stspace
                g.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                x = x + 19
                y = y + 1

                mojia = moji
                ' mojia shrinks by one character per pass, so each test reads its first character.
                For j As Integer = 1 To moji.Length

                    If Strings.Left(mojia, 1) >= "a" And Strings.Left(mojia, z) < "{" Then
                        g.DrawString(Strings.Left(mojia, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 3)
                        If Strings.Left(mojia, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            x = x + 18
                        Else
                            x = x + 18
                        End If
                        y = y + 1
                        GoTo lab2
                    End If
                    If Strings.Left(mojia, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + x, yy)
                        x = x + 10
                        y = y + 1
                        GoTo lab2
                    End If

                    If Strings.Left(mojia, 1) >= "'" And Strings.Left(mojia, 1) < ":" Then

                        g.DrawString(Strings.Left(mojia, 1), fonttype1, Brushes.Black, xx + x, yy - 6 + 7)

                        x = x + 15
                        y = y + 1

                    Else
                        g.DrawString(Strings.Left(mojia, 1), fonttype1, Brushes.Black, xx + x, yy - 6 + 7)

                        x = x + 23
                        y = y + 1
                    End If

lab2:
                    mojia = mojia.Remove(0, 1)

                Next j
                ' The overbar ends 5 pixels past the last glyph and starts 16 pixels back per
                ' inner character, plus 10. Example: for "&3&" with x at 0, the sign moves x to 19
                ' and the 3 moves it to 34, so the bar runs from xx + 28 to xx + 39.
                g.DrawLine(pen1b, xx + x - moji.Length * 16 + 10, yy + 1, xx + x + 5, yy + 1)
                GoTo lab
            End If

            ' @text@ draws the enclosed text in one call with fonttype1 and counts 16 pixels per
            ' character, whatever the glyphs' real width.
            If Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                ych = st.IndexOf("@")
                moji = Strings.Left(st, ych)
                stspace = ""
                For sp As Integer = 1 To moji.Length + 2
                    stspace = stspace & " "
                Next

                st = st.Remove(0, ych) & stspace
                g.DrawString(moji, fonttype1, Brushes.Black, xx + x + 3, yy)
                x = x + CInt(moji.Length * 16)
                y = y + CInt(moji.Length)
                GoTo lab
            End If
            ' ¢text¢ does the same and adds an arc over the text. The arc is 24 pixels wide for
            ' two characters and 36 otherwise, and sweeps 170° from 185°, so it bows above the
            ' line.
            If Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                ych = st.IndexOf("¢")
                moji = Strings.Left(st, ych)
                stspace = ""
                For sp As Integer = 1 To moji.Length + 2
                    stspace = stspace & " "
                Next

                st = st.Remove(0, ych) & stspace
                g.DrawString(moji, fonttype1, Brushes.Black, xx + x + 3, yy)
                If moji.Length = 2 Then
                    g.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                End If
                x = x + CInt(moji.Length * 16)
                y = y + CInt(moji.Length)
                GoTo lab
            End If
            ' Æ stacks + over -, 10 pixels apart, and advances 17.
            If Strings.Left(st, 1) = "Æ" Then

                g.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                y = y + 1
                GoTo lab
            End If
            ' ^ draws a small 2 in fonttype2 at the baseline and advances 12.
            If Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                y = y + 1
                GoTo lab
            End If


            If Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                y = y + 1
                GoTo lab
            End If


            ' #numerator/denominator# splits on the first "/" and the next "#". A numerator of "0"
            ' draws a single 0, and a denominator of "1" draws the numerator inline. Otherwise the
            ' numerator sits 12 pixels above the baseline, the denominator 11 below and the bar 13
            ' below. The shorter part shifts right 7 pixels per missing character to centre it.
            If Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "
                ych = st.IndexOf("/")
                moji1 = Strings.Left(st, ych)
                ' The padding of ASCII and full-width spaces keeps st long enough for the fixed
                ' pass count once the fraction's characters are taken out.
                st = st.Remove(0, ych + 1) & "                   　  "
                ych = st.IndexOf("#")
                moji2 = Strings.Left(st, ych)
                st = st.Remove(0, ych) & "                    　 "
                x = x + 2
                If moji1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                    x = x + 15
                    y = y + 1
                    GoTo lab
                End If
                If moji2 = "1" Then
                    g.DrawString(moji1, fonttype1, Brushes.Black, xx + x, yy)
                    x = x + CInt(moji1.Length * 15)
                    y = y + CInt(moji1.ToString.Length)
                    GoTo lab
                End If

                ' Numerator shorter than the denominator. Example "#1/12#": sx = (2 - 1) × 7 = 7,
                ' so the numerator starts at xx + x + 12. aaa = 2 × 13 + 5 = 31, so the bar runs
                ' from xx + x + 5 to xx + x + 44, and x then advances 43.
                If moji1.ToString.Length < moji2.ToString.Length Then
                    sx = (CInt(moji2.ToString.Length) - CInt(moji1.ToString.Length)) * 7
                    sy = xx + x + 5


                    ' tigi becomes 6 once a √ appears in the numerator. tigi1 is the overbar
                    ' start, mi the x just after the root sign and mn the count of characters from
                    ' √ to the end. mx is the end point set by a sign that follows the root.
                    tigi = 0 : tigi2 = 0 : mx = 0 : tigi1 = 0 : tigi0 = 0
                    For i As Integer = 0 To moji1.Length - 1

                        If moji1.Substring(i, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, sy + sx, yy - 12)
                            tigi1 = sy + 15 + 5
                            sy = sy + 15 + 2
                            tigi = 6
                            tigi0 = 2
                            mi = sy
                            mn = moji1.Length - moji1.IndexOf("√")
                            GoTo lab3

                        End If
                        If moji1.Substring(i, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, sy + sx, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, sy + sx, yy - 4)
                            sy = sy + 14
                            GoTo lab3
                        End If
                        If moji1.Substring(i, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, sy + sx + 4, yy - 12)
                            sy = sy + 10
                            GoTo lab3
                        End If
                        If moji1.Substring(i, 1) >= "a" And moji1.Substring(i, 1) <= "z" Then
                            g.DrawString(moji1.Substring(i, 1), fonttype3, Brushes.Black, sy + sx, yy - 12 - 5 + 2)
                        Else : g.DrawString(moji1.Substring(i, 1), fonttype1, Brushes.Black, sy + sx, yy - 12)
                        End If
                        sy = sy + 14

lab3:
                        ' After a root, a + or - in the numerator sets mx 5 pixels into that sign;
                        ' sy has already moved 14 past the sign's start.
                        If tigi = 6 Then
                            If moji1.Substring(i, 1) = "+" Or moji1.Substring(i, 1) = "-" Then
                                mx = sy + 5 - 14
                            End If
                        End If

                    Next
                    ' The overbar is drawn whenever the numerator has a √; IndexOf returns -1 when
                    ' there is none. It stops at a sign that followed the root, if any.
                    If moji1.IndexOf("√") >= 0 Then g.DrawLine(pen1b, mi + sx, yy - 11, If(mx > 0, mx + sx, mi + sx + 15 * mn - 7), yy - 11)

                    ' Denominator glyphs sit at a fixed 15-pixel pitch from xx + x + 5, unshifted,
                    ' because the denominator is the longer part here.
                    For i As Integer = 0 To moji2.Length - 1

                        If moji2.Substring(i, 1) >= "a" And moji2.Substring(i, 1) <= "z" Then
                            g.DrawString(moji2.Substring(i, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12 - 5 + 2)
                        Else
                            If moji2.Substring(i, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12 + 2)

                            Else

                                ' ß and á draw a root sign in the denominator and an overbar 10 or
                                ' 25 pixels long, starting one glyph later. Both set flg, so the
                                ' plain characters after them drop 4 pixels.
                                If moji2.Substring(i, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 8)
                                    flg = True
                                    g.DrawLine(pen1b, xx + x + 15 + 15 * (i + 1), 25 + yy - 9, xx + x + 15 + 15 * (i + 1) + 10, 25 + yy - 9)
                                Else
                                    If moji2.Substring(i, 1) = "á" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 8)
                                        flg = True

                                        g.DrawLine(pen1b, xx + x + 15 + 15 * (i + 1), 25 + yy - 9, xx + x + 15 + 15 * (i + 1) + 25, 25 + yy - 9)
                                    Else
                                        If flg = False Then
                                            g.DrawString(moji2.Substring(i, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12)
                                        Else
                                            g.DrawString(moji2.Substring(i, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 8)

                                        End If

                                    End If
                                End If
                            End If

                        End If

                    Next
                    ' The bar width follows the denominator: 13 pixels per character plus 5. The
                    ' pen then moves past the bar plus 12, and y counts the denominator length
                    ' plus one.
                    aaa = CInt(moji2.ToString.Length) * 13 + 5
                    g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + aaa + 13, 25 + yy - 12)
                    x = x + aaa + 7 + 5
                    y = y + moji2.ToString.Length + 1


                Else
                    ' Numerator at least as long as the denominator. The numerator starts
                    ' unshifted at xx + x + 5, and the denominator shifts by sx, plus 2 (tigi0)
                    ' when the numerator has a root. Example "#12/5#": sx = 7 and aaa = 2 × 14 + 5
                    ' = 33, so the bar ends at xx + x + 40 and x advances 40, or 46 with a root.
                    sx = (CInt(moji1.ToString.Length) - CInt(moji2.ToString.Length)) * 7
                    sy = xx + x + 5

                    tigi2 = 0 : tigi = 0 : tigi1 = 0 : mx = 0 : tigi0 = 0
                    For i As Integer = 0 To moji1.Length - 1

                        If moji1.Substring(i, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, sy, yy - 12)
                            tigi1 = sy + 15 + 5
                            sy = sy + 15 + 2
                            tigi = 6
                            tigi0 = 2
                        Else
                            If moji1.Substring(i, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, sy, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, sy, yy - 4)
                                sy = sy + 14
                            Else
                                If moji1.Substring(i, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, sy + 4, yy - 12)
                                    sy = sy + 10
                                Else

                                    If moji1.Substring(i, 1) >= "a" And moji1.Substring(i, 1) <= "z" Then
                                        g.DrawString(moji1.Substring(i, 1), fonttype3, Brushes.Black, sy, yy - 12 - 5)
                                    Else
                                        g.DrawString(moji1.Substring(i, 1), fonttype1, Brushes.Black, sy, yy - 12)
                                    End If

                                    sy = sy + 14
                                End If
                            End If
                        End If

                        If tigi = 6 Then
                            If moji1.Substring(i, 1) = "+" Or moji1.Substring(i, 1) = "-" Then
                                mx = sy + 5 - 14
                            End If
                        End If
                    Next

                    ' The overbar runs from 20 pixels after the root sign's start to the end of
                    ' the numerator (sy + 5). It stops at mx instead when a sign after the root
                    ' came before that end.
                    If tigi = 6 Then
                        tigi2 = sy + 5
                        If tigi2 > mx And mx > 0 Then
                            g.DrawLine(pen1b, tigi1, yy - 11, mx, yy - 11)
                        Else
                            g.DrawLine(pen1b, tigi1, yy - 11, tigi2, yy - 11)
                        End If

                    End If

                    For i As Integer = 0 To moji2.Length - 1
                        If moji2.Substring(i, 1) >= "a" And moji2.Substring(i, 1) <= "z" Then
                            g.DrawString(moji2.Substring(i, 1), fonttype3, Brushes.Black, xx + x + 5 + sx + tigi0 + 15 * i, 23 + yy - 12 - 5 + 2)
                        Else
                            If moji2.Substring(i, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + sx + tigi0 + 15 * i, 23 + yy - 12 + 2)

                            Else
                                If moji2.Substring(i, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + sx + tigi0 + 15 * i, 23 + yy - 8)
                                    flg = True
                                    g.DrawLine(pen1b, xx + x + 15 + sx + tigi0 + 15 * (i + 1), 25 + yy - 9, xx + x + 15 + sx + tigi0 + 15 * (i + 1) + 10, 25 + yy - 9)
                                Else
                                    If moji2.Substring(i, 1) = "á" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + sx + tigi0 + 15 * i, 23 + yy - 8)
                                        flg = True
                                        g.DrawLine(pen1b, xx + x + 15 + sx + tigi0 + 15 * (i + 1), 25 + yy - 9, xx + x + 15 + sx + tigi0 + 15 * (i + 1) + 25, 25 + yy - 9)
                                    Else
                                        If flg = False Then
                                            g.DrawString(moji2.Substring(i, 1), fonttype1, Brushes.Black, xx + x + 5 + sx + tigi0 + 15 * i, 23 + yy - 12)
                                        Else
                                            g.DrawString(moji2.Substring(i, 1), fonttype1, Brushes.Black, xx + x + 5 + sx + tigi0 + 15 * i, 23 + yy - 8)

                                        End If

                                    End If
                                End If
                            End If

                        End If
                    Next
                    aaa = CInt(moji1.ToString.Length) * 14 + 5
                    ' tigi adds 6 pixels to the bar when the numerator holds a root, which makes
                    ' room for the wider √.
                    g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + aaa + 7 + tigi, 25 + yy - 12)

                    x = x + aaa + 7 + 5 + tigi - 5
                    y = y + moji1.ToString.Length + 1

                End If

                GoTo lab
            End If
            ' Any other character is drawn with fonttype1 at the baseline.
            g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)

            ' One-byte characters advance 14 pixels and count 1 unit. Two-byte ones count 2 and
            ' advance 28, except "°", which advances 12.
            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                x = x + 14
                y = y + 1

            Else
                If Strings.Left(st, 1) = "°" Then
                    x = x + 12
                Else
                    x = x + 28
                End If
                y = y + 2
            End If

lab:
            ' The wrap test. With su = 30, a break comes once y reaches 60 units or x passes 810
            ' pixels. If the next character is a full stop or comma, it is drawn at the end of the
            ' current line and consumed now, so the new line does not begin with it.
            If (y >= su * 2) Or x > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or
                Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    ' Appending a space first keeps the length, because one extra character is
                    ' removed in this pass.
                    st = st & " "
                    st = st.Remove(0, 1)

                End If

                sb = x
                y = 0
                ' The next line starts 40 pixels down, again at the left edge xx.
                yy = yy + dy
                x = 0
            End If
            ' Drops the character just handled; for tokens this is the closing marker.
            st = st.Remove(0, 1)

        Next

        ' Only the local 50×100 scratch is disposed here, not the img3 field.
        g3.Dispose()
        img3.Dispose()
    End Sub


    ''' <summary>
    ''' Uses the same markup as gyou2 but draws onto g3, the 300×600 image. Denominators here have
    ''' no "ß"/"á" handling, and there are no "Þ"/"Ý" markers.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        ' A scratch bitmap for stretched brackets, drawn and then copied onto g3 at double height,
        ' as in gyou2.
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        Dim x, y, ych, sx, mx As Integer
        Dim sb, aaa, sy, tigi, tigi0, tigi1, tigi2 As Integer
        Dim moji, stspace, mojia, moji1, moji2 As String
        Dim dy As Integer = 40
        yy = 12 + yy
        x = 0 : y = 0
        ' The same fixed-count loop as gyou2: each pass removes one character, and tokens pad st
        ' with spaces so later passes still have something to remove.
        For z As Integer = 1 To st.Length

            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                ych = st.IndexOf("$")
                moji = Strings.Left(st, ych)
                stspace = ""
                For sp As Integer = 1 To moji.Length + 2
                    stspace = stspace & " "
                Next

                st = st.Remove(0, ych) & stspace
                g3.DrawString(moji, fnti, Brushes.Black, xx + x + 3, yy)
                x = x + CInt(moji.Length * 32)
                y = y + CInt(moji.Length)
                GoTo lab
            End If

            If Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "~" Then

                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "¡" Then

                g3.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "Í" Then


                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                '文字の描画
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                'サイズの変更
                g3.DrawImage(img4, xx + x + 5, yy - 12, 50, 200)


                x = x + 11
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "Ì" Then


                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                '文字の描画
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                'サイズの変更
                g3.DrawImage(img4, xx + x + 3, yy - 12, 50, 200)


                x = x + 14 - 5 + 3
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "Ú" Then


                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                '文字の描画
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                'サイズの変更
                g3.DrawImage(img4, xx + x + 5, yy - 12, 50, 200)


                x = x + 11
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "Ù" Then


                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                '文字の描画
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                'サイズの変更
                g3.DrawImage(img4, xx + x + 3, yy - 12, 50, 200)


                x = x + 14 - 5 + 3
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                ych = st.IndexOf("&")
                moji = Strings.Left(st, ych)
                stspace = ""
                For sp As Integer = 1 To moji.Length + 2
                    stspace = stspace & " "
                Next

                st = st.Remove(0, ych) & stspace
                g3.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                x = x + 19
                y = y + 1

                mojia = moji
                For j As Integer = 1 To moji.Length

                    If Strings.Left(mojia, 1) >= "a" And Strings.Left(mojia, z) < "{" Then
                        ' Inside a root, lowercase letters use fntcc and other glyphs use fnt, so
                        ' the bold choice from Form103_Load does not reach root contents in this
                        ' method.
                        g3.DrawString(Strings.Left(mojia, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 3)
                        If Strings.Left(mojia, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            x = x + 18
                        Else
                            x = x + 18
                        End If
                        y = y + 1
                        GoTo lab2
                    End If
                    If Strings.Left(mojia, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + x, yy)
                        x = x + 10
                        y = y + 1
                        GoTo lab2
                    End If
                    If Strings.Left(mojia, 1) >= "'" And Strings.Left(mojia, 1) < ":" Then

                        g3.DrawString(Strings.Left(mojia, 1), fnt, Brushes.Black, xx + x, yy - 6 + 7)

                        x = x + 15
                        y = y + 1

                    Else
                        g3.DrawString(Strings.Left(mojia, 1), fnt, Brushes.Black, xx + x, yy - 6 + 7)

                        x = x + 23
                        y = y + 1
                    End If
lab2:
                    mojia = mojia.Remove(0, 1)
                Next j
                g3.DrawLine(pen1b, xx + x - moji.Length * 16 + 10, yy + 1, xx + x + 5, yy + 1)
                GoTo lab
            End If


            If Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                ych = st.IndexOf("@")
                moji = Strings.Left(st, ych)
                stspace = ""
                For sp As Integer = 1 To moji.Length + 2
                    stspace = stspace & " "
                Next

                st = st.Remove(0, ych) & stspace
                g3.DrawString(moji, fonttype1, Brushes.Black, xx + x + 3, yy)
                x = x + CInt(moji.Length * 16)
                y = y + CInt(moji.Length)
                GoTo lab
            End If
            If Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                ych = st.IndexOf("¢")
                moji = Strings.Left(st, ych)
                stspace = ""
                For sp As Integer = 1 To moji.Length + 2
                    stspace = stspace & " "
                Next

                st = st.Remove(0, ych) & stspace
                g3.DrawString(moji, fonttype1, Brushes.Black, xx + x + 3, yy)
                If moji.Length = 2 Then
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                End If
                x = x + CInt(moji.Length * 16)
                y = y + CInt(moji.Length)
                GoTo lab
            End If
            If Strings.Left(st, 1) = "Æ" Then

                g3.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                y = y + 1
                GoTo lab
            End If
            If Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                y = y + 1
                GoTo lab
            End If

            If Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "
                ych = st.IndexOf("/")
                moji1 = Strings.Left(st, ych)
                st = st.Remove(0, ych + 1) & "                   　  "
                ych = st.IndexOf("#")
                moji2 = Strings.Left(st, ych)
                st = st.Remove(0, ych) & "                    　 "
                x = x + 2
                If moji1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                    x = x + 15
                    y = y + 1
                    GoTo lab
                End If
                If moji2 = "1" Then
                    g3.DrawString(moji1, fonttype1, Brushes.Black, xx + x, yy)
                    x = x + CInt(moji1.Length * 15)
                    y = y + CInt(moji1.ToString.Length)
                    GoTo lab
                End If

                If moji1.ToString.Length < moji2.ToString.Length Then
                    sx = (CInt(moji2.ToString.Length) - CInt(moji1.ToString.Length)) * 7
                    sy = xx + x + 5


                    tigi = 0 : tigi2 = 0 : mx = 0 : tigi1 = 0 : tigi0 = 0
                    For i As Integer = 0 To moji1.Length - 1

                        If moji1.Substring(i, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, sy + sx, yy - 12)
                            tigi1 = sy + 15 + 5
                            sy = sy + 15 + 2
                            tigi = 6
                            tigi0 = 2

                        Else
                            If moji1.Substring(i, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, sy + sx, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, sy + sx, yy - 4)
                                sy = sy + 14
                            Else
                                If moji1.Substring(i, 1) = "^" Then
                                    g3.DrawString("2", fonttype2, Brushes.Black, sy + sx + 4, yy - 12)
                                    sy = sy + 10
                                Else


                                    If moji1.Substring(i, 1) >= "a" And moji1.Substring(i, 1) <= "z" Then
                                        g3.DrawString(moji1.Substring(i, 1), fonttype3, Brushes.Black, sy + sx, yy - 12 - 5 + 2)
                                    Else : g3.DrawString(moji1.Substring(i, 1), fonttype1, Brushes.Black, sy + sx, yy - 12)
                                    End If
                                    sy = sy + 14
                                End If
                            End If
                        End If
                        If tigi = 6 Then
                            If moji1.Substring(i, 1) = "+" Or moji1.Substring(i, 1) = "-" Then
                                mx = sy + 5 - 14
                            End If
                        End If
                    Next
                    ' The overbar starts at tigi1 + sx. It ends at mx + sx, or at sy + 5 + sx (the
                    ' end of the numerator) when no sign followed the root.
                    If tigi = 6 Then g3.DrawLine(pen1b, tigi1 + sx, yy - 11, If(mx > 0, mx, sy + 5) + sx, yy - 11)

                    ' Denominator characters are drawn at a 15-pixel pitch: lowercase letters in
                    ' fonttype3 and everything else in fonttype1, with no flg drop.
                    For i As Integer = 0 To moji2.Length - 1

                        If moji2.Substring(i, 1) >= "a" And moji2.Substring(i, 1) <= "z" Then
                            g3.DrawString(moji2.Substring(i, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(moji2.Substring(i, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12)
                        End If
                    Next
                    aaa = CInt(moji2.ToString.Length) * 13 + 5
                    g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + aaa + 13, 25 + yy - 12)
                    x = x + aaa + 7 + 5
                    y = y + moji2.ToString.Length + 1
                Else
                    sx = (CInt(moji1.ToString.Length) - CInt(moji2.ToString.Length)) * 7
                    sy = xx + x + 5

                    tigi2 = 0 : tigi = 0 : tigi1 = 0 : mx = 0 : tigi0 = 0
                    For i As Integer = 0 To moji1.Length - 1

                        If moji1.Substring(i, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, sy, yy - 12)
                            tigi1 = sy + 15 + 5
                            sy = sy + 15 + 2
                            tigi = 6
                            tigi0 = 2
                        Else
                            If moji1.Substring(i, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, sy, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, sy, yy - 4)
                                sy = sy + 14
                            Else
                                If moji1.Substring(i, 1) = "^" Then
                                    g3.DrawString("2", fonttype2, Brushes.Black, sy + 4, yy - 12)
                                    sy = sy + 10
                                Else

                                    If moji1.Substring(i, 1) >= "a" And moji1.Substring(i, 1) <= "z" Then
                                        g3.DrawString(moji1.Substring(i, 1), fonttype3, Brushes.Black, sy, yy - 12 - 5 + 2)
                                    Else
                                        g3.DrawString(moji1.Substring(i, 1), fonttype1, Brushes.Black, sy, yy - 12)
                                    End If

                                    sy = sy + 14
                                End If
                            End If
                        End If
                        If tigi = 6 Then
                            If moji1.Substring(i, 1) = "+" Or moji1.Substring(i, 1) = "-" Then
                                mx = sy + 5 - 14
                            End If
                        End If
                    Next

                    If tigi = 6 Then
                        tigi2 = sy + 5
                        If tigi2 > mx And mx > 0 Then
                            g3.DrawLine(pen1b, tigi1, yy - 11, mx, yy - 11)
                        Else
                            g3.DrawLine(pen1b, tigi1, yy - 11, tigi2, yy - 11)
                        End If

                    End If
                    For i As Integer = 0 To moji2.Length - 1

                        If moji2.Substring(i, 1) >= "a" And moji2.Substring(i, 1) <= "z" Then
                            g3.DrawString(moji2.Substring(i, 1), fonttype3, Brushes.Black, xx + x + 5 + sx + tigi0 + 15 * i, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(moji2.Substring(i, 1), fonttype1, Brushes.Black, xx + x + 5 + sx + tigi0 + 15 * i, 23 + yy - 12)
                        End If
                    Next
                    aaa = CInt(moji1.ToString.Length) * 14 + 5
                    g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + aaa + 7 + tigi, 25 + yy - 12)
                    x = x + aaa + 7 + 5 + tigi - 5
                    y = y + moji1.ToString.Length + 1

                End If
                GoTo lab
            End If
            g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)
            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                x = x + 14
                y = y + 1

            Else
                If Strings.Left(st, 1) = "°" Then
                    x = x + 12
                Else
                    x = x + 28
                End If
                y = y + 2
            End If

lab:
            ' The wrap rule and the punctuation carry-over are the same as in gyou2, with dy = 40.
            If (y >= su * 2) Or x > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or
                Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    st = st & " "
                    st = st.Remove(0, 1)

                End If


                sb = x
                y = 0
                yy = yy + dy
                x = 0
            End If
            st = st.Remove(0, 1)

        Next

        ' Only the scratch is disposed; g3 stays usable for later calls.
        g4.Dispose()
        img4.Dispose()
    End Sub


    ''' <summary>
    ''' Builds the whole sheet. Options from Form101 pick the fonts and layout, problems go on the
    ''' upper part, and the same problems plus answer lines go on the lower part from y 1040. The
    ''' result replaces PictureBox1.Image.
    ''' </summary>
    Private Sub Form103_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' RadioButton1 on Form101 selects the bold set, and every later gyou2 call uses these four
        ' fonts.
        If Form101.RadioButton1.Checked = True Then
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
        Dim moji1, moji2, moji3, stt As String
        Dim x, ych, sx, sb As Integer
        Dim j As Integer

        ' Copies indexes 0 to 120 of each array, so Form101's arrays need at least 121 elements.
        For j = 0 To 120
            mondai(j) = Form101.mondai(j)
            moniti(j) = Form101.moniti(j)
            monstkota0(j) = Form101.monstkota0(j)
            monstkota1(j) = Form101.monstkota1(j)
            monstkota2(j) = Form101.monstkota2(j)
            monkotas(j) = Form101.monkotas(j)
        Next

        ' mon is how many problems are drawn, hanbetu the vertical step per problem number and
        ' yoweri an upward shift. Later checks win, so RadioButton6 overrides RadioButton7, which
        ' overrides RadioButton5. With none checked, the 6/125/100 defaults stay.
        Dim mon As Integer = 6
        Dim hanbetu As Integer = 125
        Dim yoweri As Integer = 100

        If Form101.RadioButton5.Checked = True Then
            mon = 6
            hanbetu = 125
            yoweri = 100
        End If
        If Form101.RadioButton7.Checked = True Then
            mon = 4
            hanbetu = 190
            yoweri = 200
        End If
        If Form101.RadioButton6.Checked = True Then   '２段組
            mon = 2
            hanbetu = 125
            yoweri = 100
        End If

        ' Index 0 holds the instruction line for both halves and replaces whatever Form101 stored
        ' there.
        mondai(0) = "次の計算をしなさい。"

        ' Clears the whole sheet, both halves, to white before anything is drawn.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' RadioButton40 chooses between a title built from TextBox8 and the free text of TextBox7;
        ' the two are drawn at different x positions.
        If Form101.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form101.TextBox8.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form101.TextBox7.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds a name line inside a 550×60 box at the top right.
        If Form101.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        sx = 0
        ' The instruction line goes at y 90 and wraps at 20 full-width characters.
        gyou2(0, 90, mondai(0), 20)
        For k As Integer = 1 To mon

            ' Layout 1 draws the label and markup in one call, wrapping at 30 full-width
            ' characters. Odd problems go in the left column at x 0 and even ones at x 650, and
            ' the odd y adds one extra hanbetu so each pair shares a row. With hanbetu 125 and
            ' yoweri 100, problems 1 and 2 sit at y 150, 3 and 4 at 400, and 5 and 6 at 650.
            If moniti(k) = 1 Then

                If k Mod 2 = 0 Then
                    gyou2(650, hanbetu * k - yoweri, "(" & StrConv(k.ToString, VbStrConv.Wide) & ")  " & mondai(k), 30)
                Else
                    gyou2(0, hanbetu * k + hanbetu - yoweri, "(" & StrConv(k.ToString, VbStrConv.Wide) & ")  " & mondai(k), 30)

                End If
            End If

            If moniti(k) = 4 Then
                moji1 = ""
                moji2 = ""
                moji3 = ""
                stt = mondai(k)
                ' Example: "a\b\c" gives moji1 "a", moji2 "b" and moji3 "c"; moji3 keeps any
                ' further backslashes.
                ych = stt.IndexOf("\")
                moji1 = stt.Substring(0, ych)
                stt = stt.Substring(ych + 1)

                ych = stt.IndexOf("\")
                moji2 = stt.Substring(0, ych)
                moji3 = stt.Substring(ych + 1)

                If k Mod 2 = 0 Then
                    gyou2(650, hanbetu * k - yoweri, "(" & StrConv(k.ToString, VbStrConv.Wide) & ")", 30)
                    gyou2(650 + 50, hanbetu * k - yoweri + sx + 30, moji2, 15)
                    gyou2(650 + 90, hanbetu * k - yoweri + sx, moji1, 15)
                    gyou2(650 + 90, hanbetu * k - yoweri + sx + 30, moji3, 15)
                    ' sb is never assigned in this method, so it stays 0 and the rule spans 210
                    ' pixels, from x + 50 to x + 260.
                    g.DrawLine(pen1b, 700, hanbetu * k - yoweri + sx + 72, 910 + sb, hanbetu * k - yoweri + sx + 72)
                Else
                    gyou2(0, hanbetu * k + hanbetu - yoweri, "(" & StrConv(k.ToString, VbStrConv.Wide) & ")", 30)
                    gyou2(0 + 50, hanbetu * k - yoweri + hanbetu + sx + 30, moji2, 15)
                    gyou2(90, hanbetu * k - yoweri + hanbetu + sx, moji1, 15)
                    gyou2(90, hanbetu * k - yoweri + hanbetu + sx + 30, moji3, 15)
                    g.DrawLine(pen1b, 50, hanbetu * k - yoweri + hanbetu + sx + 72, 260 + sb, hanbetu * k - yoweri + hanbetu + sx + 72)
                End If

            End If
        Next

        sx = 1040 : x = 70
        If Form101.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form101.TextBox8.Text & "解答", fonttype4, Brushes.Black, 190, 10 + sx)
        Else
            g.DrawString(Form101.TextBox7.Text & "解答", fonttype4, Brushes.Black, 100, 10 + sx)
        End If
        If Form101.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + sx)
            g.DrawRectangle(pen1b, 740, 30 + sx, 550, 60)
        End If
        gyou2(0, 90 + sx, mondai(0), 20)
        For k As Integer = 1 To mon
            ' In the answer half, layout 1 draws the problem again with a wider wrap of 35. Each
            ' non-empty monstkota0, monstkota1 or monstkota2 entry follows with a leading "=", at
            ' 50, 100 and 150 pixels below. With the defaults, problem 1 sits at y 1190 and its
            ' answer lines at 1240, 1290 and 1340.
            If moniti(k) = 1 Then
                If k Mod 2 = 0 Then
                    gyou2(650, hanbetu * k + sx - yoweri, "(" & StrConv(k.ToString, VbStrConv.Wide) & ") " & mondai(k), 35)

                    If monstkota0(k) <> "" Then gyou2(x + 650, hanbetu * k + sx - yoweri + 50, "=" & monstkota0(k), 35)
                    If monstkota1(k) <> "" Then gyou2(x + 650, hanbetu * k + sx + 50 - yoweri + 50, "=" & monstkota1(k), 35)
                    If monstkota2(k) <> "" Then gyou2(x + 650, hanbetu * k + sx + 100 - yoweri + 50, "=" & monstkota2(k), 35)
                Else
                    gyou2(0, hanbetu * k + hanbetu + sx - yoweri, "(" & StrConv(k.ToString, VbStrConv.Wide) & ")  " & mondai(k), 35)
                    If monstkota0(k) <> "" Then gyou2(x, hanbetu * k + hanbetu + sx - yoweri + 50, "=" & monstkota0(k), 35)
                    If monstkota1(k) <> "" Then gyou2(x, hanbetu * k + hanbetu + sx + 50 - yoweri + 50, "=" & monstkota1(k), 35)
                    If monstkota2(k) <> "" Then gyou2(x, hanbetu * k + hanbetu + sx + 100 - yoweri + 50, "=" & monstkota2(k), 35)
                End If
            End If

            If moniti(k) = 4 Then
                If moniti(k) = 4 Then
                    moji1 = ""
                    moji2 = ""
                    moji3 = ""
                    stt = mondai(k)
                    ych = stt.IndexOf("\")
                    moji1 = stt.Substring(0, ych)
                    stt = stt.Substring(ych + 1)

                    ych = stt.IndexOf("\")
                    moji2 = stt.Substring(0, ych)
                    moji3 = stt.Substring(ych + 1)

                    If k Mod 2 = 0 Then
                        gyou2(650, hanbetu * k - yoweri + sx, "(" & StrConv(k.ToString, VbStrConv.Wide) & ")", 30)
                        gyou2(650 + 50, hanbetu * k - yoweri + sx + 30, moji2, 15)
                        gyou2(650 + 90, hanbetu * k - yoweri + sx, moji1, 15)
                        gyou2(650 + 90, hanbetu * k - yoweri + sx + 30, moji3, 15)
                        g.DrawLine(pen1b, 700, hanbetu * k - yoweri + sx + 72, 910 + sb, hanbetu * k - yoweri + sx + 72)
                        ' monkotas(k) is drawn only here, 60 pixels below the row top, in the
                        ' column of moji1 and moji3.
                        gyou2(650 + 90, hanbetu * k - yoweri + sx + 60, monkotas(k), 15)

                    Else

                        gyou2(0, hanbetu * k + hanbetu - yoweri + sx, "(" & StrConv(k.ToString, VbStrConv.Wide) & ")", 30)
                        gyou2(0 + 50, hanbetu * k - yoweri + hanbetu + sx + 30, moji2, 15)
                        gyou2(90, hanbetu * k - yoweri + hanbetu + sx, moji1, 15)
                        gyou2(90, hanbetu * k - yoweri + hanbetu + sx + 30, moji3, 15)
                        g.DrawLine(pen1b, 50, hanbetu * k - yoweri + hanbetu + sx + 72, 260 + sb, hanbetu * k - yoweri + hanbetu + sx + 72)
                        gyou2(90, hanbetu * k - yoweri + hanbetu + sx + 60, monkotas(k), 15)

                    End If
                End If
            End If

        Next

        ' The print handler reads this image, and so does the clipboard copy; both work only after
        ' this assignment.
        PictureBox1.Image = img     'ビットマップイメージの表示

    End Sub

    ''' <summary>
    ''' Asks for confirmation and, on Yes, puts the sheet image on the clipboard.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim ans As DialogResult
        ans = MessageBox.Show("クリックボードにコピーしますか？", "",
                                MessageBoxButtons.YesNo,
                                MessageBoxIcon.Asterisk)

        'ダイアログボックスで?ボタンが押された時
        If ans = DialogResult.Yes Then
            With PictureBox1
                ' When no image has been set yet, nothing is copied.
                If Not .Image Is Nothing Then
                    'クリップボードにコピー
                    'SetDataObject(Object, Boolean)メソッドを使用すると、
                    '２番目の引数にTrueを指定した時、コピーした内容を、
                    'アプリケーションが終了しても、クリップボードに残しておくことができるようになります。
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

End Class
