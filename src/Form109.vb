Imports System.Drawing.Drawing2D
Public Class Form109
    Dim memoryImage As Bitmap

    ''' <summary>
    ''' Same 1310 x 1940 size as img. The methods in this class draw on img through g, not on this
    ''' bitmap.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The page that Load fills white and draws everything on, and that gyou2 and gkakko draw into
    ''' through g. Items use the upper part and the second copy starts at y = 1040. When finished,
    ''' img is assigned to PictureBox1.Image, which printing and the clipboard copy read.
    ''' </summary>
    Private img As New Bitmap(1310, 1940)
    Private g As Graphics = Graphics.FromImage(img)
    Private img2 As New Bitmap(600, 600)
    Private g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Target of kakko and gyou23, which draw through g3 rather than g.
    ''' </summary>
    Private img3 As New Bitmap(300, 600)
    Private g3 As Graphics = Graphics.FromImage(img3)
    Private pic As New Bitmap(600, 600)
    Private pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fixed fonts. Load copies one of two sets into fonttype1 to fonttype4. The layout methods
    ''' also use fnt, fnti, fntc, fntt and fntcc directly, so those keep the same face whichever set
    ''' is chosen.
    ''' </summary>
    Private fntcm As New Font("Times New Roman", 23)
    Private fnts As New Font("ＭＳ Ｐ明朝", 16)
    Private fnt As New Font("ＭＳ 明朝", 20)
    Private fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Private fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Private fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Private fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fntc As New Font("Times New Roman", 26)
    Private fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Private fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Private fntg As New Font("ＭＳ 明朝", 16)
    Private fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Private fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Private fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Private fntt As New Font("ＭＳ Ｐゴシック", 12)
    Private fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Private fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b draws every fraction bar, root overline and arc in the layout methods.
    ''' </summary>
    Private pen1b As New Pen(Color.Black, 1)
    Private pen2b As New Pen(Color.Black, 2)
    Private pen3b As New Pen(Color.Black, 3)
    Private pen4b As New Pen(Color.Black, 4)
    Private hpen As New Pen(Color.Black, 1)
    Private npen As New Pen(Color.Black, 1)
    Private pen1r As New Pen(Color.Red, 1)
    Private rnd As New Random()
    ''' <summary>
    ''' Slots 0 to 120, copied one for one from Form104 in Load. Slot 0 holds the heading line, and
    ''' an item i is drawn only when moniti(i) is 3.
    ''' </summary>
    Public moniti(120) As Integer
    Public monkotas(120), mondai(120), monstkota(120) As String
    ''' <summary>
    ''' Up to three follow-on lines per item. Load draws each non-empty one 50, 100 or 150 px below
    ''' the item on the lower copy.
    ''' </summary>
    Public monstkota0(120), monstkota1(120), monstkota2(120) As String
    Public monnum As Integer
    ''' <summary>
    ''' Left unset until Load runs. gyou2, gyou23 and GyouIti draw with these fonts, so calling them
    ''' earlier passes Nothing to DrawString.
    ''' </summary>
    Private fonttype1, fonttype2, fonttype3, fonttype4 As Font

    ''' <summary>
    ''' Counts bytes in the Shift_JIS encoding, where a half-width character such as "A" takes 1
    ''' byte and a full-width character such as "あ" takes 2. The layout methods compare this with
    ''' the character count to choose a 14 px or 28 px advance.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is larger than its
    ''' length. For example, sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab".
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is longer. For
    ''' example, sLeft("abcde", 2) gives "ab".
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If
    End Function

    ''' <summary>
    ''' Wires pd_PrintPage to a new PrintDocument and shares that one document between the print
    ''' dialog and the page setup dialog. Settings chosen in either dialog therefore reach the same
    ''' print job.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pdoc As New System.Drawing.Printing.PrintDocument
        AddHandler pdoc.PrintPage, AddressOf pd_PrintPage

        Dim pDlg As New PrintDialog
        pDlg.Document = pdoc

        Dim psDlg As New PageSetupDialog
        psDlg.Document = pdoc
        ' PageSettings margins are in hundredths of an inch, so 150 presets a 1.5 inch margin on
        ' every side. It is set before the dialog opens so the dialog shows it as the starting
        ' value.
        psDlg.PageSettings.Margins.Top = 150
        psDlg.PageSettings.Margins.Bottom = 150
        psDlg.PageSettings.Margins.Right = 150
        psDlg.PageSettings.Margins.Left = 150

        ' The print dialog comes first, then page setup. Cancelling either one ends the handler
        ' without printing.
        If pDlg.ShowDialog = DialogResult.OK Then
            If psDlg.ShowDialog = DialogResult.OK Then
                pdoc.Print()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scales the whole page to fit the margin rectangle, width and height by the same factor.
    ''' It always prints a single page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' MarginBounds is the printable area inside the margins chosen in the page setup dialog.
        Dim rect As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' The smaller ratio keeps the whole page inside both dimensions. For example, with 550 x
        ' 800 bounds, 550 / 1310 = 0.42 and 800 / 1940 = 0.41, so scale is 0.41 and the page
        ' prints at about 540 x 800.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        ' The scaled rectangle keeps the top-left margin corner, so any unused width or height is
        ' left at the right or bottom.
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        e.Graphics.DrawImage(PictureBox1.Image, rect)

        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a "{" in fntc into a 30 x 60 bitmap with a white background, then stretches it onto g3
    ''' to 30 px wide and bai px tall. bai is therefore the bracket height in pixels. The local g
    ''' hides the field g, so nothing here touches the page bitmap.
    ''' </summary>
    Public Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)

        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The -10 and -13 offsets move the glyph's drawn area so that (xx, yy) sits near the
        ' bracket's top-left. The white background is copied too, covering that whole rectangle on
        ' g3.
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()

    End Sub
    ''' <summary>
    ''' Same as kakko, but the stretched "{" goes onto the page through the field g. The local
    ''' Graphics is named g1 so that it does not hide g.
    ''' </summary>
    Public Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img As New Bitmap(30, 60)
        Dim g1 As Graphics = Graphics.FromImage(img)

        g1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g1.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g1.Dispose()
        img.Dispose()

    End Sub
    ''' <summary>
    ''' Draws st onto the page starting at (xx, yy), reading it one character at a time. Plain
    ''' characters are drawn as they are. Marker characters select the other cases: paired $, &amp;,
    ''' @ and ¢ enclose runs, and #num/den# encloses a fraction. k is the x offset from xx in pixels
    ''' and m counts width units (1 per half-width character, 2 per full-width one). su sets the
    ''' line length, and GyouIti must keep the same arithmetic for Load's alignment to hold.
    ''' </summary>
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim img As New Bitmap(50, 100)
        Dim g2 As Graphics = Graphics.FromImage(img)
        ' Set by the "Þ" marker and cleared by "Ý", and also set by a root marker inside a
        ' denominator. While it is True, plain denominator characters are drawn 4 px lower. It
        ' stays set for the rest of the call unless a "Ý" follows.
        Dim hanbetu As Boolean = False
        Dim p, k, m, n, b, haba As Integer
        Dim memory1, memory2, memory3 As String
        Dim dan, kk, iti, mariL, wariZ, warimod, kugiri As Integer
        Dim su1 As String
        ' p is the line pitch: each wrap moves yy down 40 px.
        p = 40
        ' The 12 px shift gives room above the line for superscripts and numerators, which are
        ' drawn at yy - 12 and above.
        yy = 12 + yy
        k = 0
        m = 0
        ' The upper bound is fixed from st's starting length. Each pass draws the first character
        ' and removes it at the bottom of the loop. Markers that consume several characters add
        ' spaces to st so later passes still find characters, and those spaces draw as blank 14 px
        ' cells.
        For n = 1 To st.Length
            ' "Þ" and "Ý" only switch hanbetu. They draw nothing and leave k and m unchanged.
            If Strings.Left(st, 1) = "Þ" Then
                hanbetu = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    hanbetu = False
                Else
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, n) < "{" Then
                        ' Letters use the italic fonttype3 and are lifted 4 px. "m" and "w"
                        ' advance 22 px and other letters 15 px, each counting one width unit.
                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + k, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            k = k + 22
                        Else
                            k = k + 15
                        End If
                        m = m + 1
                    ElseIf Strings.Left(st, 1) = "$" Then
                        st = st.Remove(0, 1) & "   "
                        b = st.IndexOf("$")
                        memory1 = Strings.Left(st, b)
                        su1 = ""
                        For iti = 1 To memory1.Length + 2
                            su1 = su1 & " "
                        Next iti
                        ' Removing only up to the closing marker leaves it as the next first
                        ' character, so the removal at the bottom of this pass deletes it. The su1
                        ' spaces replace the characters taken out so the loop count still matches.
                        st = st.Remove(0, b) & su1
                        g.DrawString(memory1, fnti, Brushes.Black, xx + k + 3, yy)
                        k = k + memory1.Length * 32
                        m = m + memory1.Length
                    ElseIf Strings.Left(st, 1) = "Ò" Then
                        g.DrawString("2", fonttype2, Brushes.Black, xx + k + 3, yy - 12)
                        k = k + 12
                        m = m + 1
                    ElseIf Strings.Left(st, 1) = "Ó" Then
                        g.DrawString("3", fonttype2, Brushes.Black, xx + k + 3, yy - 12)
                        k = k + 12
                        m = m + 1
                    ElseIf Strings.Left(st, 1) = "~" Then
                        g.DrawString("3", fonttype2, Brushes.Black, xx + k + 3, yy)
                        k = k + 12
                        m = m + 1
                    ElseIf Strings.Left(st, 1) = "¡" Then
                        g.DrawString("4", fonttype2, Brushes.Black, xx + k + 3, yy)
                        k = k + 12
                        m = m + 1
                    ElseIf Strings.Left(st, 1) = "Í" Then
                        g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        g2.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                        ' The bitmap's white background is copied as well, so the 50 x 200 block
                        ' covers whatever g already holds there. Content drawn later to the right
                        ' lands on top of it.
                        g.DrawImage(img, xx + k + 5, yy - 12, 50, 200)
                        k = k + 11
                        m = m + 1
                    ElseIf Strings.Left(st, 1) = "Ì" Then
                        g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        g2.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                        g.DrawImage(img, xx + k + 3, yy - 12, 50, 200)
                        k = k + 14 - 5 + 3
                        m = m + 1
                    ElseIf Strings.Left(st, 1) = "Ú" Then
                        g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        g2.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                        g.DrawImage(img, xx + k + 5, yy - 12, 50, 200)
                        k = k + 11
                        m = m + 1
                    ElseIf Strings.Left(st, 1) = "Ù" Then
                        g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        g2.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                        g.DrawImage(img, xx + k + 3, yy - 12, 50, 200)
                        k = k + 14 - 5 + 3
                        m = m + 1
                    ElseIf Strings.Left(st, 1) = "&" Then
                        st = st.Remove(0, 1) & "   "
                        b = st.IndexOf("&")
                        memory1 = Strings.Left(st, b)
                        su1 = ""
                        For iti = 1 To memory1.Length + 2
                            su1 = su1 & " "
                        Next iti
                        st = st.Remove(0, b) & su1
                        g.DrawString("√", fnt, Brushes.Black, xx + k + 3, yy)
                        k = k + 19
                        m = m + 1
                        memory3 = memory1
                        ' Inner advances: characters the first test classes as letters take 18 px,
                        ' "^" draws a small "2" in 10 px, characters from "'" to "9" take 15 px,
                        ' and anything else takes 23 px.
                        For warimod = 1 To memory1.Length
                            If Strings.Left(memory3, 1) >= "a" And Strings.Left(memory3, n) < "{" Then
                                g.DrawString(Strings.Left(memory3, 1), fonttype3, Brushes.Black, xx + k, yy - 6 + 3)
                                If Strings.Left(memory3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                    k = k + 18
                                Else
                                    k = k + 18
                                End If
                                m = m + 1
                            ElseIf Strings.Left(memory3, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, xx + k, yy)
                                k = k + 10
                                m = m + 1
                            ElseIf Strings.Left(memory3, 1) >= "'" And Strings.Left(memory3, 1) < ":" Then
                                g.DrawString(Strings.Left(memory3, 1), fonttype1, Brushes.Black, xx + k, yy - 6 + 7)
                                k = k + 15
                                m = m + 1
                            Else
                                g.DrawString(Strings.Left(memory3, 1), fonttype1, Brushes.Black, xx + k, yy - 6 + 7)
                                k = k + 23
                                m = m + 1
                            End If
                            memory3 = memory3.Remove(0, 1)
                        Next warimod
                        ' The overline starts 16 px per enclosed character back from the end, plus
                        ' 10, and ends 5 px past it. For "&ab&" from k = 0, k ends at 19 + 18 + 18
                        ' = 55 and the line runs from 33 to 60.
                        g.DrawLine(pen1b, xx + k - memory1.Length * 16 + 10, yy + 1, xx + k + 5, yy + 1)
                    ElseIf Strings.Left(st, 1) = "@" Then
                        st = st.Remove(0, 1) & "   "
                        b = st.IndexOf("@")
                        memory1 = Strings.Left(st, b)
                        su1 = ""
                        For iti = 1 To memory1.Length + 2
                            su1 = su1 & " "
                        Next iti
                        st = st.Remove(0, b) & su1
                        g.DrawString(memory1, fonttype1, Brushes.Black, xx + k + 3, yy)
                        k = k + memory1.Length * 16
                        m = m + memory1.Length
                    ElseIf Strings.Left(st, 1) = "¢" Then
                        st = st.Remove(0, 1) & "   "
                        b = st.IndexOf("¢")
                        memory1 = Strings.Left(st, b)
                        su1 = ""
                        For iti = 1 To memory1.Length + 2
                            su1 = su1 & " "
                        Next iti
                        st = st.Remove(0, b) & su1
                        g.DrawString(memory1, fonttype1, Brushes.Black, xx + k + 3, yy)
                        If memory1.Length = 2 Then
                            ' In GDI+ angles run clockwise from the +x axis. A 170 degree sweep
                            ' from 185 degrees therefore traces the upper half of the ellipse, so
                            ' the arc sits above the text.
                            g.DrawArc(pen1b, xx + k + 8, yy - 2, 24, 10, 185, 170)
                        Else
                            g.DrawArc(pen1b, xx + k + 8, yy - 2, 36, 10, 185, 170)

                        End If
                        k = k + memory1.Length * 16
                        m = m + memory1.Length
                    ElseIf Strings.Left(st, 1) = "Æ" Then
                        g.DrawString("+", fonttype1, Brushes.Black, xx + k + 3, yy - 2)
                        g.DrawString("-", fonttype1, Brushes.Black, xx + k + 3, yy + 8)
                        k = k + 17
                        m = m + 1
                    ElseIf Strings.Left(st, 1) = "^" Then
                        g.DrawString("2", fonttype2, Brushes.Black, xx + k + 3, yy)
                        k = k + 12
                        m = m + 1
                    ElseIf Strings.Left(st, 1) = "Ò" Then
                        g.DrawString("2", fonttype2, Brushes.Black, xx + k + 3, yy - 12)
                        k = k + 12
                        m = m + 1
                    ElseIf Strings.Left(st, 1) = "Ó" Then
                        g.DrawString("3", fonttype2, Brushes.Black, xx + k + 3, yy - 12)
                        k = k + 12
                        m = m + 1
                    ElseIf Strings.Left(st, 1) = "#" Then
                        st = st.Remove(0, 1) & "  "
                        b = st.IndexOf("/")
                        memory1 = Strings.Left(st, b)
                        st = st.Remove(0, b + 1) & "                   　  "
                        b = st.IndexOf("#")
                        memory2 = Strings.Left(st, b)
                        st = st.Remove(0, b) & "                    　 "
                        ' The 2 px gap separates the fraction from the character before it.
                        k = k + 2
                        ' A numerator of exactly "0" is drawn as a plain 15 px "0" with no bar or
                        ' denominator.
                        If memory1 = "0" Then
                            g.DrawString("0", fonttype1, Brushes.Black, xx + k, yy)
                            k = k + 15
                            m = m + 1
                        ElseIf memory2 = "1" Then
                            g.DrawString(memory1, fonttype1, Brushes.Black, xx + k, yy)
                            k = k + memory1.Length * 15
                            m = m + memory1.ToString.Length
                        Else
                            ' The shorter part is shifted right by warimod, 7 px per character of
                            ' difference, to centre it over or under the longer part. This branch
                            ' handles a shorter numerator.
                            If memory1.ToString.Length < memory2.ToString.Length Then
                                ' For "#1/23#", warimod = (2 - 1) * 7 = 7, so the numerator's
                                ' cells start 7 px further right.
                                warimod = (memory2.ToString.Length - memory1.ToString.Length) * 7
                                mariL = xx + k + 5
                                iti = 0
                                dan = 0
                                kk = 0
                                wariZ = 0
                                kugiri = 0
                                ' ルートの始まりから今までの移動幅
                                Dim ruutodouiW, ruutodouiX As Integer
                                'ルート判定
                                For i = 0 To memory1.Length - 1
                                    ' The numerator's root overline starts at ruutodouiW. It
                                    ' covers ruutodouiX cells, the characters from the √ to the
                                    ' end, at 15 px each less 7, or ends at kugiri after a sign.
                                    If memory1.Substring(i, 1) = "√" Then
                                        ' A √ in the numerator takes 17 px and sets iti = 6, so
                                        ' the following characters are treated as under the root.
                                        ' It also sets wariZ, which only the other branch uses,
                                        ' and records where the overline starts and how many cells
                                        ' it spans.
                                        g.DrawString("√", fonttype1, Brushes.Black, mariL + warimod, yy - 12)
                                        kk = mariL + 15 + 5
                                        mariL = mariL + 15 + 2
                                        iti = 6
                                        wariZ = 2
                                        ruutodouiW = mariL
                                        ruutodouiX = memory1.Length - memory1.IndexOf("√")
                                    ElseIf memory1.Substring(i, 1) = "Æ" Then
                                        g.DrawString("+", fonttype1, Brushes.Black, mariL + warimod, yy - 14)
                                        g.DrawString("-", fonttype1, Brushes.Black, mariL + warimod, yy - 4)
                                        mariL = mariL + 14
                                    ElseIf memory1.Substring(i, 1) = "^" Then
                                        g.DrawString("2", fonttype2, Brushes.Black, mariL + warimod + 4, yy - 12)
                                        mariL = mariL + 10
                                    ElseIf memory1.Substring(i, 1) >= "a" And memory1.Substring(i, 1) <= "z" Then
                                        g.DrawString(memory1.Substring(i, 1), fonttype3, Brushes.Black, mariL + warimod, yy - 12 - 5 + 2)
                                        mariL = mariL + 14
                                    Else
                                        g.DrawString(memory1.Substring(i, 1), fonttype1, Brushes.Black, mariL + warimod, yy - 12)
                                        mariL = mariL + 14
                                    End If
                                    If iti = 6 Then
                                        ' After the root, a "+" or "-" ends the radicand. kugiri
                                        ' is set to 5 px past the start of that sign's cell, and
                                        ' the overline stops there. A later sign moves kugiri
                                        ' again.
                                        If memory1.Substring(i, 1) = "+" Or memory1.Substring(i, 1) = "-" Then
                                            kugiri = mariL + 5 - 14
                                        End If
                                    End If
                                Next i

                                If memory1.IndexOf("√") >= 0 Then
                                    g.DrawLine(pen1b, ruutodouiW + warimod, yy - 11, If(kugiri > 0, kugiri + warimod, ruutodouiW + warimod + 15 * ruutodouiX - 7), yy - 11)
                                End If
                                'ルート判定終
                                For i = 0 To memory2.Length - 1
                                    ' Denominator cells sit 23 px below the numerator row, 15 px
                                    ' apart, starting 5 px past the fraction's left edge. Letters
                                    ' use fonttype3 lifted 3 px and "^" draws a small "2".
                                    If memory2.Substring(i, 1) >= "a" And memory2.Substring(i, 1) <= "z" Then
                                        g.DrawString(memory2.Substring(i, 1), fonttype3, Brushes.Black, xx + k + 5 + 15 * i, 23 + yy - 12 - 5 + 2)
                                    ElseIf memory2.Substring(i, 1) = "^" Then
                                        g.DrawString("2", fonttype2, Brushes.Black, xx + k + 5 + 15 * i, 23 + yy - 12 + 2)
                                    ElseIf memory2.Substring(i, 1) = "ß" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + k + 5 + 15 * i, 23 + yy - 8)
                                        hanbetu = True
                                        g.DrawLine(pen1b, xx + k + 15 + 15 * (i + 1), 25 + yy - 9, xx + k + 15 + 15 * (i + 1) + 10, 25 + yy - 9)
                                    ElseIf memory2.Substring(i, 1) = "á" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + k + 5 + 15 * i, 23 + yy - 8)
                                        hanbetu = True
                                        g.DrawLine(pen1b, xx + k + 15 + 15 * (i + 1), 25 + yy - 9, xx + k + 15 + 15 * (i + 1) + 25, 25 + yy - 9)
                                    Else
                                        If hanbetu = False Then
                                            g.DrawString(memory2.Substring(i, 1), fonttype1, Brushes.Black, xx + k + 5 + 15 * i, 23 + yy - 12)
                                        Else
                                            g.DrawString(memory2.Substring(i, 1), fonttype1, Brushes.Black, xx + k + 5 + 15 * i, 23 + yy - 8)

                                        End If
                                    End If
                                Next i
                                ' The bar length is 13 px per denominator character plus 5. For
                                ' "#1/23#", dan = 31, so the bar runs from xx + k + 5 to xx + k +
                                ' 44 at yy + 13.
                                dan = memory2.ToString.Length * 13 + 5
                                g.DrawLine(pen1b, xx + k + 5, 25 + yy - 12, xx + k + dan + 13, 25 + yy - 12)
                                ' For "#1/23#", k grows by 31 + 12 = 43 after the earlier 2 px
                                ' gap. The fraction counts as one more width unit than its
                                ' denominator length.
                                k = k + dan + 7 + 5
                                m = m + memory2.ToString.Length + 1
                            Else
                                ' This branch covers a numerator at least as long as the
                                ' denominator. The numerator starts at the left edge with no
                                ' shift, and the denominator is shifted right by warimod plus
                                ' wariZ. wariZ adds 2 px when the numerator holds a root.
                                warimod = (memory1.ToString.Length - memory2.ToString.Length) * 7
                                mariL = xx + k + 5
                                iti = 0
                                dan = 0
                                kk = 0
                                wariZ = 0
                                kugiri = 0

                                For i = 0 To memory1.Length - 1
                                    If memory1.Substring(i, 1) = "√" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, mariL, yy - 12)
                                        kk = mariL + 15 + 5
                                        mariL = mariL + 15 + 2
                                        iti = 6
                                        wariZ = 2
                                    ElseIf memory1.Substring(i, 1) = "Æ" Then
                                        g.DrawString("+", fonttype1, Brushes.Black, mariL, yy - 14)
                                        g.DrawString("-", fonttype1, Brushes.Black, mariL, yy - 4)
                                        mariL = mariL + 14
                                    ElseIf memory1.Substring(i, 1) = "^" Then
                                        g.DrawString("2", fonttype2, Brushes.Black, mariL + 4, yy - 12)
                                        mariL = mariL + 10
                                    ElseIf memory1.Substring(i, 1) >= "a" And memory1.Substring(i, 1) <= "z" Then
                                        g.DrawString(memory1.Substring(i, 1), fonttype3, Brushes.Black, mariL, yy - 12 - 5)
                                        mariL = mariL + 14
                                    Else
                                        g.DrawString(memory1.Substring(i, 1), fonttype1, Brushes.Black, mariL, yy - 12)
                                        mariL = mariL + 14
                                    End If
                                    If iti = 6 Then
                                        If memory1.Substring(i, 1) = "+" Or memory1.Substring(i, 1) = "-" Then
                                            kugiri = mariL + 5 - 14
                                        End If
                                    End If
                                Next i
                                ' When a root was drawn, the overline runs from kk, just past the
                                ' √, to 5 px past the numerator's end. It stops at kugiri instead
                                ' when a sign after the root set kugiri left of that end.
                                If iti = 6 Then
                                    dan = mariL + 5
                                    If dan > kugiri And kugiri > 0 Then
                                        g.DrawLine(pen1b, kk, yy - 11, kugiri, yy - 11)
                                    Else
                                        g.DrawLine(pen1b, kk, yy - 11, dan, yy - 11)
                                    End If
                                End If

                                For i = 0 To memory2.Length - 1
                                    If memory2.Substring(i, 1) >= "a" And memory2.Substring(i, 1) <= "z" Then
                                        ' For "#12/3#", warimod = (2 - 1) * 7 = 7, so the single
                                        ' denominator cell starts at xx + k + 12.
                                        g.DrawString(memory2.Substring(i, 1), fonttype3, Brushes.Black, xx + k + 5 + warimod + wariZ + 15 * i, 23 + yy - 12 - 5 + 2)
                                    ElseIf memory2.Substring(i, 1) = "^" Then
                                        g.DrawString("2", fonttype2, Brushes.Black, xx + k + 5 + warimod + wariZ + 15 * i, 23 + yy - 12 + 2)
                                    ElseIf memory2.Substring(i, 1) = "ß" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + k + 5 + warimod + wariZ + 15 * i, 23 + yy - 8)
                                        hanbetu = True
                                        g.DrawLine(pen1b, xx + k + 15 + warimod + wariZ + 15 * (i + 1), 25 + yy - 9, xx + k + 15 + warimod + wariZ + 15 * (i + 1) + 10, 25 + yy - 9)
                                    ElseIf memory2.Substring(i, 1) = "á" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + k + 5 + warimod + wariZ + 15 * i, 23 + yy - 8)
                                        hanbetu = True
                                        g.DrawLine(pen1b, xx + k + 15 + warimod + wariZ + 15 * (i + 1), 25 + yy - 9, xx + k + 15 + warimod + wariZ + 15 * (i + 1) + 25, 25 + yy - 9)
                                    Else
                                        If hanbetu = False Then
                                            g.DrawString(memory2.Substring(i, 1), fonttype1, Brushes.Black, xx + k + 5 + warimod + wariZ + 15 * i, 23 + yy - 12)
                                        Else

                                            g.DrawString(memory2.Substring(i, 1), fonttype1, Brushes.Black, xx + k + 5 + warimod + wariZ + 15 * i, 23 + yy - 8)
                                        End If
                                    End If
                                Next i
                                ' Here the bar length comes from the numerator at 14 px per
                                ' character plus 5. iti adds 6 px when a root is present. For
                                ' "#12/3#", dan = 33 and the bar ends at xx + k + 40.
                                dan = memory1.ToString.Length * 14 + 5
                                g.DrawLine(pen1b, xx + k + 5, 25 + yy - 12, xx + k + dan + 7 + iti, 25 + yy - 12)
                                ' For "#12/3#" with no root, k grows by 33 + 7 + 5 + 0 - 5 = 40.
                                k = k + dan + 7 + 5 + iti - 5
                                m = m + memory1.ToString.Length + 1
                            End If
                        End If
                    Else
                        ' Any other character is drawn in fonttype1 at the baseline.
                        g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + k, yy)
                        ' Equal character and Shift_JIS byte counts mean a half-width character:
                        ' 14 px and one width unit. Otherwise it is full-width: 28 px and two
                        ' units, except "°", which advances only 12 px but still counts two units.
                        If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                            k = k + 14
                            m = m + 1
                        Else
                            If Strings.Left(st, 1) = "°" Then
                                k = k + 12
                            Else
                                k = k + 28
                            End If
                            m = m + 2
                        End If

                    End If
                End If
            End If
            ' Wraps once the width units reach twice su or k passes 27 px per su. With su = 30,
            ' that is 60 units or more than 810 px. With su = 20, it is 40 units or more than 540
            ' px.
            If m >= su * 2 Or k > 27 * su Then
                ' Mid(st, 2, 1) is the next character, because the current one is not yet removed.
                ' A following comma or full stop is drawn at the end of this line. The current
                ' character is then removed and a space appended, so the removal below takes the
                ' punctuation and it never starts the next line.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + k, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                ' Starting a new line resets both counters and moves down one 40 px pitch. The new
                ' line begins again at xx.
                haba = k
                m = 0
                yy = yy + p
                k = 0
            End If

            ' Removes the character drawn in this pass, or a marker's closing character, so the
            ' next pass reads the following one.
            st = st.Remove(0, 1)
        Next n
        ' Only the local bracket bitmap and its Graphics are released here. The page bitmap stays
        ' open for later calls.
        g2.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Same layout rules as gyou2, but drawing goes onto g3, the 300 x 600 scratch image.
    ''' There are no Þ or Ý markers and no roots in denominators.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim img As New Bitmap(50, 100)
        Dim g2 As Graphics = Graphics.FromImage(img)
        Dim p, k, m, n, b, haba As Integer
        Dim memory1, memory2, memory3 As String
        Dim dan, kk, iti, mariL, wariZ, warimod, kugiri As Integer
        Dim su1 As String
        p = 40
        yy = 12 + yy
        k = 0
        m = 0
        For n = 1 To st.Length
            ' The letter test here checks "a" to "z" directly on the first character. Letters keep
            ' the same fonttype3, 4 px lift and 22 or 15 px advances as gyou2.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + k, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    k = k + 22
                Else
                    k = k + 15
                End If
                m = m + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                b = st.IndexOf("$")
                memory1 = Strings.Left(st, b)
                su1 = ""
                For iti = 1 To memory1.Length + 2
                    su1 = su1 & " "
                Next iti
                st = st.Remove(0, b) & su1
                g3.DrawString(memory1, fnti, Brushes.Black, xx + k + 3, yy)
                k = k + memory1.Length * 32
                m = m + memory1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                m = m + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                m = m + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + k + 3, yy)
                k = k + 12
                m = m + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + k + 3, yy)
                k = k + 12
                m = m + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img, xx + k + 5, yy - 12, 50, 200)
                k = k + 11
                m = m + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img, xx + k + 3, yy - 12, 50, 200)
                k = k + 14 - 5 + 3
                m = m + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img, xx + k + 5, yy - 12, 50, 200)
                k = k + 11
                m = m + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img, xx + k + 3, yy - 12, 50, 200)
                k = k + 14 - 5 + 3
                m = m + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                b = st.IndexOf("&")
                memory1 = Strings.Left(st, b)
                su1 = ""
                For iti = 1 To memory1.Length + 2
                    su1 = su1 & " "
                Next iti
                st = st.Remove(0, b) & su1
                g3.DrawString("√", fnt, Brushes.Black, xx + k + 3, yy)
                k = k + 19
                m = m + 1
                memory3 = memory1
                For warimod = 1 To memory1.Length
                    If Strings.Left(memory3, 1) >= "a" And Strings.Left(memory3, n) < "{" Then
                        ' Inside a root, gyou23 uses the fixed fntcc for letters and fnt for other
                        ' characters. The choice made in Load does not change these, unlike gyou2,
                        ' which uses fonttype3 and fonttype1.
                        g3.DrawString(Strings.Left(memory3, 1), fntcc, Brushes.Black, xx + k, yy - 6 + 3)
                        If Strings.Left(memory3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            k = k + 18
                        Else
                            k = k + 18
                        End If
                        m = m + 1
                    ElseIf Strings.Left(memory3, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + k, yy)
                        k = k + 10
                        m = m + 1
                    ElseIf Strings.Left(memory3, 1) >= "'" And Strings.Left(memory3, 1) < ":" Then
                        g3.DrawString(Strings.Left(memory3, 1), fnt, Brushes.Black, xx + k, yy - 6 + 7)
                        k = k + 15
                        m = m + 1
                    Else
                        g3.DrawString(Strings.Left(memory3, 1), fnt, Brushes.Black, xx + k, yy - 6 + 7)
                        k = k + 23
                        m = m + 1
                    End If
                    memory3 = memory3.Remove(0, 1)
                Next warimod
                g3.DrawLine(pen1b, xx + k - memory1.Length * 16 + 10, yy + 1, xx + k + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                b = st.IndexOf("@")
                memory1 = Strings.Left(st, b)
                su1 = ""
                For iti = 1 To memory1.Length + 2
                    su1 = su1 & " "
                Next iti
                st = st.Remove(0, b) & su1
                g3.DrawString(memory1, fonttype1, Brushes.Black, xx + k + 3, yy)
                k = k + memory1.Length * 16
                m = m + memory1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                b = st.IndexOf("¢")
                memory1 = Strings.Left(st, b)
                su1 = ""
                For iti = 1 To memory1.Length + 2
                    su1 = su1 & " "
                Next iti
                st = st.Remove(0, b) & su1
                g3.DrawString(memory1, fonttype1, Brushes.Black, xx + k + 3, yy)
                If memory1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + k + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + k + 8, yy - 2, 36, 10, 185, 170)
                End If
                k = k + memory1.Length * 16
                m = m + memory1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + k + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + k + 3, yy + 8)
                k = k + 17
                m = m + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + k + 3, yy)
                k = k + 12
                m = m + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                m = m + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                m = m + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "
                b = st.IndexOf("/")
                memory1 = Strings.Left(st, b)
                st = st.Remove(0, b + 1) & "                   　  "
                b = st.IndexOf("#")
                memory2 = Strings.Left(st, b)
                st = st.Remove(0, b) & "                    　 "
                k = k + 2
                If memory1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + k, yy)
                    k = k + 15
                    m = m + 1
                ElseIf memory2 = "1" Then
                    g3.DrawString(memory1, fonttype1, Brushes.Black, xx + k, yy)
                    k = k + memory1.Length * 15
                    m = m + memory1.ToString.Length
                Else
                    If memory1.ToString.Length < memory2.ToString.Length Then
                        warimod = (memory2.ToString.Length - memory1.ToString.Length) * 7
                        mariL = xx + k + 5
                        iti = 0
                        dan = 0
                        kk = 0
                        wariZ = 0
                        kugiri = 0
                        For i = 0 To memory1.Length - 1
                            If memory1.Substring(i, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, mariL + warimod, yy - 12)
                                kk = mariL + 15 + 5
                                mariL = mariL + 15 + 2
                                iti = 6
                                wariZ = 2
                            ElseIf memory1.Substring(i, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, mariL + warimod, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, mariL + warimod, yy - 4)
                                mariL = mariL + 14
                            ElseIf memory1.Substring(i, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, mariL + warimod + 4, yy - 12)
                                mariL = mariL + 10
                            ElseIf memory1.Substring(i, 1) >= "a" And memory1.Substring(i, 1) <= "z" Then
                                g3.DrawString(memory1.Substring(i, 1), fonttype3, Brushes.Black, mariL + warimod, yy - 12 - 5 + 2)
                                mariL = mariL + 14
                            Else
                                g3.DrawString(memory1.Substring(i, 1), fonttype1, Brushes.Black, mariL + warimod, yy - 12)
                                mariL = mariL + 14
                            End If
                            If iti = 6 Then
                                If memory1.Substring(i, 1) = "+" Or memory1.Substring(i, 1) = "-" Then
                                    kugiri = mariL + 5 - 14
                                End If
                            End If
                        Next i
                        ' The overline is shifted by warimod at both ends, matching the shifted
                        ' numerator. It ends at kugiri when a sign followed the root, otherwise 5
                        ' px past the numerator.
                        If iti = 6 Then g3.DrawLine(pen1b, kk + warimod, yy - 11, If(kugiri > 0, kugiri, mariL + 5) + warimod, yy - 11)
                        For i = 0 To memory2.Length - 1
                            If memory2.Substring(i, 1) >= "a" And memory2.Substring(i, 1) <= "z" Then
                                g3.DrawString(memory2.Substring(i, 1), fonttype3, Brushes.Black, xx + k + 5 + 15 * i, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(memory2.Substring(i, 1), fonttype1, Brushes.Black, xx + k + 5 + 15 * i, 23 + yy - 12)
                            End If
                        Next i
                        dan = memory2.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + k + 5, 25 + yy - 12, xx + k + dan + 13, 25 + yy - 12)
                        k = k + dan + 7 + 5
                        m = m + memory2.ToString.Length + 1
                    Else
                        warimod = (memory1.ToString.Length - memory2.ToString.Length) * 7
                        mariL = xx + k + 5
                        iti = 0
                        dan = 0
                        kk = 0
                        wariZ = 0
                        kugiri = 0
                        For i = 0 To memory1.Length - 1
                            If memory1.Substring(i, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, mariL, yy - 12)
                                kk = mariL + 15 + 5
                                mariL = mariL + 15 + 2
                                iti = 6
                                wariZ = 2
                            ElseIf memory1.Substring(i, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, mariL, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, mariL, yy - 4)
                                mariL = mariL + 14
                            ElseIf memory1.Substring(i, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, mariL + 4, yy - 12)
                                mariL = mariL + 10
                            ElseIf memory1.Substring(i, 1) >= "a" And memory1.Substring(i, 1) <= "z" Then
                                g3.DrawString(memory1.Substring(i, 1), fonttype3, Brushes.Black, mariL, yy - 12 - 5 + 2)
                                mariL = mariL + 14
                            Else
                                g3.DrawString(memory1.Substring(i, 1), fonttype1, Brushes.Black, mariL, yy - 12)
                                mariL = mariL + 14
                            End If
                            If iti = 6 Then
                                If memory1.Substring(i, 1) = "+" Or memory1.Substring(i, 1) = "-" Then
                                    kugiri = mariL + 5 - 14
                                End If
                            End If
                        Next i
                        If iti = 6 Then
                            dan = mariL + 5
                            If dan > kugiri And kugiri > 0 Then
                                g3.DrawLine(pen1b, kk, yy - 11, kugiri, yy - 11)
                            Else
                                g3.DrawLine(pen1b, kk, yy - 11, dan, yy - 11)
                            End If
                        End If
                        For i = 0 To memory2.Length - 1
                            If memory2.Substring(i, 1) >= "a" And memory2.Substring(i, 1) <= "z" Then
                                g3.DrawString(memory2.Substring(i, 1), fonttype3, Brushes.Black, xx + k + 5 + warimod + wariZ + 15 * i, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(memory2.Substring(i, 1), fonttype1, Brushes.Black, xx + k + 5 + warimod + wariZ + 15 * i, 23 + yy - 12)
                            End If
                        Next i
                        dan = memory1.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + k + 5, 25 + yy - 12, xx + k + dan + 7 + iti, 25 + yy - 12)
                        k = k + dan + 7 + 5 + iti - 5
                        m = m + memory1.ToString.Length + 1
                    End If
                End If

            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + k, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    k = k + 14
                    m = m + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        k = k + 12
                    Else
                        k = k + 28
                    End If
                    m = m + 2
                End If

            End If
            ' Same wrap rule as gyou2: twice su in width units or 27 px per su, with trailing
            ' punctuation kept on the line.
            If m >= su * 2 Or k > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + k, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                haba = k
                m = 0
                yy = yy + p
                k = 0
            End If

            st = st.Remove(0, 1)
        Next n
        g2.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Walks st with the same cases and advances as gyou2 but draws nothing on the page, so k
    ''' follows exactly the x positions gyou2 would use. It returns kai, the k value just before the
    ''' last "=" met, or 0 when st has no "=". xx and yy do not affect the result.
    ''' </summary>
    Public Function GyouIti(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) As Integer
        Dim img As New Bitmap(50, 100)
        Dim g2 As Graphics = Graphics.FromImage(img)
        Dim hanbetu As Boolean = False
        Dim p, k, m, n, b, haba As Integer
        Dim memory1, memory2, memory3 As String
        Dim dan, kk, iti, mariL, wariZ, warimod, kai, kugiri As Integer
        Dim su1 As String
        p = 40
        yy = 12 + yy
        k = 0
        m = 0

        For n = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                hanbetu = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    hanbetu = False
                Else
                    ' Each case here must advance k and m exactly as the matching case in gyou2.
                    ' Otherwise the returned offset and the drawn position of the "=" drift apart
                    ' and Load's alignment breaks.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, n) < "{" Then
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            k = k + 22
                        Else
                            k = k + 15
                        End If
                        m = m + 1
                    Else
                        If Strings.Left(st, 1) = "=" Then
                            ' Records the offset just before the "=", then advances 14 for the
                            ' "=" itself as gyou2 does.
                            kai = k
                            k = k + 14
                            m = m + 1
                        ElseIf Strings.Left(st, 1) = "$" Then
                            st = st.Remove(0, 1) & "   "
                            b = st.IndexOf("$")
                            memory1 = Strings.Left(st, b)
                            su1 = ""
                            For iti = 1 To memory1.Length + 2
                                su1 = su1 & " "
                            Next iti
                            st = st.Remove(0, b) & su1
                            k = k + memory1.Length * 32
                            m = m + memory1.Length
                        ElseIf Strings.Left(st, 1) = "Ò" Then
                            k = k + 12
                            m = m + 1
                        ElseIf Strings.Left(st, 1) = "Ó" Then
                            k = k + 12
                            m = m + 1
                        ElseIf Strings.Left(st, 1) = "~" Then
                            k = k + 12
                            m = m + 1
                        ElseIf Strings.Left(st, 1) = "¡" Then
                            k = k + 12
                            m = m + 1
                        ElseIf Strings.Left(st, 1) = "Í" Then
                            g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            g2.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                            k = k + 11
                            m = m + 1
                        ElseIf Strings.Left(st, 1) = "Ì" Then
                            g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            g2.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                            k = k + 14 - 5 + 3
                            m = m + 1
                        ElseIf Strings.Left(st, 1) = "Ú" Then
                            g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            g2.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                            k = k + 11
                            m = m + 1
                        ElseIf Strings.Left(st, 1) = "Ù" Then
                            g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            g2.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                            k = k + 14 - 5 + 3
                            m = m + 1
                        ElseIf Strings.Left(st, 1) = "&" Then
                            st = st.Remove(0, 1) & "   "
                            b = st.IndexOf("&")
                            memory1 = Strings.Left(st, b)
                            su1 = ""
                            For iti = 1 To memory1.Length + 2
                                su1 = su1 & " "
                            Next iti
                            st = st.Remove(0, b) & su1
                            k = k + 19
                            m = m + 1
                            memory3 = memory1
                            For warimod = 1 To memory1.Length
                                If Strings.Left(memory3, 1) >= "a" And Strings.Left(memory3, n) < "{" Then
                                    If Strings.Left(memory3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                        k = k + 18
                                    Else
                                        k = k + 18
                                    End If
                                    m = m + 1
                                ElseIf Strings.Left(memory3, 1) = "^" Then
                                    k = k + 10
                                    m = m + 1
                                ElseIf Strings.Left(memory3, 1) >= "'" And Strings.Left(memory3, 1) < ":" Then
                                    k = k + 15
                                    m = m + 1
                                Else
                                    k = k + 23
                                    m = m + 1
                                End If
                                memory3 = memory3.Remove(0, 1)
                            Next warimod
                        ElseIf Strings.Left(st, 1) = "@" Then
                            st = st.Remove(0, 1) & "   "
                            b = st.IndexOf("@")
                            memory1 = Strings.Left(st, b)
                            su1 = ""
                            For iti = 1 To memory1.Length + 2
                                su1 = su1 & " "
                            Next iti
                            st = st.Remove(0, b) & su1
                            k = k + memory1.Length * 16
                            m = m + memory1.Length
                        ElseIf Strings.Left(st, 1) = "¢" Then
                            st = st.Remove(0, 1) & "   "
                            b = st.IndexOf("¢")
                            memory1 = Strings.Left(st, b)
                            su1 = ""
                            For iti = 1 To memory1.Length + 2
                                su1 = su1 & " "
                            Next iti
                            st = st.Remove(0, b) & su1
                            If memory1.Length = 2 Then

                            Else


                            End If
                            k = k + memory1.Length * 16
                            m = m + memory1.Length
                        ElseIf Strings.Left(st, 1) = "Æ" Then
                            k = k + 17
                            m = m + 1
                        ElseIf Strings.Left(st, 1) = "^" Then
                            k = k + 12
                            m = m + 1
                        ElseIf Strings.Left(st, 1) = "Ò" Then
                            k = k + 12
                            m = m + 1
                        ElseIf Strings.Left(st, 1) = "Ó" Then
                            k = k + 12
                            m = m + 1
                        ElseIf Strings.Left(st, 1) = "#" Then
                            st = st.Remove(0, 1) & "  "
                            b = st.IndexOf("/")
                            memory1 = Strings.Left(st, b)
                            st = st.Remove(0, b + 1) & "                   　  "
                            b = st.IndexOf("#")
                            memory2 = Strings.Left(st, b)
                            st = st.Remove(0, b) & "                    　 "
                            k = k + 2
                            If memory1 = "0" Then
                                k = k + 15
                                m = m + 1
                            ElseIf memory2 = "1" Then
                                k = k + memory1.Length * 15
                                m = m + memory1.ToString.Length
                            Else
                                If memory1.ToString.Length < memory2.ToString.Length Then
                                    warimod = (memory2.ToString.Length - memory1.ToString.Length) * 7
                                    mariL = xx + k + 5
                                    iti = 0
                                    dan = 0
                                    kk = 0
                                    wariZ = 0
                                    kugiri = 0
                                    ' ルートの始まりから今までの移動幅
                                    Dim ruutodouiW, ruutodouiX As Integer
                                    'ルート判定
                                    For i = 0 To memory1.Length - 1
                                        If memory1.Substring(i, 1) = "√" Then

                                            kk = mariL + 15 + 5
                                            mariL = mariL + 15 + 2
                                            iti = 6
                                            wariZ = 2
                                            ruutodouiW = mariL
                                            ruutodouiX = memory1.Length - memory1.IndexOf("√")
                                        ElseIf memory1.Substring(i, 1) = "Æ" Then

                                            mariL = mariL + 14
                                        ElseIf memory1.Substring(i, 1) = "^" Then

                                            mariL = mariL + 10
                                        ElseIf memory1.Substring(i, 1) >= "a" And memory1.Substring(i, 1) <= "z" Then
                                            mariL = mariL + 14
                                        Else
                                            mariL = mariL + 14
                                        End If
                                        If iti = 6 Then
                                            If memory1.Substring(i, 1) = "+" Or memory1.Substring(i, 1) = "-" Then
                                                kugiri = mariL + 5 - 14
                                            End If
                                        End If
                                    Next i

                                    If memory1.IndexOf("√") > 0 Then

                                    End If
                                    'ルート判定終
                                    For i = 0 To memory2.Length - 1
                                        If memory2.Substring(i, 1) >= "a" And memory2.Substring(i, 1) <= "z" Then

                                        ElseIf memory2.Substring(i, 1) = "^" Then

                                        ElseIf memory2.Substring(i, 1) = "ß" Then
                                            hanbetu = True
                                        ElseIf memory2.Substring(i, 1) = "á" Then
                                            hanbetu = True
                                        Else
                                            If hanbetu = False Then

                                            Else

                                            End If
                                        End If
                                    Next i
                                    dan = memory2.ToString.Length * 13 + 5

                                    k = k + dan + 7 + 5
                                    m = m + memory2.ToString.Length + 1
                                Else
                                    warimod = (memory1.ToString.Length - memory2.ToString.Length) * 7
                                    mariL = xx + k + 5
                                    iti = 0
                                    dan = 0
                                    kk = 0
                                    wariZ = 0
                                    kugiri = 0

                                    For i = 0 To memory1.Length - 1
                                        If memory1.Substring(i, 1) = "√" Then

                                            kk = mariL + 15 + 5
                                            mariL = mariL + 15 + 2
                                            iti = 6
                                            wariZ = 2
                                        ElseIf memory1.Substring(i, 1) = "Æ" Then

                                            mariL = mariL + 14
                                        ElseIf memory1.Substring(i, 1) = "^" Then

                                            mariL = mariL + 10
                                        ElseIf memory1.Substring(i, 1) >= "a" And memory1.Substring(i, 1) <= "z" Then
                                            mariL = mariL + 14
                                        Else
                                            mariL = mariL + 14
                                        End If
                                        If iti = 6 Then
                                            If memory1.Substring(i, 1) = "+" Or memory1.Substring(i, 1) = "-" Then
                                                kugiri = mariL + 5 - 14
                                            End If
                                        End If
                                    Next i
                                    If iti = 6 Then
                                        dan = mariL + 5
                                        If dan > kugiri And kugiri > 0 Then

                                        Else

                                        End If
                                    End If

                                    For i = 0 To memory2.Length - 1
                                        If memory2.Substring(i, 1) >= "a" And memory2.Substring(i, 1) <= "z" Then

                                        ElseIf memory2.Substring(i, 1) = "^" Then

                                        ElseIf memory2.Substring(i, 1) = "ß" Then
                                            hanbetu = True
                                        ElseIf memory2.Substring(i, 1) = "á" Then
                                            hanbetu = True
                                        Else
                                            If hanbetu = False Then

                                            Else

                                            End If
                                        End If
                                    Next i
                                    dan = memory1.ToString.Length * 14 + 5

                                    k = k + dan + 7 + 5 + iti - 5
                                    m = m + memory1.ToString.Length + 1
                                End If
                            End If

                        Else
                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                k = k + 14
                                m = m + 1
                            Else
                                If Strings.Left(st, 1) = "°" Then
                                    k = k + 12
                                Else
                                    k = k + 28
                                End If
                                m = m + 2
                            End If

                        End If
                    End If
                End If
            End If
            ' A wrap resets k to 0, so an "=" on a wrapped line gives an offset measured from that
            ' line's start. Load uses it as if it were on the first line.
            If m >= su * 2 Or k > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                haba = k
                m = 0
                yy = yy + p
                k = 0
            End If

            st = st.Remove(0, 1)
        Next n
        g2.Dispose()
        img.Dispose()
        ' The last assignment wins, so with several "=" signs the offset is that of the rightmost
        ' one.
        Return kai
    End Function
    Private Sub Form109_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' RadioButton1 on Form104 selects the bold set, otherwise the regular set. fonttype1 is
        ' the main text, fonttype2 the small digits, fonttype3 the italic letters and fonttype4
        ' the title.
        If Form104.RadioButton1.Checked = True Then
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

        Dim i, k, n, nn, nt, su As Integer
        ' Copies all 121 slots from Form104's arrays. Those arrays need at least 121 entries, or
        ' the copy throws an index error.
        For i = 0 To 120

            mondai(i) = Form104.mondai(i)
            moniti(i) = Form104.moniti(i)
            monstkota0(i) = Form104.monstkota0(i)
            monstkota1(i) = Form104.monstkota1(i)
            monstkota2(i) = Form104.monstkota2(i)
            monkotas(i) = Form104.monkotas(i)
        Next i
        ' nt is how many items are considered. n and k set the vertical spacing and offset: 6
        ' items at 125/100 by default, 4 items at 190/200, or 2 items at 125/100, depending on
        ' which Form104 option is checked.
        nt = 6
        n = 125
        k = 100
        If Form104.RadioButton5.Checked = True Then nt = 6 : n = 125 : k = 100
        If Form104.RadioButton7.Checked = True Then nt = 4 : n = 190 : k = 200
        If Form104.RadioButton6.Checked = True Then nt = 2 : n = 125 : k = 100

        ' Slot 0 is overwritten after the copy, so the heading line is always this text, whatever
        ' Form104 held there.
        mondai(0) = "次の等式を[  ]内の文字について解きなさい。"
        ' Clears the whole page to white before any drawing, so both halves start blank.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 chooses between a fixed prefix followed by TextBox8's text at x = 190, or
        ' TextBox7's text at x = 100. The same choice is repeated for the lower copy.
        If Form104.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form104.TextBox8.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form104.TextBox7.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds a labelled 550 x 60 box at the top right.
        If Form104.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        nn = 0
        ' The heading uses su = 20, so it wraps after 40 width units or 540 px.
        gyou2(0, 90, mondai(0), 20)
        ' Even items go in the right column at x = 650 and odd items at x = 0. They pair up on one
        ' row: with n = 125 and k = 100, items 1 and 2 land at y = 150, and items 3 and 4 at y =
        ' 400. Items whose moniti value is not 3 leave their slot empty.
        For i = 1 To nt
            If moniti(i) = 3 Then
                If i Mod 2 = 0 Then
                    ' StrConv with vbWide makes the item number full-width, so each digit counts
                    ' two width units and 28 px in gyou2.
                    gyou2(650, n * i - k, "(" & StrConv(i.ToString, vbWide, 0) & ")  " & mondai(i), 30)
                Else
                    gyou2(0, n * i + n - k, "(" & StrConv(i.ToString, vbWide, 0) & ")  " & mondai(i), 30)
                End If

            Else
            End If
        Next i


        ' The second copy starts 1040 px down. Every y below adds nn, keeping the same row pattern
        ' as the upper half.
        nn = 1040
        Dim kai As Integer = 70
        If Form104.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form104.TextBox8.Text & "解答", fonttype4, Brushes.Black, 190, 10 + nn)
        Else
            g.DrawString(Form104.TextBox7.Text & "解答", fonttype4, Brushes.Black, 100, 10 + nn)
        End If
        If Form104.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + nn)
            g.DrawRectangle(pen1b, 740, 30 + nn, 550, 60)
        End If
        ' kai is an extra left offset added to every x in the second copy. At 0 it leaves the
        ' columns at 0 and 650.
        kai = 0
        gyou2(0, 90 + nn, mondai(0), 20)
        For i = 1 To nt
            If moniti(i) = 3 Then
                If i Mod 2 = 0 Then
                    ' Lines here wrap at su = 35, i.e. 70 units or 945 px, instead of the 30 used
                    ' on the upper copy. The label has one space after ")" here but two in the odd
                    ' branch. GyouIti measures the same string that gyou2 draws, so alignment
                    ' still holds.
                    gyou2(650, n * i + nn - k, "(" & StrConv(i.ToString, vbWide, 0) & ") " & mondai(i), 35)
                    If monstkota0(i) <> "" Then
                        ' su receives the x offset before the item's last "=". It is set only when
                        ' monstkota0(i) is non-empty, and the two blocks after this one reuse it.
                        su = GyouIti(kai + 650, n * i + nn - k, "(" & StrConv(i.ToString, vbWide, 0) & ") " & mondai(i), 35)
                        Dim su1 = GyouIti(kai + 650, n * i + nn - k, monstkota0(i), 35)
                        ' Each line starts at su minus its own "=" offset, so its "=" falls under
                        ' the item's. For example, su = 300 and su1 = 40 give a start at 650 + 260
                        ' = 910, putting the "=" at 950, the same as the item's.
                        gyou2(kai + 650 + su - su1, (n * i) + nn - k + 50, monstkota0(i), 35)
                    End If
                    ' Reuses su from the first follow-on line of this item, measured on the item
                    ' text, and drops 100 px below the item.
                    If monstkota1(i) <> "" Then
                        Dim su1 = GyouIti(kai + 650, n * i + nn - k, monstkota1(i), 35)
                        gyou2(kai + 650 + su - su1, (n * i) + nn - k + 100, monstkota1(i), 35)
                    End If
                    If monstkota2(i) <> "" Then
                        Dim su1 = GyouIti(kai + 650, n * i + nn - k, monstkota2(i), 35)
                        gyou2(kai + 650 + su - su1, (n * i) + nn - k + 150, monstkota2(i), 35)
                    End If

                Else
                    ' Odd items in the second copy add n to y, like the odd items on the upper
                    ' copy, and measure their "=" from x = 0 instead of 650.
                    gyou2(0, n * i + n + nn - k, "(" & StrConv(i.ToString, vbWide, 0) & ")  " & mondai(i), 35)
                    If monstkota0(i) <> "" Then
                        su = GyouIti(kai, n * i + nn + n - k, "(" & StrConv(i.ToString, vbWide, 0) & ")  " & mondai(i), 35)
                        Dim su1 = GyouIti(kai, n * i + n + nn - k, monstkota0(i), 35)
                        gyou2(kai + su - su1, (n * i) + n + nn - k + 50, monstkota0(i), 35)
                    End If
                    If monstkota1(i) <> "" Then
                        Dim su1 = GyouIti(kai, n * i + n + nn - k, monstkota1(i), 35)
                        gyou2(kai + su - su1, (n * i) + n + nn - k + 100, monstkota1(i), 35)
                    End If
                    If monstkota2(i) <> "" Then
                        Dim su1 = GyouIti(kai, n * i + n + nn - k, monstkota2(i), 35)
                        gyou2(kai + su - su1, (n * i) + n + nn - k + 150, monstkota2(i), 35)
                    End If
                End If

            Else
            End If
        Next i
        ' The finished page becomes the picture that Button1 prints and that a click copies.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks with a Yes/No box and copies only on Yes. The confirmation message shows after Yes even
    ''' when there is no image.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim answer As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If answer = DialogResult.Yes Then
            'クリップボードにコピーする
            With PictureBox1
                If Not (.Image Is Nothing) Then
                    ' Passing True to SetDataObject keeps the image on the clipboard after the
                    ' application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
