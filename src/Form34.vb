''' <summary>
''' Renders a two-part printable worksheet into one 1310x1940 bitmap. Form34_Load copies the
''' question data and option choices from Form31, fills img white, draws the question sheet in the
''' upper part and then a matching answer sheet shifted down by 1040 px. Every text run goes through
''' gyou2, which walks a marked-up string one character at a time, turns marker characters into
''' fractions, radicals, superscripts, stretched brackets and arcs, and wraps lines by a count and
''' pixel budget. The drawing routines share the fields img/g and the font slots fonttype1 to
''' fonttype4, so Load must set the fonts before the first gyou2 call. The finished img is shown in
''' PictureBox1; Button1 prints it scaled to a single page through pd_PrintPage, and clicking the
''' picture copies it to the clipboard, while gyou23 and kakko apply the same drawing to the smaller
''' img3 through g3.
''' </summary>
Public Class Form34
    Dim memoryImage As Bitmap

    Public canvas As Bitmap = New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Main sheet bitmap and its Graphics. gyou2, gkakko and Form34_Load draw here, and the result
    ''' becomes PictureBox1.Image. The height leaves room for the question half starting at y 0 and
    ''' the answer half starting at y 1040.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As Bitmap = New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Second drawing surface of 300x600; gyou23 and kakko draw on it through g3.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Font pool. Form34_Load copies either a regular or a bold set of these into fonttype1 to
    ''' fonttype4, while fnt, fnti, fntt and fntcc are used directly by the drawing routines
    ''' regardless of that choice.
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
    ''' pen1b draws the fraction bars, root overlines, arcs and answer lines in the drawing
    ''' routines.
    ''' </summary>
    Dim pen1b As Pen = New Pen(Color.Black, 1)
    Dim pen2b As Pen = New Pen(Color.Black, 2)
    Dim pen3b As Pen = New Pen(Color.Black, 3)
    Dim pen4b As Pen = New Pen(Color.Black, 4)
    Dim hpen As Pen = New Pen(Color.Black, 1)
    Dim npen As Pen = New Pen(Color.Black, 1)
    Dim pen1r As Pen = New Pen(Color.Red, 1)

    Dim rnd As New System.Random()

    ''' <summary>
    ''' Question data, copied index by index from the same-named arrays of Form31 for indices 0 to
    ''' 100 in Form34_Load; mondai has room for 121 entries but only the first 101 are filled here.
    ''' moniti(1) picks the layout, and moniti(10) = 3 lengthens the layout-4 answer lines by 30 px.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Active font slots: fonttype1 for body text, fonttype2 for small digits, fonttype3 for
    ''' lowercase Latin letters and fonttype4 for titles. They stay Nothing until Form34_Load
    ''' assigns them, so gyou2 and gyou23 depend on Load having run first.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Counts bytes in Shift_JIS. The drawing routines compare this with the character count to
    ''' tell a one-byte (half-width) character from a two-byte (full-width) one: "A" gives 1 and "あ"
    ''' gives 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").
            GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter; sRight("abcde",
    ''' 2) is "de" and sRight("ab", 5) is "ab".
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
    ''' 2) is "ab".
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Builds a fresh PrintDocument on each click and wires pd_PrintPage to it, so each print job
    ''' draws whatever PictureBox1 shows at that moment.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New System.Drawing.Printing.PrintDocument
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        Dim pdi As New PrintDialog
        pdi.Document = pd
        Dim psd As New PageSetupDialog
        psd.Document = pd
        ' Margins are in hundredths of an inch, so 150 gives 1.5 inch on each side as the starting
        ' value shown in the page setup dialog.
        psd.PageSettings.Margins.Top = 150
        psd.PageSettings.Margins.Bottom = 150
        psd.PageSettings.Margins.Right = 150
        psd.PageSettings.Margins.Left = 150
        ' The printer dialog comes first and the page setup second; cancelling either one stops
        ' the job before Print is called.
        If pdi.ShowDialog() = DialogResult.OK Then
            If psd.ShowDialog() = DialogResult.OK Then
                '印刷の実行
                pd.Print()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The whole sheet is scaled to fit the margin bounds as one page, keeping its 1310x1940
    ''' proportions. This depends on Image having been set in Form34_Load.
    ''' </summary>
    Private Sub pd_PrintPage(
        ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)

        '印刷するイメージと印刷先の四角形を指定
        Dim rct As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' The smaller of the two ratios keeps the whole image inside the margins without
        ' distortion. With margin bounds 650 wide and 900 high, 650/1310 ≈ 0.496 and 900/1940 ≈
        ' 0.464, so the scale is 0.464 and the image is drawn at about 608x900.
        Dim scale As Double = Math.Min(rct.Width / pimg.Width, rct.Height / pimg.Height)
        ' The image is anchored at the top-left corner of the margin bounds; any spare width or
        ' height stays blank on the right or at the bottom.
        rct = New Rectangle(rct.X, rct.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        '印刷する
        e.Graphics.DrawImage(PictureBox1.Image, rct)

        'これ以上、印刷するものがない場合はFalseを設定
        e.HasMorePages = False
    End Sub

    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        ' Draws "{" into a white 30x60 scratch bitmap and stretches it into a box 30 wide and bai
        ' high on g3 at (xx-10, yy-13), so bai sets the brace height. The white background is
        ' copied too and covers that box. The scratch bitmap and its Graphics are released on
        ' every call.
        Dim img4 As Bitmap = New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(System.Drawing.Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        ' Same brace as kakko, but drawn onto the main sheet through g instead of g3.
        Dim img4 As Bitmap = New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(System.Drawing.Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the marked-up string st on g, starting at (xx, yy). i is the pen's x offset in pixels
    ''' and k counts width units (one per half-width character, two per full-width one). Once k
    ''' reaches 2*su or i passes 27*su, the pen drops 40 px and returns to xx; for su = 20 a line
    ''' ends after 40 units or past 540 px. Each pass removes one character from the front of st,
    ''' and markers that consume a delimited body strip it and pad st with spaces so the fixed
    ''' number of passes still finds characters to read.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)  ''複文字当
        Dim fbun1, fbun2, fbun2blank1, fbun2blank2 As String
        Dim i, j, k, kok, kbun1WaveLeng, l, ri, sj2, aj, sj0, sj3, asj, jj, ss, ssn, qq As Integer
        Dim img4 As Bitmap = New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        Dim waru As Boolean
        waru = False
        ' j is the line advance in pixels used at each wrap.
        j = 40
        ' Shifts the baseline down 12 px, so the raised (yy - 12) numerators and superscripts on
        ' the first line land at the caller's yy.
        yy = 12 + yy
        i = 0
        k = 0
        Dim vvl As Integer = st.Length
        ' The pass count is fixed at the starting length, while st itself shrinks and grows inside
        ' the loop.
        For sk = 1 To vvl
            ' Þ turns the waru flag on and Ý turns it off, and neither one draws anything or
            ' changes i or k. While waru is on, plain denominator characters in fractions are
            ' drawn 4 px lower.
            If Strings.Left(st, 1) = "Þ" Then
                waru = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                waru = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, sk) < "{" Then
                ' Lowercase letters use the Latin slot fonttype3, raised 4 px; m and w get 22 px
                ' of advance and the others 15.
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + i, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i += 22
                Else
                    i += 15
                End If

                k += 1

            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                kok = st.IndexOf("$")
                fbun2blank1 = Strings.Left(st, kok)
                fbun2blank2 = ""
                For l = 1 To fbun2blank1.Length + 2
                    fbun2blank2 &= " "
                Next
                st = st.Remove(0, kok) & fbun2blank2
                g.DrawString(fbun2blank1, fnti, Brushes.Black, xx + i + 3, yy)
                ' The advance is a fixed 32 px per character, independent of the glyph widths fnti
                ' actually produces.
                i += fbun2blank1.Length * 32 'fnti
                k += fbun2blank1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i += 12
                k += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i += 12
                k += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + i + 3, yy)
                i += 12
                k += 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + i + 3, yy)
                i += 12
                k += 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' For the brackets Í, Ì, Ú and Ù, the glyph is drawn on the white 50x100 scratch
                ' bitmap, which is then stretched to 50x200 on g, so the bracket is twice as tall
                ' as normal text. The scratch bitmap is refilled for each bracket, and its white
                ' fill also paints the 50x200 area on g. Opening forms advance 11 px.
                g4.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + i + 5, yy - 12, 50, 200)
                i += 11
                k += 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + i + 3, yy - 12, 50, 200)
                ' 14 - 5 + 3 gives 12 px of advance for closing forms.
                i += 14 - 5 + 3
                k += 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + i + 5, yy - 12, 50, 200)
                i += 11
                k += 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + i + 3, yy - 12, 50, 200)
                i += 14 - 5 + 3
                k += 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                kok = st.IndexOf("&")
                fbun2blank1 = Strings.Left(st, kok)
                fbun2blank2 = ""
                For l = 1 To fbun2blank1.Length + 2
                    fbun2blank2 &= " "
                Next
                st = st.Remove(0, kok) & fbun2blank2
                ' fnt is used here regardless of the bold setting chosen in Form34_Load.
                g.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)
                i += 19 'fnt
                k += 1
                Dim TT1 As String
                TT1 = fbun2blank1
                For l = 1 To fbun2blank1.Length
                    If Strings.Left(TT1, 1) >= "a" And Strings.Left(TT1, sk) < "{" Then
                        g.DrawString(Strings.Left(TT1, 1), fonttype3, Brushes.Black, xx + i, yy - 6 + 3)
                        If Strings.Left(TT1, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            i += 18
                        Else
                            i += 18
                        End If
                        k += 1
                    ElseIf Strings.Left(TT1, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + i, yy)
                        i += 10
                        k += 1
                    ElseIf Strings.Left(TT1, 1) >= "'" And Strings.Left(TT1, 1) < ":" Then
                        g.DrawString(Strings.Left(TT1, 1), fonttype1, Brushes.Black, xx + i, yy - 6 + 7)
                        i += 15
                        k += 1
                    Else
                        g.DrawString(Strings.Left(TT1, 1), fonttype1, Brushes.Black, xx + i, yy - 6 + 7)
                        i += 23
                        k += 1
                    End If
                    TT1 = TT1.Remove(0, 1)
                Next
                ' The overline start is estimated back from the pen at 16 px per body character,
                ' independent of the advances actually used in the loop above.
                g.DrawLine(pen1b, xx + i - fbun2blank1.Length * 16 + 10, yy + 1, xx + i + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                kok = st.IndexOf("@")
                fbun2blank1 = Strings.Left(st, kok)
                fbun2blank2 = ""
                For l = 1 To fbun2blank1.Length + 2
                    fbun2blank2 &= " "
                Next
                st = st.Remove(0, kok) & fbun2blank2
                g.DrawString(fbun2blank1, fonttype1, Brushes.Black, xx + i + 3, yy)
                i += fbun2blank1.Length * 16
                k += fbun2blank1.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                kok = st.IndexOf("¢")
                fbun2blank1 = Strings.Left(st, kok)
                fbun2blank2 = ""
                For l = 1 To fbun2blank1.Length + 2
                    fbun2blank2 &= " "
                Next
                st = st.Remove(0, kok) & fbun2blank2
                g.DrawString(fbun2blank1, fonttype1, Brushes.Black, xx + i + 3, yy)
                If fbun2blank1.Length = 2 Then
                    g.DrawArc(pen1b, xx + i + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + i + 8, yy - 2, 36, 10, 185, 170)
                End If
                i += fbun2blank1.Length * 16
                k += fbun2blank1.Length


            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + i + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + i + 3, yy + 8)
                i += 17
                k += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + i + 3, yy)
                i += 12
                k += 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i += 12
                k += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i += 12
                k += 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "
                kok = st.IndexOf("/")
                fbun1 = Strings.Left(st, kok) '  / より前は=   １つめの文字列
                st = st.Remove(0, kok + 1) & "                   　  "
                kok = st.IndexOf("#")
                fbun2 = Strings.Left(st, kok) ' / より後ろの文字列（fbun2）
                st = st.Remove(0, kok) & "                    　 "
                i += 2
                ' Numerator "0" prints just "0", and denominator "1" prints the numerator inline
                ' at 15 px per character; neither case draws a bar.
                If fbun1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + i, yy)
                    i += 15
                    k += 1
                Else
                    If fbun2 = "1" Then
                        g.DrawString(fbun1, fonttype1, Brushes.Black, xx + i, yy)
                        i += fbun1.Length * 15
                        k += fbun1.ToString.Length
                    Else
                        ' When the numerator is shorter than the denominator, the numerator is
                        ' shifted right by ri = 7 px per character of length difference to centre
                        ' it, and the bar length and advance follow the denominator. For example,
                        ' "1" over "12" gives ri = 7.
                        If fbun1.ToString.Length < fbun2.ToString.Length Then
                            ri = (fbun2.ToString.Length - fbun1.ToString.Length) * 7
                            sj2 = xx + i + 5
                            aj = 0
                            sj0 = 0
                            sj3 = 0
                            jj = 0
                            asj = 0
                            For l = 0 To fbun1.Length - 1
                                ' The numerator is drawn 12 px above the pen line. At a √, ss and
                                ' ssn record where the root's body starts and how many characters,
                                ' counted from the √ to the end, the overline after the loop must
                                ' cover.
                                If fbun1.Substring(l, 1) = "√" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, sj2 + ri, yy - 12)
                                    sj0 = sj2 + 15 + 5
                                    sj2 += 15 + 2
                                    aj = 6
                                    jj = 2
                                    ss = sj2
                                    ssn = fbun1.Length - fbun1.IndexOf("√")
                                ElseIf fbun1.Substring(l, 1) = "Æ" Then
                                    g.DrawString("+", fonttype1, Brushes.Black, sj2 + ri, yy - 14)
                                    g.DrawString("-", fonttype1, Brushes.Black, sj2 + ri, yy - 4)
                                    sj2 += 14
                                ElseIf fbun1.Substring(l, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, sj2 + ri + 4, yy - 12)
                                    sj2 += 10
                                Else
                                    If fbun1.Substring(l, 1) >= "a" And fbun1.Substring(l, 1) <= "z" Then
                                        g.DrawString(fbun1.Substring(l, 1), fonttype3, Brushes.Black, sj2 + ri, yy - 12 - 5 + 2)
                                    Else
                                        g.DrawString(fbun1.Substring(l, 1), fonttype1, Brushes.Black, sj2 + ri, yy - 12)
                                    End If
                                    sj2 = sj2 + 14
                                End If
                                ' Once a √ has been seen, each later "+" or "-" sets asj to 5 px
                                ' into that sign's cell, marking where the root overline can stop.
                                If aj = 6 Then
                                    If fbun1.Substring(l, 1) = "+" Or fbun1.Substring(l, 1) = "-" Then
                                        asj = sj2 + 5 - 14
                                    End If
                                End If
                            Next
                            ' This overline is drawn when the numerator holds a √. It covers ssn
                            ' characters at 15 px each, starting from ss.
                            If fbun1.IndexOf("√") >= 0 Then
                                g.DrawLine(pen1b, ss + ri, yy - 11, ss + ri + 15 * ssn - 7, yy - 11)
                            End If
                            For l = 0 To fbun2.Length - 1
                                ' Denominator characters go 23 px below the numerator at a fixed
                                ' 15 px pitch. ß and á draw a √ with a short overline of 10 or 25
                                ' px and switch waru on, which lowers the following plain
                                ' characters by 4 px for the rest of the string.
                                If fbun2.Substring(l, 1) >= "a" And fbun2.Substring(l, 1) <= "z" Then
                                    g.DrawString(fbun2.Substring(l, 1), fonttype3, Brushes.Black, xx + i + 5 + 15 * l, 23 + yy - 12 - 5 + 2)
                                ElseIf fbun2.Substring(l, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + i + 5 + 15 * l, 23 + yy - 12 + 2)
                                ElseIf fbun2.Substring(l, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + i + 5 + 15 * l, 23 + yy - 8)
                                    waru = True
                                    g.DrawLine(pen1b, xx + i + 15 + 15 * (l + 1), 25 + yy - 9, xx + i + 15 + 15 * (l + 1) + 10, 25 + yy - 9)
                                ElseIf fbun2.Substring(l, 1) = "á" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + i + 5 + 15 * l, 23 + yy - 8)
                                    waru = True
                                    g.DrawLine(pen1b, xx + i + 15 + 15 * (l + 1), 25 + yy - 9, xx + i + 15 + 15 * (l + 1) + 25, 25 + yy - 9)
                                Else
                                    If waru = False Then
                                        g.DrawString(fbun2.Substring(l, 1), fonttype1, Brushes.Black, xx + i + 5 + 15 * l, 23 + yy - 12)
                                    Else
                                        g.DrawString(fbun2.Substring(l, 1), fonttype1, Brushes.Black, xx + i + 5 + 15 * l, 23 + yy - 8)
                                    End If
                                End If
                            Next
                            ' Bar length and advance come from the denominator length. For "12",
                            ' kbun1WaveLeng is 2*13+5 = 31, the bar runs from 5 to 44 px past the
                            ' pen, and i grows by 43; k counts the denominator plus one.
                            kbun1WaveLeng = fbun2.ToString.Length * 13 + 5
                            g.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + kbun1WaveLeng + 13, 25 + yy - 12)
                            i += kbun1WaveLeng + 7 + 5
                            k += fbun2.ToString.Length + 1
                        Else
                            ' When the numerator is at least as long as the denominator, the
                            ' numerator starts at the pen, and the denominator is shifted by ri
                            ' plus jj = 2 when the numerator contains a √.
                            ri = (fbun1.ToString.Length - fbun2.ToString.Length) * 7
                            sj2 = xx + i + 5
                            aj = 0
                            sj0 = 0
                            sj3 = 0
                            jj = 0
                            asj = 0
                            For l = 0 To fbun1.Length - 1
                                If fbun1.Substring(l, 1) = "√" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, sj2, yy - 12)
                                    sj0 = sj2 + 15 + 5
                                    sj2 += 15 + 2
                                    aj = 6
                                    jj = 2
                                ElseIf fbun1.Substring(l, 1) = "Æ" Then
                                    g.DrawString("+", fonttype1, Brushes.Black, sj2, yy - 14)
                                    g.DrawString("-", fonttype1, Brushes.Black, sj2, yy - 4)
                                    sj2 += 14
                                ElseIf fbun1.Substring(l, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, sj2 + 4, yy - 12)
                                    sj2 += 10
                                Else
                                    If fbun1.Substring(l, 1) >= "a" And fbun1.Substring(l, 1) <= "z" Then
                                        g.DrawString(fbun1.Substring(l, 1), fonttype3, Brushes.Black, sj2, yy - 12 - 5)
                                    Else
                                        g.DrawString(fbun1.Substring(l, 1), fonttype1, Brushes.Black, sj2, yy - 12)
                                    End If
                                    sj2 = sj2 + 14
                                End If
                                If aj = 6 Then
                                    If fbun1.Substring(l, 1) = "+" Or fbun1.Substring(l, 1) = "-" Then
                                        asj = sj2 + 5 - 14
                                    End If
                                End If
                            Next
                            ' The root overline runs from just past the √ (sj0) either to the
                            ' first + or - after it (asj) or to 5 px past the numerator's end
                            ' (sj3). For numerator "√3+1" starting at x = s, sj0 is s + 20, the
                            ' "+" sets asj to s + 36 and sj3 is s + 64, so the overline covers
                            ' only the "3".
                            If aj = 6 Then
                                sj3 = sj2 + 5
                                If sj3 > asj And asj > 0 Then '数式が大きければ小さいのから＋−√を打つ
                                    g.DrawLine(pen1b, sj0, yy - 11, asj, yy - 11)
                                Else '数式が大きければ大きい方に＋−√を打つ
                                    g.DrawLine(pen1b, sj0, yy - 11, sj3, yy - 11)
                                End If
                            End If
                            For l = 0 To fbun2.Length - 1
                                If fbun2.Substring(l, 1) >= "a" And fbun2.Substring(l, 1) <= "z" Then
                                    g.DrawString(fbun2.Substring(l, 1), fonttype3, Brushes.Black, xx + i + 5 + ri + jj + 15 * l, 23 + yy - 12 - 5 + 2)
                                ElseIf fbun2.Substring(l, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + i + 5 + ri + jj + 15 * l, 23 + yy - 12 + 2)
                                ElseIf fbun2.Substring(l, 1) = "ß" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + i + 5 + ri + jj + 15 * l, 23 + yy - 8)
                                    waru = True
                                    g.DrawLine(pen1b, xx + i + 15 + ri + jj + 15 * (l + 1), 25 + yy - 9, xx + i + 15 + ri + jj + 15 * (l + 1) + 10, 25 + yy - 9)
                                ElseIf fbun2.Substring(l, 1) = "á" Then
                                    g.DrawString("√", fonttype1, Brushes.Black, xx + i + 5 + ri + jj + 15 * l, 23 + yy - 8)
                                    waru = True
                                    g.DrawLine(pen1b, xx + i + 15 + ri + jj + 15 * (l + 1), 25 + yy - 9, xx + i + 15 + ri + jj + 15 * (l + 1) + 25, 25 + yy - 9)

                                Else
                                    If waru = False Then
                                        g.DrawString(fbun2.Substring(l, 1), fonttype1, Brushes.Black, xx + i + 5 + ri + jj + 15 * l, 23 + yy - 12)
                                    Else
                                        g.DrawString(fbun2.Substring(l, 1), fonttype1, Brushes.Black, xx + i + 5 + ri + jj + 15 * l, 23 + yy - 8)
                                    End If
                                End If
                            Next
                            ' Bar length follows the numerator at 14 px per character plus 5, and
                            ' aj adds 6 px when a √ is present. Numerator "√3+1" gives 4*14+5 =
                            ' 61, a bar from 5 to 74 px past the pen and an advance of 61 + 7 + 5
                            ' + 6 - 5 = 74.
                            kbun1WaveLeng = fbun1.ToString.Length * 14 + 5
                            g.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + kbun1WaveLeng + 7 + aj, 25 + yy - 12)
                            i += kbun1WaveLeng + 7 + 5 + aj - 5

                            k += fbun1.ToString.Length + 1
                        End If
                    End If
                End If


            Else

                ' Any other character is drawn in fonttype1 and sized by its Shift_JIS byte count.
                ' One byte advances 14 px and one unit; two bytes advance 28 px and two units,
                ' except "°", which falls in the two-byte branch but advances only 12 px while
                ' still counting two units.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + i, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then '全角半角 確認 
                    i += 14
                    k += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        i += 12
                    Else
                        i += 28
                    End If
                    k += 2
                End If
            End If
            ' The wrap test runs after every character. If the next character is a Japanese or
            ' Latin period or comma, it is drawn at the end of this line and removed here, with a
            ' space appended to keep the pass count fed, so punctuation right after a wrap point
            ' stays on the finished line.
            If k >= su * 2 Or i > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + i, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                qq = i
                k = 0
                yy = yy + j
                i = 0
            End If
            ' Consumes the character handled in this pass.
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Uses the same markup as gyou2, but draws onto g3 (img3, 300x600). There is no Þ/Ý
    ''' switching, and denominators treat only a–z specially.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)  ''複文字当
        ' Uses the same counters as gyou2: i, k, su and the 40 px line step behave the same, but
        ' all output goes to g3.
        Dim fbun1, fbun2, fbun2blank1, fbun2blank2 As String
        Dim i, j, k, kok, kbun1WaveLeng, l, ri, sj2, aj, sj0, sj3, asj, jj, ss, ssn, qq As Integer
        Dim img4 As Bitmap = New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        j = 40
        yy = 12 + yy
        i = 0
        k = 0
        Dim vvl As Integer = st.Length
        For sk = 1 To vvl
            ' Letters a to z use the same widths as in gyou2: 22 px for m and w and 15 px
            ' otherwise.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + i, yy - 6 + 2)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i += 22
                Else
                    i += 15
                End If

                k += 1

            ElseIf Strings.Left(st, 1) = "$" Then
                ' Same "$...$" body extraction and padding as in gyou2, drawn in fnti at 32 px per
                ' character.
                st = st.Remove(0, 1) & "   "
                kok = st.IndexOf("$")
                fbun2blank1 = Strings.Left(st, kok)
                fbun2blank2 = ""
                For l = 1 To fbun2blank1.Length + 2
                    fbun2blank2 &= " "
                Next
                st = st.Remove(0, kok) & fbun2blank2
                g3.DrawString(fbun2blank1, fnti, Brushes.Black, xx + i + 3, yy)
                i += fbun2blank1.Length * 32 'fnti
                k += fbun2blank1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i += 12
                k += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i += 12
                k += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + i + 3, yy)
                i += 12
                k += 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + i + 3, yy)
                i += 12
                k += 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' The stretched brackets work as in gyou2, with the 50x200 white-backed image
                ' placed on g3.
                g4.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + i + 5, yy - 12, 50, 200)
                i += 11
                k += 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + i + 3, yy - 12, 50, 200)
                i += 14 - 5 + 3
                k += 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + i + 5, yy - 12, 50, 200)
                i += 11
                k += 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(System.Drawing.Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + i + 3, yy - 12, 50, 200)
                i += 14 - 5 + 3
                k += 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                kok = st.IndexOf("&")
                fbun2blank1 = Strings.Left(st, kok)
                fbun2blank2 = ""
                For l = 1 To fbun2blank1.Length + 2
                    fbun2blank2 &= " "
                Next
                st = st.Remove(0, kok) & fbun2blank2
                g3.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)
                i += 19 'fnt
                k += 1
                Dim TT1 As String
                TT1 = fbun2blank1
                For l = 1 To fbun2blank1.Length
                    ' In the radical body here, letters use fntcc and other characters use fnt
                    ' directly, so the bold choice made in Form34_Load does not affect them.
                    If Strings.Left(TT1, 1) >= "a" And Strings.Left(TT1, sk) < "{" Then
                        g3.DrawString(Strings.Left(TT1, 1), fntcc, Brushes.Black, xx + i, yy - 6 + 3)
                        If Strings.Left(TT1, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            i += 18
                        Else
                            i += 18
                        End If
                        k += 1
                    ElseIf Strings.Left(TT1, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + i, yy)
                        i += 10
                        k += 1
                    ElseIf Strings.Left(TT1, 1) >= "'" And Strings.Left(TT1, 1) < ":" Then
                        g3.DrawString(Strings.Left(TT1, 1), fnt, Brushes.Black, xx + i, yy - 6 + 7)
                        i += 15
                        k += 1
                    Else
                        g3.DrawString(Strings.Left(TT1, 1), fnt, Brushes.Black, xx + i, yy - 6 + 7)
                        i += 23
                        k += 1
                    End If
                    TT1 = TT1.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + i - fbun2blank1.Length * 16 + 10, yy + 1, xx + i + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                kok = st.IndexOf("@")
                fbun2blank1 = Strings.Left(st, kok)
                fbun2blank2 = ""
                For l = 1 To fbun2blank1.Length + 2
                    fbun2blank2 &= " "
                Next
                st = st.Remove(0, kok) & fbun2blank2
                g3.DrawString(fbun2blank1, fonttype1, Brushes.Black, xx + i + 3, yy)
                i += fbun2blank1.Length * 16
                k += fbun2blank1.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                kok = st.IndexOf("¢")
                fbun2blank1 = Strings.Left(st, kok)
                fbun2blank2 = ""
                For l = 1 To fbun2blank1.Length + 2
                    fbun2blank2 &= " "
                Next
                st = st.Remove(0, kok) & fbun2blank2
                g3.DrawString(fbun2blank1, fonttype1, Brushes.Black, xx + i + 3, yy)
                If fbun2blank1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + i + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + i + 8, yy - 2, 36, 10, 185, 170)
                End If
                i += fbun2blank1.Length * 16
                k += fbun2blank1.Length


            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + i + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + i + 3, yy + 8)
                i += 17
                k += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + i + 3, yy)
                i += 12
                k += 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i += 12
                k += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + i + 3, yy - 12)
                i += 12
                k += 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' Fraction parsing, the "0" and "1" special cases, the centring offset ri and the
                ' bar lengths all match gyou2.
                st = st.Remove(0, 1) & "  "
                kok = st.IndexOf("/")
                fbun1 = Strings.Left(st, kok)
                st = st.Remove(0, kok + 1) & "                   　  "
                kok = st.IndexOf("#")
                fbun2 = Strings.Left(st, kok)
                st = st.Remove(0, kok) & "                    　 "
                i += 2
                If fbun1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + i, yy)
                    i += 15
                    k += 1
                Else
                    If fbun2 = "1" Then
                        g3.DrawString(fbun1, fonttype1, Brushes.Black, xx + i, yy)
                        i += fbun1.Length * 15
                        k += fbun1.ToString.Length
                    Else
                        If fbun1.ToString.Length < fbun2.ToString.Length Then
                            ri = (fbun2.ToString.Length - fbun1.ToString.Length) * 7
                            sj2 = xx + i + 5
                            aj = 0
                            sj0 = 0
                            sj3 = 0
                            jj = 0
                            asj = 0
                            For l = 0 To fbun1.Length - 1
                                If fbun1.Substring(l, 1) = "√" Then
                                    g3.DrawString("√", fonttype1, Brushes.Black, sj2 + ri, yy - 12)
                                    sj0 = sj2 + 15 + 5
                                    sj2 += 15 + 2
                                    aj = 6
                                    jj = 2
                                    ss = sj2
                                    ssn = fbun1.Length - fbun1.IndexOf("√")
                                ElseIf fbun1.Substring(l, 1) = "Æ" Then
                                    g3.DrawString("+", fonttype1, Brushes.Black, sj2 + ri, yy - 14)
                                    g3.DrawString("-", fonttype1, Brushes.Black, sj2 + ri, yy - 4)
                                    sj2 += 14
                                ElseIf fbun1.Substring(l, 1) = "^" Then
                                    g3.DrawString("2", fonttype2, Brushes.Black, sj2 + ri + 4, yy - 12)
                                    sj2 += 10
                                Else
                                    If fbun1.Substring(l, 1) >= "a" And fbun1.Substring(l, 1) <= "z" Then
                                        g3.DrawString(fbun1.Substring(l, 1), fonttype3, Brushes.Black, sj2 + ri, yy - 12 - 5 + 2)
                                    Else
                                        g3.DrawString(fbun1.Substring(l, 1), fonttype1, Brushes.Black, sj2 + ri, yy - 12)
                                    End If
                                    sj2 = sj2 + 14
                                End If
                                If aj = 6 Then
                                    If fbun1.Substring(l, 1) = "+" Or fbun1.Substring(l, 1) = "-" Then
                                        asj = sj2 + 5 - 14
                                    End If
                                End If
                            Next
                            ' Uses ss and ssn captured at the √ in the numerator loop above.
                            If fbun1.IndexOf("√") >= 0 Then
                                g3.DrawLine(pen1b, ss + ri, yy - 11, ss + ri + 15 * ssn - 7, yy - 11)
                            End If

                            For l = 0 To fbun2.Length - 1
                                If fbun2.Substring(l, 1) >= "a" And fbun2.Substring(l, 1) <= "z" Then
                                    g3.DrawString(fbun2.Substring(l, 1), fonttype3, Brushes.Black, xx + i + 5 + 15 * l, 23 + yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(fbun2.Substring(l, 1), fonttype1, Brushes.Black, xx + i + 5 + 15 * l, 23 + yy - 12)
                                End If
                            Next
                            kbun1WaveLeng = fbun2.ToString.Length * 13 + 5
                            g3.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + kbun1WaveLeng + 13, 25 + yy - 12)
                            i += kbun1WaveLeng + 7 + 5
                            k += fbun2.ToString.Length + 1
                        Else
                            ri = (fbun1.ToString.Length - fbun2.ToString.Length) * 7
                            sj2 = xx + i + 5
                            aj = 0
                            sj0 = 0
                            sj3 = 0
                            jj = 0
                            asj = 0
                            For l = 0 To fbun1.Length - 1
                                If fbun1.Substring(l, 1) = "√" Then
                                    g3.DrawString("√", fonttype1, Brushes.Black, sj2, yy - 12)
                                    sj0 = sj2 + 15 + 5
                                    sj2 += 15 + 2
                                    aj = 6
                                    jj = 2
                                ElseIf fbun1.Substring(l, 1) = "Æ" Then
                                    g3.DrawString("+", fonttype1, Brushes.Black, sj2, yy - 14)
                                    g3.DrawString("-", fonttype1, Brushes.Black, sj2, yy - 4)
                                    sj2 += 14
                                ElseIf fbun1.Substring(l, 1) = "^" Then
                                    g3.DrawString("2", fonttype2, Brushes.Black, sj2 + 4, yy - 12)
                                    sj2 += 10
                                Else
                                    If fbun1.Substring(l, 1) >= "a" And fbun1.Substring(l, 1) <= "z" Then
                                        g3.DrawString(fbun1.Substring(l, 1), fonttype3, Brushes.Black, sj2, yy - 12 - 5 + 2)
                                    Else
                                        g3.DrawString(fbun1.Substring(l, 1), fonttype1, Brushes.Black, sj2, yy - 12)
                                    End If
                                    sj2 = sj2 + 14
                                End If
                                If aj = 6 Then
                                    If fbun1.Substring(l, 1) = "+" Or fbun1.Substring(l, 1) = "-" Then
                                        asj = sj2 + 5 - 14
                                    End If
                                End If
                            Next
                            ' Same choice as in gyou2 between stopping the root overline at the
                            ' first sign after the √ and running it to the numerator's end.
                            If aj = 6 Then
                                sj3 = sj2 + 5
                                If sj3 > asj And asj > 0 Then '数式が大きければ小さいのから＋−√を打つ
                                    g3.DrawLine(pen1b, sj0, yy - 11, asj, yy - 11)
                                Else '数式が大きければ大きい方に＋−√を打つ
                                    g3.DrawLine(pen1b, sj0, yy - 11, sj3, yy - 11)
                                End If
                            End If

                            For l = 0 To fbun2.Length - 1
                                If fbun2.Substring(l, 1) >= "a" And fbun2.Substring(l, 1) <= "z" Then
                                    g3.DrawString(fbun2.Substring(l, 1), fonttype3, Brushes.Black, xx + i + 5 + ri + jj + 15 * l, 23 + yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(fbun2.Substring(l, 1), fonttype1, Brushes.Black, xx + i + 5 + ri + jj + 15 * l, 23 + yy - 12)
                                End If
                            Next
                            kbun1WaveLeng = fbun1.ToString.Length * 14 + 5
                            g3.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + kbun1WaveLeng + 7 + aj, 25 + yy - 12)
                            i += kbun1WaveLeng + 7 + 5 + aj - 5

                            k += fbun1.ToString.Length + 1
                        End If
                    End If
                End If
            Else

                ' Same byte-count width rule as in gyou2, including the 12 px advance for "°".
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + i, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    i += 14
                    k += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        i += 12
                    Else
                        i += 28
                    End If
                    k += 2
                End If
            End If
            ' Wraps and carries trailing punctuation as in gyou2, drawing on g3.
            If k >= su * 2 Or i > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + i, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                qq = i
                k = 0
                yy = yy + j
                i = 0
            End If
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()
    End Sub
    Private Sub Form34_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'ここから問題作成ソフト8/29（時間合わせ 問題多く作る）
        If Form31.RadioButton1.Checked = True Then
            ' When RadioButton1 on Form31 is checked, all four slots take the bold set; otherwise
            ' they take the regular set.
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

        Dim sf As Integer
        Dim a As String
        Dim b0, b1, c As String

        ' Copies indices 0 to 100 from Form31, so the drawing below reads only this form's arrays.
        For jj = 0 To 100
            mondai(jj) = Form31.mondai(jj)
            moniti(jj) = Form31.moniti(jj)
            monstkota(jj) = Form31.monstkota(jj)
            monkotas(jj) = Form31.monkotas(jj)
        Next
        ' Layout code 2 is treated as layout 1 here.
        If moniti(1) = 2 Then
            moniti(1) = 1
        End If

        ' Fills the whole sheet with white first, and everything else is drawn on top of it.
        g.FillRectangle(System.Drawing.Brushes.White, 0, 0, img.Width, img.Height)
        ' With RadioButton40 checked, the title is "小テスト" plus TextBox1 at x 190; otherwise it is
        ' TextBox2 at x 100.
        If Form31.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form31.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form31.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds a name field inside a 550x60 frame at the top right.
        If Form31.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' tt is the vertical offset of the answer half, and ts is the indent of the answer lines
        ' under each item.
        Dim tt As Integer = 1040
        Dim ts As Integer = 70
        If Form31.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form31.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + tt)
        Else
            g.DrawString(Form31.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + tt)
        End If
        If Form31.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + tt)
            g.DrawRectangle(pen1b, 740, 30 + tt, 550, 60)
        End If

        ' Layout 1, question half: the header mondai(0) wraps at su 20, then four items come from
        ' mondai(7) to mondai(10). Odd items go at x 0 and even ones at x 650. y is 190*p - 10 for
        ' odd p and 190*p - 200 for even p, so items 1 and 2 share y 180 and items 3 and 4 share y
        ' 560.
        If moniti(1) = 1 Then ' １行で穴埋めで作成 穴埋め（単語・数式）　空欄に入る単語・数式を前か後ろで空欄を作る　　ctrl+1
            Dim ppjj As Integer
            gyou2(0, 90, mondai(0), 20)
            For ppjj = 1 To 4
                If ppjj Mod 2 = 0 Then
                    ' StrConv with Wide turns the digit into its full-width form, so in gyou2 the
                    ' label "(１)" takes 14 + 28 + 14 px.
                    gyou2(650, 190 * ppjj - 200, "(" & StrConv(ppjj.ToString, VbStrConv.Wide) & ")  " & mondai(ppjj + 6), 30)
                Else
                    gyou2(0, 190 * ppjj + 190 - 200, "(" & StrConv(ppjj.ToString, VbStrConv.Wide) & ")  " & mondai(ppjj + 6), 30)
                End If
            Next
        End If
        ' Layout 1, answer half: the same items 1040 px lower with su 35. Each is followed by up
        ' to three answer lines, "=" & monstkota(p + 6), monstkota(p + 16) and monstkota(p + 26),
        ' placed 50, 100 and 150 px below the item and indented by ts = 70. Empty entries are
        ' skipped, but the others keep their fixed positions.
        If moniti(1) = 1 Then ' １行で穴埋めで作成 穴埋め（単語・数式）　空欄に入る単語・数式を前か後ろで空欄を作る　　ctrl+1
            Dim ppjj As Integer
            gyou2(0, 90 + tt, mondai(0), 20)
            For ppjj = 1 To 4
                If ppjj Mod 2 = 0 Then
                    gyou2(650, 190 * ppjj + tt - 200, "(" & StrConv(ppjj.ToString, VbStrConv.Wide) & ")  " & mondai(ppjj + 6), 35)
                    If Not monstkota(ppjj + 6) = "" Then
                        gyou2(ts + 650, 190 * ppjj + tt - 200 + 50, "=" & monstkota(ppjj + 6), 35)
                    End If
                    If Not monstkota(ppjj + 10 + 6) = "" Then
                        gyou2(ts + 650, 190 * ppjj + tt + 50 - 200 + 50, "=" & monstkota(ppjj + 10 + 6), 35)
                    End If
                    If Not monstkota(ppjj + 20 + 6) = "" Then
                        gyou2(ts + 650, 190 * ppjj + tt + 100 - 200 + 50, "=" & monstkota(ppjj + 20 + 6), 35)
                    End If
                Else
                    gyou2(0, 190 * ppjj + 190 + tt - 200, "(" & StrConv(ppjj.ToString, VbStrConv.Wide) & ")  " & mondai(ppjj + 6), 35)
                    If Not monstkota(ppjj + 6) = "" Then
                        gyou2(ts, 190 * ppjj + 190 + tt - 200 + 50, "=" & monstkota(ppjj + 6), 35)
                    End If
                    If Not monstkota(ppjj + 10 + 6) = "" Then
                        gyou2(ts, 190 * ppjj + 190 + tt + 50 - 200 + 50, "=" & monstkota(ppjj + 10 + 6), 35)
                    End If
                    If Not monstkota(ppjj + 20 + 6) = "" Then
                        gyou2(ts, 190 * ppjj + 190 + tt + 100 - 200 + 50, "=" & monstkota(ppjj + 20 + 6), 35)
                    End If
                End If
            Next
        End If
        ' Resets the offsets for the question half of layout 4.
        tt = 0
        ts = 0
        Dim S10 As Integer
        ' moniti(10) = 3 lengthens each layout-4 answer line by 30 px.
        If moniti(10) = 3 Then
            S10 = 30
        Else
            S10 = 0
        End If

        ' Layout 4: each item string must have the form a\b0\b1 with at least two backslashes,
        ' otherwise IndexOf returns -1 and Substring throws. For "x\y\z", a is "x", b0 is "y" and
        ' b1 is "z"; b1 keeps any further backslashes.
        If moniti(1) = 4 Then '２行で空欄にした問題分を入力 上段の単語・数式を下段の単語・数式の２つを書かせる 番号　何を解答群から選ばせる
            Dim ppjj As Integer
            gyou2(0, 90, mondai(0), 20)

            For ppjj = 1 To 4
                a = ""
                b0 = ""
                b1 = ""
                c = mondai(ppjj + 6)
                sf = c.IndexOf("\")
                a = c.Substring(0, sf)
                c = c.Substring(sf + 1)
                sf = c.IndexOf("\")
                b0 = c.Substring(0, sf)
                b1 = c.Substring(sf + 1)
                ' Within an item, the label sits at the row's top and a is drawn 140 px right of
                ' the label's x. b0 goes 100 px right and 30 px lower, b1 goes under a, and a line
                ' of 180 px plus S10 is drawn 72 px below the row top, starting at the b0 column.
                If ppjj Mod 2 = 0 Then
                    gyou2(650 + ts, 190 * ppjj + tt - 200, "(" & StrConv(ppjj.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(650 + ts + 100, 190 * ppjj + tt - 200 + 30 - 0, b0, 15)
                    gyou2(650 + ts + 100 + 40, 190 * ppjj + tt - 200, a, 15)
                    gyou2(650 + ts + 100 + 40, 190 * ppjj + tt - 200 + 30 - 0, b1, 15)
                    g.DrawLine(pen1b, 650 + ts + 100, 190 * ppjj + tt - 200 + 72, 650 + ts + 100 + 180 + S10, 190 * ppjj + tt - 200 + 72)
                Else
                    gyou2(0 + ts, 190 * ppjj + 190 + tt - 200, "(" & StrConv(ppjj.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(100 + ts, 190 * ppjj + 190 - 200 + tt + 30, b0, 15)
                    gyou2(100 + ts + 40, 190 * ppjj + 190 - 200 + tt, a, 15)
                    gyou2(100 + ts + 40, 190 * ppjj + 190 - 200 + tt + 30, b1, 15)
                    g.DrawLine(pen1b, 100 + ts, 190 * ppjj + tt + 190 - 200 + 72, 100 + ts + 180 + S10, 190 * ppjj + tt + 190 - 200 + 72)
                End If
            Next
        End If
        ' Answer half of layout 4: the same placement 1040 px lower, plus monkotas(p + 6) drawn 60
        ' px below the row top in the a column.
        tt = 1040
        ts = 0
        If moniti(1) = 4 Then '２行で空欄である
            Dim ppjj As Integer
            gyou2(0, 90 + tt, mondai(0), 20)

            For ppjj = 1 To 4
                a = ""
                b0 = ""
                b1 = ""
                c = mondai(ppjj + 6)
                sf = c.IndexOf("\")
                a = c.Substring(0, sf)
                c = c.Substring(sf + 1)
                sf = c.IndexOf("\")
                b0 = c.Substring(0, sf)
                b1 = c.Substring(sf + 1)
                If ppjj Mod 2 = 0 Then
                    gyou2(650 + ts, 190 * ppjj + tt - 200, "(" & StrConv(ppjj.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(650 + ts + 100, 190 * ppjj + tt - 200 + 30 - 0, b0, 15)
                    gyou2(650 + ts + 100 + 40, 190 * ppjj + tt - 200, a, 15)
                    gyou2(650 + ts + 100 + 40, 190 * ppjj + tt - 200 + 30 - 0, b1, 15)
                    g.DrawLine(pen1b, 650 + ts + 100, 190 * ppjj + tt - 200 + 72, 650 + ts + 100 + 180 + S10, 190 * ppjj + tt - 200 + 72)
                    gyou2(650 + ts + 100 + 40, 190 * ppjj + tt - 200 + 60, monkotas(ppjj + 6), 15)
                Else
                    gyou2(0 + ts, 190 * ppjj + 190 + tt - 200, "(" & StrConv(ppjj.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(100 + ts, 190 * ppjj + 190 - 200 + tt + 30, b0, 15)
                    gyou2(100 + ts + 40, 190 * ppjj + 190 - 200 + tt, a, 15)
                    gyou2(100 + ts + 40, 190 * ppjj + 190 - 200 + tt + 30, b1, 15)
                    g.DrawLine(pen1b, 100 + ts, 190 * ppjj + tt + 190 - 200 + 72, 100 + ts + 180 + S10, 190 * ppjj + tt + 190 - 200 + 72)
                    gyou2(100 + ts + 40, 190 * ppjj + tt + 190 - 200 + 60, monkotas(ppjj + 6), 15)

                End If
            Next
        End If

        ' pd_PrintPage and PictureBox1_Click both read the sheet from PictureBox1.Image.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks before copying; SetDataObject with True keeps the image on the clipboard after the
    ''' application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult
        result = MessageBox.Show("クリックボードにコピーしますか？", _
            "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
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
