''' <summary>
''' Builds a two-part worksheet image of 1310 by 1940 pixels, with the problems in the upper half
''' and the same problems with their answers drawn 1040 pixels lower. Form13_Load copies the problem
''' arrays from Form11, picks a regular or bold font set into fonttype1 to fonttype4, draws the
''' headers and lays out six problems in two columns by calling gyou2. gyou2 parses a string full of
''' marker characters into glyphs, fractions and roots on the shared Graphics g over img, while
''' gyou23, kakko and gkakko draw the same kinds of shapes onto other surfaces. The finished img
''' goes into PictureBox1, from which Button1 prints it scaled to the page and a click copies it to
''' the clipboard. The font fields must be set before any gyou2 call, and Form13_Load sets them
''' first.
''' </summary>
Public Class Form13
    Private memoryImage As Bitmap
    '描画先とするImageオブジェクトを作成する
    Public canvas As New Bitmap(1310, 1940)
    '描画先とするImageオブジェクトのGraphicsオブジェクトを作成する
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the sheet that Form13_Load fills and hands to PictureBox1. g draws into it and is the
    ''' target of gyou2 and gkakko, so those helpers mark the same sheet that Form13_Load lays out.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(1310, 1940)
    'Graphicsオブジェクトの取得
    Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(img)
    Dim img2 As Bitmap = New Bitmap(600, 600)
    'Graphicsオブジェクトの取得
    Dim g2 As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(img2)
    ''' <summary>
    ''' img3, 300 by 600 pixels, is the surface that gyou23 and kakko draw on through g3.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(300, 600)
    'Graphicsオブジェクトの取得
    Dim g3 As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(img3)
    Dim pic As Bitmap = New Bitmap(600, 600)
    'Graphicsオブジェクトの取得
    Dim pg As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(pic)
    ''' <summary>
    ''' Most fonts come in regular and bold pairs of the same size, and Form13_Load copies one
    ''' member of each pair into fonttype1 to fonttype4. The $ and root branches use fnti, fnt, fntt
    ''' and fntcc directly, so those stay regular whichever set is chosen. kakko and gkakko use fntc
    ''' for their brace.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23, FontStyle.Regular)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16, FontStyle.Regular)
    Dim fnt As New Font("ＭＳ 明朝", 20, FontStyle.Regular)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40, FontStyle.Regular)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26, FontStyle.Regular)
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Italic Or FontStyle.Bold)
    Dim fntg As New Font("ＭＳ 明朝", 16, FontStyle.Regular)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20, FontStyle.Regular)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Regular)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b, one pixel wide and black, draws every fraction bar, root overline, arc, answer line
    ''' and name box on the sheet.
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
    ''' Form13_Load fills these four arrays from Form11 for indices 0 to 100. moniti(1) picks the
    ''' layout, which is drawn for 1 or 4, and moniti(10) = 3 lengthens the layout-4 bars. mondai(0)
    ''' is the heading and mondai(1) to mondai(6) are the problems. monstkota(j), (j + 10) and (j +
    ''' 20) give up to three answer lines for problem j in layout 1, and monkotas(j) gives its
    ''' answer in layout 4.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Holds the current font set, assigned at the top of Form13_Load: fonttype1 for body text,
    ''' fonttype2 for small exponent digits, fonttype3 for italic Latin letters and fonttype4 for
    ''' titles. gyou2 and gyou23 read these fields, so calling either before Form13_Load has set
    ''' them passes Nothing to DrawString.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Counts the bytes the text takes in Shift_JIS. gyou2 compares this with the character count
    ''' to tell half-width from full-width characters: "x" gives 1 for a length of 1, while a kana
    ''' gives 2 for a length of 1.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is longer than it. For
    ''' "abcde" and 2 the start index is 5 - 2 = 3, giving "de". iLength must not be negative,
    ''' because the start index would then pass the end of the string.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(stTarget.Length - iLength)
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is longer than it.
    ''' For "abcde" and 2 the result is "ab".
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        If (iLength > stTarget.Length) Then Return stTarget

        Return stTarget.Substring(0, iLength)

    End Function

    ''' <summary>
    ''' Prints the sheet. One PrintDocument, whose PrintPage event runs pd_PrintPage, is attached to
    ''' both the print dialog and the page setup dialog. The printer chosen in the first dialog and
    ''' the margins chosen in the second therefore apply to the same job. Printing starts only when
    ''' both dialogs return OK, and cancelling either one prints nothing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New System.Drawing.Printing.PrintDocument
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        '印刷ダイアログ
        Dim dlg As New PrintDialog
        'ユーザーが設定した用紙設定へのリンク
        dlg.Document = pd
        'ユーザーが設定した余白の初期値
        Dim psdlg As New PageSetupDialog
        'PageSetupDialogが参照する用紙設定
        psdlg.Document = pd
        ' Margins are in hundredths of an inch, so 150 is one and a half inches on each side. They
        ' are set before the page setup dialog opens so that it shows these values as its starting
        ' point.
        psdlg.PageSettings.Margins.Top = 150
        psdlg.PageSettings.Margins.Bottom = 150
        psdlg.PageSettings.Margins.Right = 150
        psdlg.PageSettings.Margins.Left = 150
        '［印刷］ダイアログを表示する
        If dlg.ShowDialog() = DialogResult.OK Then
            '[ページ設定]ダイアログを表示する
            If psdlg.ShowDialog() = DialogResult.OK Then
                '印刷
                pd.Print()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws PictureBox1.Image, so it depends on Form13_Load having assigned the sheet first.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' The whole sheet bitmap is scaled to fit the margin rectangle, keeping the 1310x1940
        ' image's aspect ratio.
        Dim myRect As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' The smaller of the two ratios wins so that neither side overflows. With a 650 by 900
        ' margin box, 650 / 1310 is about 0.496 and 900 / 1940 about 0.464, so the image is drawn
        ' 608 by 900 at the top-left corner of the margins.
        Dim scale As Double = Math.Min(myRect.Width / pimg.Width, myRect.Height / pimg.Height)
        myRect = New Rectangle(myRect.X, myRect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        e.Graphics.DrawImage(PictureBox1.Image, myRect)
        ' The whole sheet fits on one page, so printing stops after this page.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a curly brace onto g3, stretched to height bai. The glyph is first rendered into a
    ''' white 30 by 60 scratch bitmap. That bitmap is then scaled into a box 30 pixels wide whose
    ''' top-left corner lies 10 pixels left of and 13 pixels above (xx, yy). The white background is
    ''' opaque, so it covers whatever is already on g3 in that box.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img As Bitmap = New Bitmap(30, 60)
        'Graphicsオブジェクトの取得
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the same brace as kakko, but stretches it onto the sheet through g, so it lands on the
    ''' image that PictureBox1 shows.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim kimg As Bitmap = New Bitmap(30, 60)
        'Graphicsオブジェクトの取得
        Dim kg As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(kimg)
        kg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        kg.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(kimg, xx - 10, yy - 13, 30, bai)
        kg.Dispose()
        kimg.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the string st onto the sheet through g from (xx, yy), consuming one marker or
    ''' character per pass and wrapping after about su full-width characters. Lowercase letters come
    ''' out italic. Text between two $ is one italic run, between two &amp; a root with an overline,
    ''' between two @ a plain run, between two ¢ a run with an arc above it, and #num/den# a stacked
    ''' fraction. Single markers give stretched brackets, small raised or baseline digits and a
    ''' plus-minus sign. Þ and Ý switch a flag that drops later denominator characters by 4 pixels.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        ' ox is the pen's offset in pixels from xx on the current line. bi counts the line's width
        ' in half-width units, where a full-width character counts 2. gi is the 40-pixel gap
        ' between wrapped lines.
        Dim ox As Integer, bi As Integer, gi As Integer, mol2 As Integer, moj2 As Integer
        Dim pk As Integer, pkx As Integer, moj5 As Integer, de As Integer, moneb As Integer, szi As Integer
        Dim moj1 As String, mons As String, mons1 As String, mons2 As String
        ' Scratch surface for brackets. Each bracket clears it to white, draws one glyph in it and
        ' stretches it onto the sheet, so this one bitmap is reused for every bracket in st.
        Dim gg As Bitmap = New Bitmap(50, 100)
        Dim gu As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(gg)
        Dim root As Boolean = False
        Dim pkx1 As Integer, pkx2 As Integer, rootx As Integer
        gi = 40
        ' After this 12-pixel shift, numerators and raised digits drawn at yy - 12 start exactly
        ' at the caller's yy.
        yy = 12 + yy
        ox = 0
        bi = 0
        ' The loop runs once per character of the original st, and each pass removes the character
        ' it handled at the bottom. Grouped markers eat several characters in one pass but append
        ' spaces, so later passes still find something. With st = "$ab$c", the first pass draws
        ' "ab" and leaves "c" followed by seven spaces. The second pass draws "c", and the last
        ' three passes draw blanks that only move ox on.
        For i = 1 To st.Length
            ' Þ and Ý draw nothing and leave ox unchanged. The flag they set lasts for the rest of
            ' st and affects only fraction denominators.
            If Strings.Left(st, 1) = "Þ" Then
                root = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                root = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + ox, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    ox = ox + 22
                Else
                    ox = ox + 15
                End If
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                mol2 = st.IndexOf("$")
                moj1 = Strings.Left(st, mol2)
                mons = ""
                For k = 1 To moj1.Length + 2
                    mons = mons & " "
                Next
                st = st.Remove(0, mol2) + mons
                g.DrawString(moj1, fnti, Brushes.Black, xx + ox + 3, yy)
                ox = ox + moj1.Length * 32
                bi = bi + moj1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + ox + 3, yy - 12)
                ox = ox + 12
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + ox + 3, yy - 12)
                ox = ox + 12
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + ox + 3, yy)
                ox = ox + 12
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + ox + 3, yy)
                ox = ox + 12
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                gu.FillRectangle(Brushes.White, 0, 0, 50, 100) 'top頂点は0,left左上は0、右下幅、高さ
                gu.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(gg, xx + ox + 5, yy - 12, 50, 200)
                ox = ox + 11
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gu.FillRectangle(Brushes.White, 0, 0, 50, 100) 'top頂点は0,left左上は0、右下幅、高さ
                gu.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(gg, xx + ox + 3, yy - 12, 50, 200)
                ' The advance works out to 14 - 5 + 3 = 12 pixels, one more than the 11 used for
                ' an opening bracket.
                ox = ox + 14 - 5 + 3
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gu.FillRectangle(Brushes.White, 0, 0, 50, 100) 'top頂点は0,left左上は0、右下幅、高さ
                gu.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(gg, xx + ox + 5, yy - 12, 50, 200)
                ox = ox + 11
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gu.FillRectangle(Brushes.White, 0, 0, 50, 100) 'top頂点は0,left左上は0、右下幅、高さ
                gu.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(gg, xx + ox + 3, yy - 12, 50, 200)
                ox = ox + 14 - 5 + 3
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                mol2 = st.IndexOf("&")
                moj1 = Strings.Left(st, mol2)
                mons = ""
                For k = 1 To moj1.Length + 2
                    mons = mons & " "
                Next
                st = st.Remove(0, mol2) + mons
                g.DrawString("√", fnt, Brushes.Black, xx + ox + 3, yy)
                ox = ox + 19
                bi = bi + 1
                mons1 = moj1
                For k = 1 To moj1.Length
                    If Strings.Left(mons1, 1) >= "a" And Strings.Left(mons1, i) < "{" Then
                        g.DrawString(Strings.Left(mons1, 1), fonttype3, Brushes.Black, xx + ox, yy - 6 + 3)
                        If Strings.Left(mons1, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            ox = ox + 18
                        Else
                            ox = ox + 18
                        End If
                        bi = bi + 1
                    ElseIf Strings.Left(mons1, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + ox, yy)
                        ox = ox + 10
                        bi = bi + 1
                    ElseIf Strings.Left(mons1, 1) >= "'" And Strings.Left(mons1, 1) < ":" Then
                        g.DrawString(Strings.Left(mons1, 1), fonttype1, Brushes.Black, xx + ox, yy - 6 + 7)
                        ox = ox + 15
                        bi = bi + 1
                    Else
                        g.DrawString(Strings.Left(mons1, 1), fonttype1, Brushes.Black, xx + ox, yy - 6 + 7)
                        ox = ox + 23
                        bi = bi + 1
                    End If
                    mons1 = mons1.Remove(0, 1)
                Next
                ' The overline starts moj1.Length * 16 - 10 pixels back from the current end and
                ' runs 5 pixels past it. For "ab" with ox at 55, it spans xx + 33 to xx + 60 at yy
                ' + 1, 4 pixels below where the letters' boxes start.
                g.DrawLine(pen1b, xx + ox - moj1.Length * 16 + 10, yy + 1, xx + ox + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                mol2 = st.IndexOf("@")
                moj1 = Strings.Left(st, mol2)
                mons = ""
                For k = 1 To moj1.Length + 2
                    mons = mons & " "
                Next
                st = st.Remove(0, mol2) + mons
                g.DrawString(moj1, fonttype1, Brushes.Black, xx + ox + 3, yy)
                ox = ox + moj1.Length * 16
                bi = bi + moj1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                mol2 = st.IndexOf("¢")
                moj1 = Strings.Left(st, mol2)
                mons = ""
                For k = 1 To moj1.Length + 2
                    mons = mons & " "
                Next
                st = st.Remove(0, mol2) + mons
                g.DrawString(moj1, fonttype1, Brushes.Black, xx + ox + 3, yy)
                If moj1.Length = 2 Then
                    g.DrawArc(pen1b, xx + ox + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + ox + 8, yy - 2, 36, 10, 185, 170)
                End If
                ox = ox + moj1.Length * 16
                bi = bi + moj1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + ox + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + ox + 3, yy + 8)
                ox = ox + 17
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + ox + 3, yy)
                ox = ox + 12
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + ox + 3, yy - 12)
                ox = ox + 12
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + ox + 3, yy - 12)
                ox = ox + 12
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                mol2 = st.IndexOf("/")
                mons1 = Strings.Left(st, mol2)
                st = st.Remove(0, mol2 + 1) + "                   　  "
                mol2 = st.IndexOf("#")
                mons2 = Strings.Left(st, mol2)
                st = st.Remove(0, mol2) + "                    　 "
                ox = ox + 2
                ' A numerator of 0 draws a lone 0, and a denominator of 1 draws the numerator
                ' inline at 15 pixels per character. In both cases no bar is drawn.
                If mons1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + ox, yy)
                    ox = ox + 15
                    bi = bi + 1
                ElseIf mons2 = "1" Then
                    g.DrawString(mons1, fonttype1, Brushes.Black, xx + ox, yy)
                    ox = ox + mons1.Length * 15
                    bi = bi + mons1.ToString.Length
                Else
                    ' Handles a numerator shorter than the denominator. The numerator is centred
                    ' over the denominator by shifting it de = 7 pixels per missing character,
                    ' which is half the 14-pixel step, so "1" over "12" gives de = 7. Numerator
                    ' glyphs sit at yy - 12, denominator glyphs at yy + 11 and the bar at yy + 13.
                    If mons1.ToString.Length < mons2.ToString.Length Then
                        de = (mons2.ToString.Length - mons1.ToString.Length) * 7
                        pkx1 = xx + ox + 5
                        pk = 0
                        pkx2 = 0
                        pkx = 0
                        szi = 0
                        moneb = 0
                        For j = 0 To mons1.Length - 1
                            ' A √ in the numerator records where its overline starts (rootx) and
                            ' how many characters run from it to the end, √ included (moj5). It
                            ' also sets pk, so that a later + or - can mark moneb.
                            If mons1.Substring(j, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, pkx1 + de, yy - 12)
                                pkx2 = pkx1 + 15 + 5
                                pkx1 = pkx1 + 15 + 2
                                pk = 6
                                szi = 2
                                rootx = pkx1
                                moj5 = mons1.Length - mons1.IndexOf("√")
                            ElseIf mons1.Substring(j, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, pkx1 + de, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, pkx1 + de, yy - 4)
                                pkx1 = pkx1 + 14
                            ElseIf mons1.Substring(j, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, pkx1 + de + 4, yy - 12)
                                pkx1 = pkx1 + 10
                            ElseIf mons1.Substring(j, 1) >= "a" And mons1.Substring(j, 1) <= "z" Then
                                g.DrawString(mons1.Substring(j, 1), fonttype3, Brushes.Black, pkx1 + de, yy - 12 - 5 + 2)
                                pkx1 = pkx1 + 14
                            Else
                                g.DrawString(mons1.Substring(j, 1), fonttype1, Brushes.Black, pkx1 + de, yy - 12)
                                pkx1 = pkx1 + 14
                            End If
                            If pk = 6 Then
                                If mons1.Substring(j, 1) = "+" Or mons1.Substring(j, 1) = "-" Then moneb = pkx1 + 5 - 14
                            End If
                        Next
                        ' The overline spans 15 pixels per character from the √ to the end, less
                        ' 7, shifted by de like the numerator. It does not use moneb.
                        If mons1.IndexOf("√") >= 0 Then g.DrawLine(pen1b, rootx + de, yy - 11, rootx + de + 15 * moj5 - 7, yy - 11)
                        For j = 0 To mons2.Length - 1
                            If mons2.Substring(j, 1) >= "a" And mons2.Substring(j, 1) <= "z" Then
                                g.DrawString(mons2.Substring(j, 1), fonttype3, Brushes.Black, xx + ox + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                            ElseIf mons2.Substring(j, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + ox + 5 + 15 * j, 23 + yy - 12 + 2)
                            ElseIf mons2.Substring(j, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + ox + 5 + 15 * j, 23 + yy - 8)
                                root = True
                                g.DrawLine(pen1b, xx + ox + 15 + 15 * (j + 1), 25 + yy - 9, xx + ox + 15 + 15 * (j + 1) + 10, 25 + yy - 9)
                            ElseIf mons2.Substring(j, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + ox + 5 + 15 * j, 23 + yy - 8)
                                root = True
                                g.DrawLine(pen1b, xx + ox + 15 + 15 * (j + 1), 25 + yy - 9, xx + ox + 15 + 15 * (j + 1) + 25, 25 + yy - 9)
                            ElseIf Not root Then
                                g.DrawString(mons2.Substring(j, 1), fonttype1, Brushes.Black, xx + ox + 5 + 15 * j, 23 + yy - 12)
                            Else
                                g.DrawString(mons2.Substring(j, 1), fonttype1, Brushes.Black, xx + ox + 5 + 15 * j, 23 + yy - 8)
                            End If
                        Next
                        ' In this case the bar and the advance come from the denominator. For a
                        ' two-character denominator, moj2 = 2 * 13 + 5 = 31, so the bar runs from
                        ' xx + ox + 5 to xx + ox + 44 and ox grows by 43. bi grows by the
                        ' denominator length plus one.
                        moj2 = mons2.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + ox + 5, 25 + yy - 12, xx + ox + moj2 + 13, 25 + yy - 12)
                        ox = ox + moj2 + 7 + 5
                        bi = bi + mons2.ToString.Length + 1
                    Else
                        de = (mons1.ToString.Length - mons2.ToString.Length) * 7
                        pkx1 = xx + ox + 5
                        pk = 0
                        pkx2 = 0
                        pkx = 0
                        szi = 0
                        moneb = 0
                        For j = 0 To mons1.Length - 1
                            If mons1.Substring(j, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, pkx1, yy - 12)
                                pkx2 = pkx1 + 15 + 5
                                pkx1 = pkx1 + 15 + 2
                                pk = 6
                                szi = 2
                            ElseIf mons1.Substring(j, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, pkx1, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, pkx1, yy - 4)
                                pkx1 = pkx1 + 14
                            ElseIf mons1.Substring(j, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, pkx1 + 4, yy - 12)
                                pkx1 = pkx1 + 10
                            ElseIf mons1.Substring(j, 1) >= "a" And mons1.Substring(j, 1) <= "z" Then
                                g.DrawString(mons1.Substring(j, 1), fonttype3, Brushes.Black, pkx1, yy - 12 - 5)
                                pkx1 = pkx1 + 14
                            Else
                                g.DrawString(mons1.Substring(j, 1), fonttype1, Brushes.Black, pkx1, yy - 12)
                                pkx1 = pkx1 + 14
                            End If
                            If pk = 6 Then
                                If mons1.Substring(j, 1) = "+" Or mons1.Substring(j, 1) = "-" Then moneb = pkx1 + 5 - 14
                            End If
                        Next
                        ' When the numerator has a root, its overline runs from just after the √
                        ' to the end, or stops at moneb when a + or - came after it. For "√3+1"
                        ' starting at P, the √ sets pkx2 to P + 20 and the 3 ends at P + 31. The +
                        ' then sets moneb to P + 36, so the line spans P + 20 to P + 36 and covers
                        ' only the 3.
                        If pk = 6 Then
                            pkx = pkx1 + 5
                            If pkx > moneb And moneb > 0 Then
                                g.DrawLine(pen1b, pkx2, yy - 11, moneb, yy - 11)
                            Else
                                g.DrawLine(pen1b, pkx2, yy - 11, pkx, yy - 11)
                            End If
                        End If
                        For j = 0 To mons2.Length - 1
                            If mons2.Substring(j, 1) >= "a" And mons2.Substring(j, 1) <= "z" Then
                                g.DrawString(mons2.Substring(j, 1), fonttype3, Brushes.Black, xx + ox + 5 + de + szi + 15 * j, 23 + yy - 12 - 5 + 2)
                            ElseIf mons2.Substring(j, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + ox + 5 + de + szi + 15 * j, 23 + yy - 12 + 2)
                            ElseIf mons2.Substring(j, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + ox + 5 + de + szi + 15 * j, 23 + yy - 8)
                                root = True
                                g.DrawLine(pen1b, xx + ox + 15 + de + szi + 15 * (j + 1), 25 + yy - 9, xx + ox + 15 + de + szi + 15 * (j + 1) + 10, 25 + yy - 9)
                            ElseIf mons2.Substring(j, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + ox + 5 + de + szi + 15 * j, 23 + yy - 8)
                                root = True
                                g.DrawLine(pen1b, xx + ox + 15 + de + szi + 15 * (j + 1), 25 + yy - 9, xx + ox + 15 + de + szi + 15 * (j + 1) + 25, 25 + yy - 9)
                            ElseIf Not root Then
                                g.DrawString(mons2.Substring(j, 1), fonttype1, Brushes.Black, xx + ox + 5 + de + szi + 15 * j, 23 + yy - 12)
                            Else
                                g.DrawString(mons2.Substring(j, 1), fonttype1, Brushes.Black, xx + ox + 5 + de + szi + 15 * j, 23 + yy - 8)
                            End If
                        Next
                        ' Here the bar and the advance come from the numerator at 14 pixels per
                        ' character, plus pk, which is 6 when a root widened it. A three-character
                        ' numerator without a root gives moj2 = 47, and ox grows by 54.
                        moj2 = mons1.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + ox + 5, 25 + yy - 12, xx + ox + moj2 + 7 + pk, 25 + yy - 12)
                        ox = ox + moj2 + 7 + 5 + pk - 5
                        bi = bi + mons1.ToString.Length + 1
                    End If
                End If
            Else
                ' Any other character is drawn in fonttype1. A half-width character (one Shift_JIS
                ' byte) advances 14 pixels and counts 1 toward bi. A full-width character advances
                ' 28 pixels and counts 2, except °, which takes 12 pixels.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + ox, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    ox = ox + 14
                    bi = bi + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        ox = ox + 12
                    Else
                        ox = ox + 28
                    End If
                    bi = bi + 2
                End If
            End If
            ' Wraps after the character just drawn once bi reaches twice su or ox passes 27 pixels
            ' per su; with su = 30 that means 60 half-width units or 810 pixels. A following
            ' period or comma, Japanese or ASCII, is drawn at the end of this line instead of
            ' opening the next. Appending a space and removing one character, together with the
            ' removal below, drops both the drawn character and the punctuation while keeping st
            ' long enough for the remaining passes.
            If bi >= su * 2 Or ox > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + ox, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                de = ox
                bi = 0
                ' yy moves down gi = 40 pixels, and ox returns to the left margin xx.
                yy = yy + gi
                ox = 0
            End If
            st = st.Remove(0, 1)
        Next
        ' The scratch bracket bitmap is created on each call, so it is released here; g belongs to
        ' the form and stays open.
        gu.Dispose()
        gg.Dispose()
    End Sub
    ''' <summary>
    ''' Uses the same notation and wrap rules as gyou2 but draws onto g3, the 300x600 img3.
    ''' Denominators here get no root handling.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim ox As Integer, bi As Integer, gi As Integer, mol2 As Integer, moj2 As Integer
        Dim pk As Integer, pkx As Integer, de As Integer, moneb As Integer, szi As Integer
        Dim moj1 As String, mons As String, mons1 As String, mons2 As String
        ' Per-call scratch bitmap for brackets, reused for every bracket and released at the end,
        ' as in gyou2.
        Dim gg As Bitmap = New Bitmap(50, 100)
        Dim gu As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(gg)
        Dim pkx1 As Integer, pkx2 As Integer
        gi = 40
        yy = 12 + yy
        ox = 0
        bi = 0
        For i = 1 To st.Length
            ' Letters here are tested directly against the range a to z. The italic fonttype3 and
            ' the 22-pixel and 15-pixel advances match gyou2.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + ox, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    ox = ox + 22
                Else
                    ox = ox + 15
                End If
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                mol2 = st.IndexOf("$")
                moj1 = Strings.Left(st, mol2)
                mons = ""
                For k = 1 To moj1.Length + 2
                    mons = mons & " "
                Next
                st = st.Remove(0, mol2) + mons
                g3.DrawString(moj1, fnti, Brushes.Black, xx + ox + 3, yy)
                ox = ox + moj1.Length * 32
                bi = bi + moj1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ox + 3, yy - 12)
                ox = ox + 12
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ox + 3, yy - 12)
                ox = ox + 12
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ox + 3, yy)
                ox = ox + 12
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + ox + 3, yy)
                ox = ox + 12
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                gu.FillRectangle(Brushes.White, 0, 0, 50, 100) 'top頂点は0,left左上は0、右下幅、高さ
                gu.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(gg, xx + ox + 5, yy - 12, 50, 200)
                ox = ox + 11
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gu.FillRectangle(Brushes.White, 0, 0, 50, 100) 'top頂点は0,left左上は0、右下幅、高さ
                gu.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(gg, xx + ox + 3, yy - 12, 50, 200)
                ox = ox + 14 - 5 + 3
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gu.FillRectangle(Brushes.White, 0, 0, 50, 100) 'top頂点は0,left左上は0、右下幅、高さ
                gu.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(gg, xx + ox + 5, yy - 12, 50, 200)
                ox = ox + 11
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gu.FillRectangle(Brushes.White, 0, 0, 50, 100) 'top頂点は0,left左上は0、右下幅、高さ
                gu.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(gg, xx + ox + 3, yy - 12, 50, 200)
                ox = ox + 14 - 5 + 3
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                mol2 = st.IndexOf("&")
                moj1 = Strings.Left(st, mol2)
                mons = ""
                For k = 1 To moj1.Length + 2
                    mons = mons & " "
                Next
                st = st.Remove(0, mol2) + mons
                g3.DrawString("√", fnt, Brushes.Black, xx + ox + 3, yy)
                ox = ox + 19
                bi = bi + 1
                mons1 = moj1
                For k = 1 To moj1.Length
                    ' Inside a root run, letters use fntcc and other characters use fnt. The
                    ' root's contents therefore stay in the regular set even when the bold fonts
                    ' are chosen.
                    If Strings.Left(mons1, 1) >= "a" And Strings.Left(mons1, i) < "{" Then
                        g3.DrawString(Strings.Left(mons1, 1), fntcc, Brushes.Black, xx + ox, yy - 6 + 3)
                        If Strings.Left(mons1, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            ox = ox + 18
                        Else
                            ox = ox + 18
                        End If
                        bi = bi + 1
                    ElseIf Strings.Left(mons1, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + ox, yy)
                        ox = ox + 10
                        bi = bi + 1
                    ElseIf Strings.Left(mons1, 1) >= "'" And Strings.Left(mons1, 1) < ":" Then
                        g3.DrawString(Strings.Left(mons1, 1), fnt, Brushes.Black, xx + ox, yy - 6 + 7)
                        ox = ox + 15
                        bi = bi + 1
                    Else
                        g3.DrawString(Strings.Left(mons1, 1), fnt, Brushes.Black, xx + ox, yy - 6 + 7)
                        ox = ox + 23
                        bi = bi + 1
                    End If
                    mons1 = mons1.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + ox - moj1.Length * 16 + 10, yy + 1, xx + ox + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                mol2 = st.IndexOf("@")
                moj1 = Strings.Left(st, mol2)
                mons = ""
                For k = 1 To moj1.Length + 2
                    mons = mons & " "
                Next
                st = st.Remove(0, mol2) + mons
                g3.DrawString(moj1, fonttype1, Brushes.Black, xx + ox + 3, yy)
                ox = ox + moj1.Length * 16
                bi = bi + moj1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                mol2 = st.IndexOf("¢")
                moj1 = Strings.Left(st, mol2)
                mons = ""
                For k = 1 To moj1.Length + 2
                    mons = mons & " "
                Next
                st = st.Remove(0, mol2) + mons
                g3.DrawString(moj1, fonttype1, Brushes.Black, xx + ox + 3, yy)
                If moj1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + ox + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + ox + 8, yy - 2, 36, 10, 185, 170)
                End If
                ox = ox + moj1.Length * 16
                bi = bi + moj1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + ox + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + ox + 3, yy + 8)
                ox = ox + 17
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ox + 3, yy)
                ox = ox + 12
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ox + 3, yy - 12)
                ox = ox + 12
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ox + 3, yy - 12)
                ox = ox + 12
                bi = bi + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                mol2 = st.IndexOf("/")
                mons1 = Strings.Left(st, mol2)
                st = st.Remove(0, mol2 + 1) + "                   　  "
                mol2 = st.IndexOf("#")
                mons2 = Strings.Left(st, mol2)
                st = st.Remove(0, mol2) + "                    　 "
                ox = ox + 2
                If mons1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + ox, yy)
                    ox = ox + 15
                    bi = bi + 1
                ElseIf mons2 = "1" Then
                    g3.DrawString(mons1, fonttype1, Brushes.Black, xx + ox, yy)
                    ox = ox + mons1.Length * 15
                    bi = bi + mons1.ToString.Length
                Else
                    If mons1.ToString.Length < mons2.ToString.Length Then
                        de = (mons2.ToString.Length - mons1.ToString.Length) * 7
                        pkx1 = xx + ox + 5
                        pk = 0
                        pkx2 = 0
                        pkx = 0
                        szi = 0
                        moneb = 0
                        For j = 0 To mons1.Length - 1
                            If mons1.Substring(j, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, pkx1 + de, yy - 12)
                                pkx2 = pkx1 + 15 + 5
                                pkx1 = pkx1 + 15 + 2
                                pk = 6
                                szi = 2
                            ElseIf mons1.Substring(j, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, pkx1 + de, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, pkx1 + de, yy - 4)
                                pkx1 = pkx1 + 14
                            ElseIf mons1.Substring(j, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, pkx1 + de + 4, yy - 12)
                                pkx1 = pkx1 + 10
                            ElseIf mons1.Substring(j, 1) >= "a" And mons1.Substring(j, 1) <= "z" Then
                                g3.DrawString(mons1.Substring(j, 1), fonttype3, Brushes.Black, pkx1 + de, yy - 12 - 5 + 2)
                                pkx1 = pkx1 + 14
                            Else
                                g3.DrawString(mons1.Substring(j, 1), fonttype1, Brushes.Black, pkx1 + de, yy - 12)
                                pkx1 = pkx1 + 14
                            End If
                            If pk = 6 Then
                                If mons1.Substring(j, 1) = "+" Or mons1.Substring(j, 1) = "-" Then moneb = pkx1 + 5 - 14
                            End If
                        Next
                        ' The numerator overline starts 3 pixels before pkx2 and spans 15 pixels
                        ' per character from the √ onward, less 7, shifted by de. With the
                        ' numerator starting at P, the line begins at P + 17 + de.
                        If mons1.IndexOf("√") >= 0 Then g3.DrawLine(pen1b, pkx2 - 3 + de, yy - 11, pkx2 - 3 + de + 15 * (mons1.Length - mons1.IndexOf("√")) - 7, yy - 11)
                        ' Denominator characters are drawn as letters in fonttype3 or as anything
                        ' else in fonttype1. ß, á and ^ get no special drawing here.
                        For j = 0 To mons2.Length - 1
                            If mons2.Substring(j, 1) >= "a" And mons2.Substring(j, 1) <= "z" Then
                                g3.DrawString(mons2.Substring(j, 1), fonttype3, Brushes.Black, xx + ox + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(mons2.Substring(j, 1), fonttype1, Brushes.Black, xx + ox + 5 + 15 * j, 23 + yy - 12)
                            End If
                        Next
                        moj2 = mons2.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + ox + 5, 25 + yy - 12, xx + ox + moj2 + 13, 25 + yy - 12)
                        ox = ox + moj2 + 7 + 5
                        bi = bi + mons2.ToString.Length + 1
                    Else
                        de = (mons1.ToString.Length - mons2.ToString.Length) * 7
                        pkx1 = xx + ox + 5
                        pk = 0
                        pkx2 = 0
                        pkx = 0
                        szi = 0
                        moneb = 0
                        For j = 0 To mons1.Length - 1
                            If mons1.Substring(j, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, pkx1, yy - 12)
                                pkx2 = pkx1 + 15 + 5
                                pkx1 = pkx1 + 15 + 2
                                pk = 6
                                szi = 2
                            ElseIf mons1.Substring(j, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, pkx1, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, pkx1, yy - 4)
                                pkx1 = pkx1 + 14
                            ElseIf mons1.Substring(j, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, pkx1 + 4, yy - 12)
                                pkx1 = pkx1 + 10
                            ElseIf mons1.Substring(j, 1) >= "a" And mons1.Substring(j, 1) <= "z" Then
                                g3.DrawString(mons1.Substring(j, 1), fonttype3, Brushes.Black, pkx1, yy - 12 - 5 + 2)
                                pkx1 = pkx1 + 14
                            Else
                                g3.DrawString(mons1.Substring(j, 1), fonttype1, Brushes.Black, pkx1, yy - 12)
                                pkx1 = pkx1 + 14
                            End If
                            If pk = 6 Then
                                If mons1.Substring(j, 1) = "+" Or mons1.Substring(j, 1) = "-" Then moneb = pkx1 + 5 - 14
                            End If
                        Next
                        If pk = 6 Then
                            pkx = pkx1 + 5
                            If pkx > moneb And moneb > 0 Then
                                g3.DrawLine(pen1b, pkx2, yy - 11, moneb, yy - 11)
                            Else
                                g3.DrawLine(pen1b, pkx2, yy - 11, pkx, yy - 11)
                            End If
                        End If
                        For j = 0 To mons2.Length - 1
                            If mons2.Substring(j, 1) >= "a" And mons2.Substring(j, 1) <= "z" Then
                                g3.DrawString(mons2.Substring(j, 1), fonttype3, Brushes.Black, xx + ox + 5 + de + szi + 15 * j, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(mons2.Substring(j, 1), fonttype1, Brushes.Black, xx + ox + 5 + de + szi + 15 * j, 23 + yy - 12)
                            End If
                        Next
                        moj2 = mons1.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + ox + 5, 25 + yy - 12, xx + ox + moj2 + 7 + pk, 25 + yy - 12)
                        ox = ox + moj2 + 7 + 5 + pk - 5
                        bi = bi + mons1.ToString.Length + 1
                    End If
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + ox, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    ox = ox + 14
                    bi = bi + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        ox = ox + 12
                    Else
                        ox = ox + 28
                    End If
                    bi = bi + 2
                End If
            End If
            ' Uses the same wrap rule and punctuation handling as gyou2, measured against su
            ' rather than against the 300-pixel width of img3.
            If bi >= su * 2 Or ox > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + ox, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                de = ox
                bi = 0
                yy = yy + gi
                ox = 0
            End If
            st = st.Remove(0, 1)
        Next
        gu.Dispose()
        gg.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the sheet. It picks the font set, copies the problem data from Form11 and paints the
    ''' upper (problem) and lower (answer, 1040 pixels down) headers. It then draws layout 1 or
    ''' layout 4 depending on moniti(1) and shows the result. Any other value of moniti(1) leaves
    ''' both halves with headers only.
    ''' </summary>
    Private Sub Form13_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim a As Integer
        Dim b As Integer
        Dim c As String
        Dim d As String
        Dim f As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim h As String
        Dim dl As Integer
        ' RadioButton1 on Form11 selects the bold set; otherwise the regular set is used.
        If Form11.RadioButton1.Checked Then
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
        ' The labelled loop copies indices 0 through 100 inclusive, which is 101 entries of each
        ' array. mondai(101) to mondai(120) are left as Nothing.
        k = 0
Dou3:
        mondai(k) = Form11.mondai(k)
        moniti(k) = Form11.moniti(k)
        monstkota(k) = Form11.monstkota(k)
        monkotas(k) = Form11.monkotas(k)
        k += 1
        If k <= 100 Then GoTo Dou3
        ' A new Bitmap starts fully transparent, so the sheet is painted white before anything
        ' else. Printing and the clipboard copy then get a white background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' With RadioButton40 checked, the title is a fixed prefix followed by TextBox1's text.
        ' Otherwise it is TextBox2's text alone, drawn further to the left.
        If Form11.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form11.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form11.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds the class, number and name line inside a 550 by 60 box at the top
        ' right.
        If Form11.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        ' a = 1040 offsets everything in the answer half, and b = 70 indents the answer lines
        ' under each problem. The answer header repeats the title with a suffix appended.
        a = 1040
        b = 70
        'グラフィックスデバイスにより文字列の描画
        If Form11.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form11.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + a)
        Else
            g.DrawString(Form11.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + a)
        End If
        If Form11.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + a)
            g.DrawRectangle(pen1b, 740, 30 + a, 550, 60)
        End If
        ' Layout 1 uses mondai(0) as the heading and puts problems 1 to 6 in two columns, odd ones
        ' at x 0 and even ones at x 650. Odd j is placed at 125 * j + 25 and even j at 125 * j -
        ' 100, so each pair shares a row: problems 1 and 2 at y 150, 3 and 4 at 400, and 5 and 6
        ' at 650. StrConv with vbWide turns the number into a full-width digit for the label.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For j = 1 To 6
                If j Mod 2 = 0 Then
                    gyou2(650, 125 * j - 100, "(" & (StrConv(j.ToString, vbWide)) & ")  " & mondai(j), 30)
                Else
                    gyou2(0, 125 * j + 125 - 100, "(" & (StrConv(j.ToString, vbWide)) & ")  " & mondai(j), 30)
                End If
            Next j
        End If
        ' The answer half repeats the problems with a wrap width of 35. Under each problem it adds
        ' up to three lines from monstkota(j), monstkota(j + 10) and monstkota(j + 20), each
        ' prefixed with = and placed 50, 100 and 150 pixels below. Entries that are empty or
        ' Nothing are skipped, because VB compares Nothing as equal to an empty string.
        If moniti(1) = 1 Then
            gyou2(0, 90 + a, mondai(0), 20)
            For j = 1 To 6
                If j Mod 2 = 0 Then
                    gyou2(650, 125 * j + a - 100, "(" & (StrConv(j.ToString, vbWide)) & ")  " & mondai(j), 35)
                    If monstkota(j) <> "" Then gyou2(b + 650, 125 * j + a - 100 + 50, "=" & monstkota(j), 35)
                    If monstkota(j + 10) <> "" Then gyou2(b + 650, 125 * j + a + 50 - 100 + 50, "=" & monstkota(j + 10), 35)
                    If monstkota(j + 20) <> "" Then gyou2(b + 650, 125 * j + a + 100 - 100 + 50, "=" & monstkota(j + 20), 35)
                Else
                    gyou2(0, 125 * j + 125 + a - 100, "(" & (StrConv(j.ToString, vbWide)) & ")  " & mondai(j), 35)
                    If monstkota(j) <> "" Then gyou2(b, 125 * j + 125 + a - 100 + 50, "=" & monstkota(j), 35)
                    If monstkota(j + 10) <> "" Then gyou2(b, 125 * j + 125 + a + 50 - 100 + 50, "=" & monstkota(j + 10), 35)
                    If monstkota(j + 20) <> "" Then gyou2(b, 125 * j + 125 + a + 100 - 100 + 50, "=" & monstkota(j + 20), 35)
                End If
            Next
        End If

        ' a goes back to 0 for the upper half of layout 4. dl lengthens every bar in that layout
        ' by 30 pixels when moniti(10) is 3.
        a = 0
        If moniti(10) = 3 Then
            dl = 30
        Else
            dl = 0
        End If
        ' In layout 4 each problem string must hold two backslashes, which split it into c, f and
        ' d; for "A\B\C" that gives c = "A", f = "B" and d = "C". Without both backslashes,
        ' IndexOf returns -1 and Substring raises an exception.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For j = 1 To 6
                c = ""
                f = ""
                d = ""
                h = mondai(j)
                i = h.IndexOf("\")
                c = h.Substring(0, i)
                h = h.Substring(i + 1)
                i = h.IndexOf("\")
                f = h.Substring(0, i)
                d = h.Substring(i + 1)

                ' Within a cell, f sits at the left 30 pixels down, c sits at the top 40 pixels
                ' further right, and d sits under c. A bar 72 pixels below the cell top runs 180
                ' pixels, plus dl, from f's left edge.
                If j Mod 2 = 0 Then
                    gyou2(650, 125 * j + a - 100, "(" & (StrConv(j.ToString, vbWide)) & ")", 35)
                    gyou2(750, 125 * j + a - 100 + 30, f, 15)
                    gyou2(790, 125 * j + a - 100, c, 15)
                    gyou2(790, 125 * j + a - 100 + 30, d, 15)
                    g.DrawLine(pen1b, 750, 125 * j + a - 100 + 72, 930 + dl, 125 * j + a - 100 + 72)
                Else
                    gyou2(0, 125 * j + 125 + a - 100, "(" & (StrConv(j.ToString, vbWide)) & ")", 35)
                    gyou2(100, 125 * j + 125 - 100 + a + 30, f, 15)
                    gyou2(140, 125 * j + 125 - 100 + a, c, 15)
                    gyou2(140, 125 * j + 125 - 100 + a + 30, d, 15)
                    g.DrawLine(pen1b, 100, 125 * j + 125 - 100 + 72, 280 + dl, 125 * j + 125 - 100 + 72)
                End If
            Next j
        End If
        ' The answer half of layout 4 repeats each cell 1040 pixels lower and writes monkotas(j)
        ' 60 pixels below the cell top in c's column. b is set to 0 so that the x positions match
        ' the upper half.
        b = 0
        a = 1040
        If moniti(1) = 4 Then
            gyou2(0, 90 + a, mondai(0), 20)
            For j = 1 To 6
                c = ""
                f = ""
                d = ""
                h = mondai(j)
                i = h.IndexOf("\")
                c = h.Substring(0, i)
                h = h.Substring(i + 1)
                i = h.IndexOf("\")
                f = h.Substring(0, i)
                d = h.Substring(i + 1)

                If j Mod 2 = 0 Then
                    gyou2(650 + b, 125 * j + a - 100, "(" & (StrConv(j.ToString, vbWide)) & ")", 35)
                    gyou2(650 + b + 100, 125 * j + a - 100 + 30, f, 15)
                    gyou2(650 + b + 100 + 40, 125 * j + a - 100, c, 15)
                    gyou2(650 + b + 100 + 40, 125 * j + a - 100 + 30, d, 15)
                    g.DrawLine(pen1b, 650 + b + 100, 125 * j + a - 100 + 72, 650 + b + 100 + 180 + dl, 125 * j + a - 100 + 72)
                    gyou2(650 + b + 100 + 40, 125 * j + a - 100 + 60, monkotas(j), 15)
                Else
                    gyou2(0 + b, 125 * j + 125 + a - 100, "(" & (StrConv(j.ToString, vbWide)) & ")", 35)
                    gyou2(100 + b, 125 * j + 125 - 100 + a + 30, f, 15)
                    gyou2(100 + b + 40, 125 * j + 125 - 100 + a, c, 15)
                    gyou2(100 + b + 40, 125 * j + 125 - 100 + a + 30, d, 15)
                    g.DrawLine(pen1b, 100 + b, 125 * j + a + 125 - 100 + 72, 100 + b + 180 + dl, 125 * j + a + 125 - 100 + 72)
                    gyou2(100 + b + 40, 125 * j + a + 125 - 100 + 60, monkotas(j), 15)
                End If
            Next j
        End If

        ' The picture box now shows img, and both printing and the clipboard copy read it from
        ' PictureBox1.Image.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks before copying. With True as the second argument, the image stays on the clipboard
    ''' after the program exits. The confirmation message appears after a Yes even when no image was
    ''' set.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
                                             MessageBoxButtons.YesNo,
                                             MessageBoxIcon.Information)

        If result = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub
End Class
