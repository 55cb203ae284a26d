''' <summary>
''' Renders a two-part worksheet into one 1310 by 1940 bitmap when the form loads, then shows it in
''' PictureBox1 for printing or copying. The upper half holds the problems, and the lower half, from
''' 1040 px down, repeats them with their answers. Form92_Load copies the problem arrays and option
''' states from Form91, picks a font set, and runs the layout block that moniti(1) selects. Problem
''' and answer text goes through gyou2, which reads an in-line markup for exponents, roots,
''' fractions, brackets and arcs. GyouIti walks the same markup without drawing and returns the x
''' offset of an "=", so answer lines can be aligned on it.
''' </summary>
Public Class Form92
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Target of gyou2, gkakko and every direct drawing call in Form92_Load, through g. It is 1310
    ''' by 1940, and the answer half starts 1040 px down. At the end of Load it becomes
    ''' PictureBox1.Image, which is what printing and the clipboard copy use.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' kakko and gyou23 draw onto this 300 by 600 surface instead of img. Code that declares a
    ''' local named g3 must write Me.g3 to reach this field.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' Used only by kakko and gkakko to render the "{" glyph that they then stretch vertically.
    ''' </summary>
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
    Dim pen1b As New Pen(System.Drawing.Color.Black, 1)
    Dim pen2b As New Pen(System.Drawing.Color.Black, 2)
    Dim pen3b As New Pen(System.Drawing.Color.Black, 3)
    Dim pen4b As New Pen(System.Drawing.Color.Black, 4)
    Dim hpen As New Pen(System.Drawing.Color.Black, 1)
    Dim npen As New Pen(System.Drawing.Color.Black, 1)
    Dim pen1r As New Pen(System.Drawing.Color.Red, 1)
    Dim rnd As New Random()
    ''' <summary>
    ''' Copied from Form91 in Load. moniti(1) selects the layout block. moniti(10) sets the answer x
    ''' offset in layout 1 and the extra rule length in layout 4. A value of 2 or 3 in moniti(2)
    ''' resets the x offset b for layout 3 and every block after it.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Extra answer strings. Layout 4 draws monkotas(i) just under its rule. Layouts 5 to 9 split
    ''' it at one backslash into two parts, printed as "c1,c2".
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' Index 0 is a heading line drawn above the problems, and indices 1 to 10 are the problems.
    ''' Load copies only indices 0 to 100 from Form91, so the entries above 100 stay Nothing.
    ''' </summary>
    Public mondai(120) As String

    ''' <summary>
    ''' Answer lines. In layouts 1 to 3, monstkota(i), monstkota(i+10) and monstkota(i+20) are the
    ''' first, second and third answer lines of problem i. Layouts 5 to 9 instead pack several parts
    ''' into one entry, separated by backslashes.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' fonttype1 is the body font, fonttype2 the small font for raised digits, fonttype3 the italic
    ''' Latin font for letters a to z, and fonttype4 the title font. All four stay Nothing until
    ''' Form92_Load assigns them, so gyou2, gyou23 and GyouIti must not run before Load has done so.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Counts Shift_JIS bytes: 1 for ASCII and half-width katakana, 2 for full-width characters
    ''' such as kana, kanji and "°". The layout routines compare this count with the character
    ''' length to choose a 14 px, one-column advance or a 28 px, two-column advance.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) _
       As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter. For example,
    ''' ("abcde", 2) gives "de" and ("ab", 5) gives "ab". A negative iLength pushes the Substring
    ''' start past the end, so Substring throws.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, _
                                ByVal iLength As Integer) _
                                As String
        Dim strRet As String
        If iLength <= stTarget.Length Then
            strRet = stTarget.Substring(stTarget.Length - iLength)
        Else
            strRet = stTarget
        End If
        Return strRet
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter. For example,
    ''' ("abcde", 2) gives "ab" and ("ab", 5) gives "ab". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, _
                                     ByVal iLength As Integer) _
                                     As String
        Dim strRet As String
        If iLength <= stTarget.Length Then
            strRet = stTarget.Substring(0, iLength)
        Else
            strRet = stTarget
        End If
        Return strRet
    End Function
    ''' <summary>
    ''' The PrintDialog and then the PageSetupDialog must both return OK before Print runs, so
    ''' cancelling either one prints nothing. Both dialogs are bound to pd, so the printer choice
    ''' and the page choices end up in the same document, and PrintPage is wired up before any
    ''' printing starts.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim pd As New System.Drawing.Printing.PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        Dim dlg As New PrintDialog()
        dlg.Document = pd
        Dim pDlg As New PageSetupDialog
        pDlg.Document = pd
        ' Margins are in hundredths of an inch, so 150 means 1.5 inch on each side. Once Document
        ' is set, these values are the document's default page settings, and the page setup dialog
        ' starts from them; the user can still change them there.
        pDlg.PageSettings.Margins.Top = 150
        pDlg.PageSettings.Margins.Bottom = 150
        pDlg.PageSettings.Margins.Right = 150
        pDlg.PageSettings.Margins.Left = 150

        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If pDlg.ShowDialog() = DialogResult.OK Then
                pd.Print()

            End If

        End If
    End Sub

    ''' <summary>
    ''' Needs PictureBox1.Image to be set, which holds once Form92_Load has finished. The page has
    ''' no header and no other content; only the bitmap is printed.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As System.Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Dim marginBounds As Rectangle = ev.MarginBounds
        Dim pimg As Image = Me.PictureBox1.Image
        ' The smaller of the two ratios keeps the whole bitmap inside the margins without
        ' distorting it. Example: margin bounds of 527 by 869 against the 1310 by 1940 bitmap give
        ' ratios 0.402 and 0.448. The scale is therefore 0.402, and the image is drawn 527 by 780
        ' from the top-left margin corner.
        Dim scale As Double = Math.Min(marginBounds.Width / pimg.Width, marginBounds.Height / pimg.Height)
        marginBounds = New Rectangle(marginBounds.X, marginBounds.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        ' The whole bitmap, question and answer halves together, is scaled to fit the margin
        ' rectangle of a single page. marginBounds is cut to the bitmap's aspect ratio above.
        ev.Graphics.DrawImage(Me.PictureBox1.Image, marginBounds)
        ' The event runs once per Print call, so the document is always a single page.
        ev.HasMorePages = False
    End Sub


    ''' <summary>
    ''' Renders "{" in fntc onto a white 30 by 60 tile, then stretches the tile to 30 wide and bai
    ''' tall at (xx-10, yy-13) on the img3 surface. The tile is opaque, so it paints white over
    ''' anything already in that rectangle.
    ''' </summary>
    Public Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img3 As New Bitmap(30, 60)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        g3.FillRectangle(Brushes.White, 0, 0, 30, 60)

        g3.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Me.g3 is required here because the local g3 above hides the field. Without Me, the tile
        ' would be drawn onto itself.
        Me.g3.DrawImage(img3, xx - 10, yy - 13, 30, bai)
        g3.Dispose()
        img3.Dispose()
    End Sub


    ''' <summary>
    ''' Draws the same stretched brace as kakko, but onto img through g. Load passes bai 150, which
    ''' stretches the 60 px tile 2.5 times so the brace spans the two lines drawn 55 px apart to its
    ''' right.
    ''' </summary>
    Public Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img3 As New Bitmap(30, 60)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        g3.FillRectangle(Brushes.White, 0, 0, 30, 60)

        g3.DrawString("{", fntc, Brushes.Black, 0, 0)
        Me.g.DrawImage(img3, xx - 10, yy - 13, 30, bai)
        g3.Dispose()
        img3.Dispose()
    End Sub

    ''' <summary>
    ''' Draws st on img from (xx, yy+12), handling the leading character of st on each pass and then
    ''' removing it. t is the pixel offset along the current line and j a width count in half-width
    ''' columns. Plain characters draw as themselves. Marker characters draw exponents, brackets, a
    ''' plus-minus sign, roots, fractions and arcs, and paired markers consume a whole segment in
    ''' one pass. A line wraps 40 px lower once j reaches su*2 or t exceeds 27*su.
    ''' </summary>
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim t, tt, tt1, tt2, i, j, j2, k, t1, kankaku, kanakazu, kanakazu2, totttt, t2, t3, tttt As Integer
        Dim s1, s2, s3, s4, s5 As String
        Dim subimg4 As New Bitmap(50, 100)
        Dim subg4 As Graphics = Graphics.FromImage(subimg4)
        ' Set by Þ and cleared by Ý, or set by ß or á inside a fraction denominator. While it is
        ' set, plain denominator characters are drawn 4 px lower. It is local, so it resets on
        ' every call.
        Dim rubi As Boolean = False
        ' Line height: each wrap moves yy down by this many pixels and returns t to 0.
        tt = 40
        yy = 12 + yy
        t = 0
        j = 0
        ' The loop bound is fixed at entry to the original length. Segment branches eat several
        ' characters in one pass and pad st with spaces, so the later passes, each of which
        ' removes one character, never call Remove on an empty string.
        For i = 1 To st.Length
            ' Þ and Ý only switch rubi. They draw nothing and move neither t nor j.
            If Strings.Left(st, 1) = "Þ" Then
                rubi = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                rubi = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g.DrawString(Strings.Left(st, 1), Me.fonttype3, Brushes.Black, xx + t, yy - 6 + 2)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    t = t + 22
                Else
                    t = t + 15
                End If
                j = j + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' Padding: these three spaces plus the s1.Length + 2 added below exceed the
                ' s1.Length + 1 passes the loop will make beyond the remaining characters. st
                ' therefore cannot run empty, and the padding spaces draw nothing visible.
                st = st.Remove(0, 1) + "   "
                t1 = st.IndexOf("$")
                s1 = Strings.Left(st, t1)
                s2 = ""
                For k = 1 To s1.Length + 2
                    s2 = s2 + " "
                Next
                st = st.Remove(0, t1) + s2
                g.DrawString(s1, Me.fnti, Brushes.Black, xx + t + 3, yy)
                t = t + s1.Length * 32
                j = j + s1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then ' 2乗
                g.DrawString("2", Me.fonttype2, Brushes.Black, xx + t + 3, yy - 12)
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then ' 3乗
                g.DrawString("3", Me.fonttype2, Brushes.Black, xx + t + 3, yy - 12)
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "~" Then ' 3乗の×
                g.DrawString("3", Me.fonttype2, Brushes.Black, xx + t + 3, yy)
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "¡" Then '4乗
                g.DrawString("4", Me.fonttype2, Brushes.Black, xx + t + 3, yy)
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Í" Then '(
                ' The bracket markers Í, Ì, Ú and Ù draw (, ), { and } on a white 50 by 100 tile
                ' stretched to 50 by 200, giving double-height brackets. The tile is opaque, so a
                ' white block starting 12 px above the line covers anything already drawn there.
                ' Text drawn later in that area stays visible.
                subg4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                subg4.DrawString("(", Me.fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(subimg4, xx + t + 5, yy - 12, 50, 200)

                t = t + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                subg4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                subg4.DrawString(")", Me.fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(subimg4, xx + t + 3, yy - 12, 50, 200)

                ' Closing brackets advance 14 - 5 + 3 = 12 px, one more than the 11 px of opening
                ' ones.
                t = t + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then '{
                subg4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                subg4.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                g.DrawImage(subimg4, xx + t + 5, yy - 12, 50, 200)

                t = t + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                subg4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                subg4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(subimg4, xx + t + 3, yy - 12, 50, 200)

                t = t + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                t1 = st.IndexOf("&")
                s1 = Strings.Left(st, t1)
                s2 = ""
                For k = 1 To s1.Length + 2
                    s2 = s2 + " "
                Next
                st = st.Remove(0, t1) + s2
                g.DrawString("√", Me.fnt, Brushes.Black, xx + t + 3, yy)
                t = t + 19
                j = j + 1
                s3 = s1
                For k = 1 To s1.Length
                    If Strings.Left(s3, 1) >= "a" And Strings.Left(s3, i) < "{" Then

                        g.DrawString(Strings.Left(s3, 1), Me.fonttype3, Brushes.Black, xx + t, yy - 6 + 3)
                        If Strings.Left(s3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            t = t + 18
                        Else
                            t = t + 18
                        End If
                        j = j + 1
                    ElseIf Strings.Left(s3, 1) = "^" Then ' 2乗
                        g.DrawString("2", Me.fntt, Brushes.Black, xx + t, yy)
                        t = t + 10
                        j = j + 1
                    ElseIf Strings.Left(s3, 1) >= "'" And Strings.Left(s3, 1) < ":" Then
                        g.DrawString(Strings.Left(s3, 1), Me.fonttype1, Brushes.Black, xx + t, yy - 6 + 7)
                        t = t + 15
                        j = j + 1
                    Else
                        g.DrawString(Strings.Left(s3, 1), Me.fonttype1, Brushes.Black, xx + t, yy - 6 + 7)
                        t = t + 23
                        j = j + 1
                    End If

                    s3 = s3.Remove(0, 1)
                Next
                ' The overline is placed back from the end position at 16 px per character, 2 px
                ' above the root glyph's top edge at yy. Example: "&12&" starting at t0 puts √ at
                ' t0 and the digits at t0+19 and t0+34, ending at t0+49. The line then runs from
                ' t0+27 to t0+54 at yy+1.
                g.DrawLine(Me.pen1b, xx + t - s1.Length * 16 + 10, yy + 1, xx + t + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then ' _
                st = st.Remove(0, 1) + "   "
                t1 = st.IndexOf("@")
                s1 = Strings.Left(st, t1)
                s2 = ""
                For k = 1 To s1.Length + 2
                    s2 = s2 + " "
                Next
                st = st.Remove(0, t1) + s2
                g.DrawString(s1, Me.fonttype1, Brushes.Black, xx + t + 3, yy)
                t = t + s1.Length * 16
                j = j + s1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then ' _
                st = st.Remove(0, 1) + "   "
                t1 = st.IndexOf("¢")
                s1 = Strings.Left(st, t1)
                s2 = ""
                For k = 1 To s1.Length + 2
                    s2 = s2 + " "
                Next
                st = st.Remove(0, t1) + s2
                g.DrawString(s1, Me.fonttype1, Brushes.Black, xx + t + 3, yy)

                If s1.Length = 2 Then
                    g.DrawArc(Me.pen1b, xx + t + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(Me.pen1b, xx + t + 8, yy - 2, 36, 10, 185, 170)
                End If

                t = t + s1.Length * 16
                j = j + s1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", Me.fonttype1, Brushes.Black, xx + t + 3, yy - 2)
                g.DrawString("-", Me.fonttype1, Brushes.Black, xx + t + 3, yy + 8)
                t = t + 17
                j = j + 1
            ElseIf Strings.Left(st, 1) = "^" Then ' 2乗
                g.DrawString("2", Me.fonttype2, Brushes.Black, xx + t + 3, yy)
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then ' 2乗
                g.DrawString("2", Me.fonttype2, Brushes.Black, xx + t + 3, yy - 12)
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then ' 3乗
                g.DrawString("3", Me.fonttype2, Brushes.Black, xx + t + 3, yy - 12)
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                t1 = st.IndexOf("/")
                s1 = Strings.Left(st, t1)
                ' Each pad ends in a full-width space. When a later pass reaches it, it takes the
                ' double-byte branch and advances 28 px and two columns without drawing anything
                ' visible.
                st = st.Remove(0, t1 + 1) + "                   　  "
                t1 = st.IndexOf("#")
                s2 = Strings.Left(st, t1)
                st = st.Remove(0, t1) + "                    　 "

                t = t + 2
                ' s1 = "0" is tested before s2 = "1", so "#0/1#" prints just 0.
                If s1 = "0" Then
                    g.DrawString("0", Me.fonttype1, Brushes.Black, xx + t, yy)
                    t = t + 15
                    j = j + 1
                ElseIf s2 = "1" Then
                    g.DrawString(s1, Me.fonttype1, Brushes.Black, xx + t, yy)
                    t = t + s1.Length * 15
                    j = j + s1.ToString.Length
                ElseIf s1.ToString.Length < s2.ToString.Length Then

                    kankaku = (s2.ToString.Length - s1.ToString.Length) * 7
                    tt2 = xx + t + 5
                    j2 = 0
                    kanakazu = 0
                    kanakazu2 = 0
                    t2 = 0
                    totttt = 0
                    For k = 0 To s1.Length - 1
                        ' A √ in the numerator starts an overline just after the √. In this branch
                        ' the overline covers tt1 cells of 15 px, less 7, where tt1 counts from
                        ' the √ to the end of the numerator, √ included. Example: "√3" gives tt1 =
                        ' 2 and a 23 px line.
                        If s1.Substring(k, 1) = "√" Then
                            g.DrawString("√", Me.fonttype1, Brushes.Black, tt2 + kankaku, yy - 12)
                            kanakazu = tt2 + 15 + 5
                            tt2 = tt2 + 15 + 2
                            j2 = 6
                            kanakazu2 = 2
                            t3 = tt2
                            tt1 = s1.Length - s1.IndexOf("√")

                        ElseIf s1.Substring(k, 1) = "Æ" Then
                            g.DrawString("+", Me.fonttype1, Brushes.Black, tt2 + kankaku, yy - 14)
                            g.DrawString("-", Me.fonttype1, Brushes.Black, tt2 + kankaku, yy - 4)
                            tt2 = tt2 + 14
                        ElseIf s1.Substring(k, 1) = "^" Then ' 2乗
                            g.DrawString("2", Me.fonttype2, Brushes.Black, tt2 + kankaku + 4, yy - 12)
                            tt2 = tt2 + 10
                        ElseIf s1.Substring(k, 1) = "~" Then ' 3
                            g.DrawString("3", Me.fonttype2, Brushes.Black, tt2 + kankaku + 4, yy - 12)
                            tt2 = tt2 + 10
                        ElseIf s1.Substring(k, 1) >= "a" And s1.Substring(k, 1) <= "z" Then
                            g.DrawString(s1.Substring(k, 1), Me.fonttype3, Brushes.Black, tt2 + kankaku, yy - 12 - 5 + 2)
                            tt2 = tt2 + 14
                        Else
                            g.DrawString(s1.Substring(k, 1), Me.fonttype1, Brushes.Black, tt2 + kankaku, yy - 12)
                            tt2 = tt2 + 14
                        End If
                        If j2 = 6 Then
                            If s1.Substring(k, 1) = "+" Or s1.Substring(k, 1) = "-" Then
                                totttt = tt2 + 5 - 14
                            End If
                        End If
                    Next
                    If s1.IndexOf("√") >= 0 Then
                        g.DrawLine(Me.pen1b, t3 + kankaku, yy - 11, t3 + kankaku + 15 * tt1 - 7, yy - 11)
                    End If
                    ' Denominator characters are placed 15 px apart from the fraction start + 5,
                    ' 23 px below the numerator row. ß or á draws a lowered √ and an overline 10
                    ' or 25 px long starting one cell further on. Either also sets rubi, so later
                    ' plain denominator characters in this call are drawn 4 px lower.
                    For k = 0 To s2.Length - 1
                        If s2.Substring(k, 1) >= "a" And s2.Substring(k, 1) <= "z" Then
                            g.DrawString(s2.Substring(k, 1), Me.fonttype3, Brushes.Black, xx + t + 5 + 15 * k, 23 + yy - 12 - 5 + 2)
                        ElseIf s2.Substring(k, 1) = "^" Then ' 2乗
                            g.DrawString("2", Me.fonttype2, Brushes.Black, xx + t + 5 + 5 + 15 * k, 23 + yy - 12 + 2)
                        ElseIf s2.Substring(k, 1) = "~" Then ' 3乗
                            g.DrawString("3", Me.fonttype2, Brushes.Black, xx + t + 5 + 5 + 15 * k, 23 + yy - 12 + 2)
                        ElseIf s2.Substring(k, 1) = "ß" Then
                            g.DrawString("√", Me.fonttype1, Brushes.Black, xx + t + 5 + 15 * k, 23 + yy - 8)
                            rubi = True
                            g.DrawLine(Me.pen1b, xx + t + 15 + 15 * (k + 1), 25 + yy - 9, xx + t + 15 + 15 * (k + 1) + 10, 25 + yy - 9)
                        ElseIf s2.Substring(k, 1) = "á" Then
                            g.DrawString("√", Me.fonttype1, Brushes.Black, xx + t + 5 + 15 * k, 23 + yy - 8)
                            rubi = True
                            g.DrawLine(Me.pen1b, xx + t + 15 + 15 * (k + 1), 25 + yy - 9, xx + t + 15 + 15 * (k + 1) + 25, 25 + yy - 9)
                        Else
                            If rubi = False Then
                                g.DrawString(s2.Substring(k, 1), Me.fonttype1, Brushes.Black, xx + t + 5 + 15 * k, 23 + yy - 12)
                            Else
                                g.DrawString(s2.Substring(k, 1), Me.fonttype1, Brushes.Black, xx + t + 5 + 15 * k, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' tttt is the bar width: 13 px per denominator character plus 5. The advance
                    ' after the fraction adds 12 px of spacing, and j counts the denominator plus
                    ' one column.
                    tttt = s2.ToString.Length * 13 + 5
                    g.DrawLine(Me.pen1b, xx + t + 5, 25 + yy - 12, xx + t + tttt + 13, 25 + yy - 12)
                    t = t + tttt + 7 + 5
                    j = j + s2.ToString.Length + 1
                Else
                    ' When the numerator is at least as long, it starts at the fraction start + 5.
                    ' The denominator shifts right by kankaku = (len1 - len2) * 7, plus 2 px when
                    ' the numerator holds a √. Example: "#12/5#" gives kankaku 7. The bar runs
                    ' from F+5 to F+40, t advances 40 and j advances 3.
                    kankaku = (s1.ToString.Length - s2.ToString.Length) * 7
                    tt2 = xx + t + 5
                    j2 = 0
                    kanakazu = 0
                    kanakazu2 = 0
                    t2 = 0
                    totttt = 0
                    For k = 0 To s1.Length - 1
                        If s1.Substring(k, 1) = "√" Then
                            g.DrawString("√", Me.fonttype1, Brushes.Black, tt2, yy - 12)
                            kanakazu = tt2 + 15 + 5
                            tt2 = tt2 + 15 + 2
                            j2 = 6
                            kanakazu2 = 2
                        ElseIf s1.Substring(k, 1) = "Æ" Then
                            g.DrawString("+", Me.fonttype1, Brushes.Black, tt2, yy - 14)
                            g.DrawString("-", Me.fonttype1, Brushes.Black, tt2, yy - 4)
                            tt2 = tt2 + 14
                        ElseIf s1.Substring(k, 1) = "^" Then ' 2乗
                            g.DrawString("2", Me.fonttype2, Brushes.Black, tt2 + 4, yy - 12)
                            tt2 = tt2 + 10
                        ElseIf s1.Substring(k, 1) = "~" Then ' 3
                            g.DrawString("3", Me.fonttype2, Brushes.Black, tt2 + 4, yy - 12)
                            tt2 = tt2 + 10
                        ElseIf s1.Substring(k, 1) >= "a" And s1.Substring(k, 1) <= "z" Then
                            g.DrawString(s1.Substring(k, 1), Me.fonttype3, Brushes.Black, tt2, yy - 12 - 5)
                            tt2 = tt2 + 14
                        Else
                            g.DrawString(s1.Substring(k, 1), Me.fonttype1, Brushes.Black, tt2, yy - 12)
                            tt2 = tt2 + 14
                        End If
                        ' After a √, each later + or - records an end point 5 px into that sign's
                        ' cell, and the last such sign wins. The overline step below uses this
                        ' point to stop before the trailing terms.
                        If j2 = 6 Then
                            If s1.Substring(k, 1) = "+" Or s1.Substring(k, 1) = "-" Then
                                totttt = tt2 + 5 - 14
                            End If
                        End If
                    Next

                    ' With a √, the overline runs from 20 px after the √'s position to totttt when
                    ' a sign followed the √, or else to 5 px past the last numerator character.
                    ' Example: numerator "√3+1" starting at p gives tt2 values p+17, p+31, p+45
                    ' and p+59, and totttt = p+36. The line therefore runs from p+20 to p+36, over
                    ' the 3 only.
                    If j2 = 6 Then
                        t2 = tt2 + 5
                        If t2 > totttt And totttt > 0 Then
                            g.DrawLine(Me.pen1b, kanakazu, yy - 11, totttt, yy - 11)
                        Else
                            g.DrawLine(Me.pen1b, kanakazu, yy - 11, t2, yy - 11)
                        End If

                    End If
                    For k = 0 To s2.Length - 1
                        If s2.Substring(k, 1) >= "a" And s2.Substring(k, 1) <= "z" Then
                            g.DrawString(s2.Substring(k, 1), Me.fonttype3, Brushes.Black, xx + t + 5 + kankaku + kanakazu2 + 15 * k, 23 + yy - 12 - 5 + 2)
                        ElseIf s2.Substring(k, 1) = "^" Then ' 2乗
                            g.DrawString("2", Me.fonttype2, Brushes.Black, xx + t + 5 + 5 + kankaku + kanakazu2 + 15 * k, 23 + yy - 12 + 2)
                        ElseIf s2.Substring(k, 1) = "~" Then ' 3
                            g.DrawString("3", Me.fonttype2, Brushes.Black, xx + t + 5 + 5 + kankaku + kanakazu2 + 15 * k, 23 + yy - 12 + 2)
                        ElseIf s2.Substring(k, 1) = "ß" Then
                            g.DrawString("√", Me.fonttype1, Brushes.Black, xx + t + 5 + kankaku + kanakazu2 + 15 * k, 23 + yy - 8)
                            rubi = True
                            g.DrawLine(Me.pen1b, xx + t + 15 + kankaku + kanakazu2 + 15 * (k + 1), 25 + yy - 9, xx + t + 15 + kankaku + kanakazu2 + 15 * (k + 1) + 10, 25 + yy - 9)
                        ElseIf s2.Substring(k, 1) = "á" Then
                            g.DrawString("√", Me.fonttype1, Brushes.Black, xx + t + 5 + kankaku + kanakazu2 + 15 * k, 23 + yy - 8)
                            rubi = True
                            g.DrawLine(Me.pen1b, xx + t + 15 + kankaku + kanakazu2 + 15 * (k + 1), 25 + yy - 9, xx + t + 15 + kankaku + kanakazu2 + 15 * (k + 1) + 25, 25 + yy - 9)
                        Else
                            If rubi = False Then
                                g.DrawString(s2.Substring(k, 1), Me.fonttype1, Brushes.Black, xx + t + 5 + kankaku + kanakazu2 + 15 * k, 23 + yy - 12)
                            Else
                                g.DrawString(s2.Substring(k, 1), Me.fonttype1, Brushes.Black, xx + t + 5 + kankaku + kanakazu2 + 15 * k, 23 + yy - 8)
                            End If

                        End If
                    Next

                    ' The bar is 14 px per numerator character plus 5, and 6 px more with a √. The
                    ' advance subtracts 5 again, so the net gap after the bar is 7 px.
                    tttt = s1.ToString.Length * 14 + 5
                    g.DrawLine(Me.pen1b, xx + t + 5, 25 + yy - 12, xx + t + tttt + 7 + j2, 25 + yy - 12)
                    t = t + tttt + 7 + 5 + j2 - 5
                    j = j + s1.ToString.Length + 1
                End If
            Else
                ' Plain character: if it is single-byte in Shift_JIS (ASCII or half-width kana),
                ' it advances 14 px and one column. A double-byte character advances 28 px and two
                ' columns, except "°", which advances only 12 px but still counts two columns.
                g.DrawString(Strings.Left(st, 1), Me.fonttype1, Brushes.Black, xx + t, yy)
                If Strings.Left(st, 1).Length = Me.LenB(Strings.Left(st, 1)) Then
                    t = t + 14
                    j = j + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        t = t + 12
                    Else
                        t = t + 28
                    End If
                    j = j + 2
                End If
            End If
            ' The wrap test runs after every element. Example with su 30: full-width characters
            ' wrap at 27*30 = 810 px, so after the 29th character t = 812 while j = 58 is still
            ' below 60. With su 20, a line of ASCII digits reaches j = 40 at 560 px, but t = 546
            ' has already passed 540 after the 39th digit, so the line wraps there first.
            If j >= su * 2 Or t > 27 * su Then
                ' A "。", "，", "," or "｡" that would begin the next line is drawn at the end of
                ' this one. Appending a space and removing the current character makes the Remove
                ' at the end of the pass drop that mark, and keeps the remaining pass count in
                ' step with st.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), Me.fonttype1, Brushes.Black, xx + t, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                ' tt1 records the width of the finished line; the fraction code reuses this
                ' variable for its own count.
                tt1 = t
                j = 0

                yy = yy + tt
                t = 0
            End If
            ' Every pass ends by dropping the leading character: either the one just handled or
            ' the closing marker that a segment branch left in front.
            st = st.Remove(0, 1)
        Next
        ' The scratch tile is created per call and released here, so brackets cost a new 50 by 100
        ' bitmap on every call.
        subg4.Dispose()
        subimg4.Dispose()
    End Sub
    ''' <summary>
    ''' This takes the same markup as gyou2 and draws on g3 (img3, 300 x 600). It has no Þ/Ý
    ''' handling, and its fractions ignore ß and á.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim t, tt, tt1, tt2, i, j, j2, k, t1, kankaku, kanakazu, kanakazu2, totttt, t2, t3, tttt As Integer
        Dim s1, s2, s3 As String
        Dim subimg4 As New Bitmap(50, 100)
        Dim subg4 As Graphics = Graphics.FromImage(subimg4)
        tt = 40
        yy = 12 + yy
        t = 0
        j = 0
        ' The pass structure is the same as in gyou2: one leading character per pass, segment
        ' markers consume their text and pad st, and the line wraps after su*2 columns or 27*su
        ' px. Every drawing call targets g3, so nothing here reaches img.
        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), Me.fonttype3, Brushes.Black, xx + t, yy - 6 + 2)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    t = t + 22
                Else
                    t = t + 15
                End If
                j = j + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                t1 = st.IndexOf("$")
                s1 = Strings.Left(st, t1)
                s2 = ""
                For k = 1 To s1.Length + 2
                    s2 = s2 + " "
                Next
                st = st.Remove(0, t1) + s2
                g3.DrawString(s1, Me.fnti, Brushes.Black, xx + t + 3, yy)
                t = t + s1.Length * 32
                j = j + s1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then ' 2乗
                g3.DrawString("2", Me.fonttype2, Brushes.Black, xx + t + 3, yy - 12)
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then ' 3乗
                g3.DrawString("3", Me.fonttype2, Brushes.Black, xx + t + 3, yy - 12)
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "~" Then ' 3乗の×
                g3.DrawString("3", Me.fonttype2, Brushes.Black, xx + t + 3, yy)
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "¡" Then '4乗
                g3.DrawString("4", Me.fonttype2, Brushes.Black, xx + t + 3, yy)
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Í" Then '(
                subg4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                subg4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(subimg4, xx + t + 5, yy - 12, 50, 200)

                t = t + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                subg4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                subg4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(subimg4, xx + t + 3, yy - 12, 50, 200)

                t = t + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then '{
                subg4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                subg4.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                g3.DrawImage(subimg4, xx + t + 5, yy - 12, 50, 200)

                t = t + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                subg4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                subg4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(subimg4, xx + t + 3, yy - 12, 50, 200)

                t = t + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                t1 = st.IndexOf("&")
                s1 = Strings.Left(st, t1)
                s2 = ""
                For k = 1 To s1.Length + 2
                    s2 = s2 + " "
                Next
                st = st.Remove(0, t1) + s2
                ' Inside a root, letters are drawn in fntcc and other characters in fnt. These are
                ' fixed fonts, so the bold choice that Load makes through the fonttype fields does
                ' not reach them.
                g3.DrawString("√", Me.fnt, Brushes.Black, xx + t + 3, yy)
                t = t + 19
                j = j + 1
                s3 = s1
                For k = 1 To s1.Length
                    If Strings.Left(s3, 1) >= "a" And Strings.Left(s3, i) < "{" Then
                        g3.DrawString(Strings.Left(s3, 1), Me.fntcc, Brushes.Black, xx + t, yy - 6 + 3)
                        If Strings.Left(s3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            t = t + 18
                        Else
                            t = t + 18
                        End If
                        j = j + 1
                    ElseIf Strings.Left(s3, 1) = "^" Then ' 2乗
                        g3.DrawString("2", Me.fntt, Brushes.Black, xx + t, yy)
                        t = t + 10
                        j = j + 1
                    ElseIf Strings.Left(s3, 1) >= "'" And Strings.Left(s3, 1) < ":" Then
                        g3.DrawString(Strings.Left(s3, 1), Me.fnt, Brushes.Black, xx + t, yy - 6 + 7)
                        t = t + 15
                        j = j + 1
                    Else
                        g3.DrawString(Strings.Left(s3, 1), Me.fnt, Brushes.Black, xx + t, yy - 6 + 7)
                        t = t + 23
                        j = j + 1
                    End If

                    s3 = s3.Remove(0, 1)
                Next
                g3.DrawLine(Me.pen1b, xx + t - s1.Length * 16 + 10, yy + 1, xx + t + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then ' _
                st = st.Remove(0, 1) + "   "
                t1 = st.IndexOf("@")
                s1 = Strings.Left(st, t1)
                s2 = ""
                For k = 1 To s1.Length + 2
                    s2 = s2 + " "
                Next
                st = st.Remove(0, t1) + s2
                g3.DrawString(s1, Me.fonttype1, Brushes.Black, xx + t + 3, yy)
                t = t + s1.Length * 16
                j = j + s1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then ' _
                st = st.Remove(0, 1) + "   "
                t1 = st.IndexOf("¢")
                s1 = Strings.Left(st, t1)
                s2 = ""
                For k = 1 To s1.Length + 2
                    s2 = s2 + " "
                Next
                st = st.Remove(0, t1) + s2
                g3.DrawString(s1, Me.fonttype1, Brushes.Black, xx + t + 3, yy)

                If s1.Length = 2 Then
                    g3.DrawArc(Me.pen1b, xx + t + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(Me.pen1b, xx + t + 8, yy - 2, 36, 10, 185, 170)
                End If

                t = t + s1.Length * 16
                j = j + s1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", Me.fonttype1, Brushes.Black, xx + t + 3, yy - 2)
                g3.DrawString("-", Me.fonttype1, Brushes.Black, xx + t + 3, yy + 8)
                t = t + 17
                j = j + 1
            ElseIf Strings.Left(st, 1) = "^" Then ' 2乗
                g3.DrawString("2", Me.fonttype2, Brushes.Black, xx + t + 3, yy)
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then ' 2乗
                g3.DrawString("2", Me.fonttype2, Brushes.Black, xx + t + 3, yy - 12)
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then ' 3乗
                g3.DrawString("3", Me.fonttype2, Brushes.Black, xx + t + 3, yy - 12)
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                t1 = st.IndexOf("/")
                s1 = Strings.Left(st, t1)
                st = st.Remove(0, t1 + 1) + "                   　  "
                t1 = st.IndexOf("#")
                s2 = Strings.Left(st, t1)
                st = st.Remove(0, t1) + "                    　 "

                t = t + 2
                If s1 = "0" Then
                    g3.DrawString("0", Me.fonttype1, Brushes.Black, xx + t, yy)
                    t = t + 15
                    j = j + 1
                ElseIf s2 = "1" Then
                    g3.DrawString(s1, Me.fonttype1, Brushes.Black, xx + t, yy)
                    t = t + s1.Length * 15
                    j = j + s1.ToString.Length
                ElseIf s1.ToString.Length < s2.ToString.Length Then

                    kankaku = (s2.ToString.Length - s1.ToString.Length) * 7
                    tt2 = xx + t + 5
                    j2 = 0
                    kanakazu = 0
                    kanakazu2 = 0
                    t2 = 0
                    totttt = 0
                    ' The numerator markers recognised here are √, Æ, ^, letters and plain
                    ' characters. A ~ falls through to the plain branch and is drawn as the
                    ' character itself.
                    For k = 0 To s1.Length - 1
                        If s1.Substring(k, 1) = "√" Then
                            g3.DrawString("√", Me.fonttype1, Brushes.Black, tt2 + kankaku, yy - 12)
                            kanakazu = tt2 + 15 + 5
                            tt2 = tt2 + 15 + 2
                            j2 = 6
                            kanakazu2 = 2
                            t3 = tt2
                            tt1 = s1.Length - s1.IndexOf("√")
                        ElseIf s1.Substring(k, 1) = "Æ" Then
                            g3.DrawString("+", Me.fonttype1, Brushes.Black, tt2 + kankaku, yy - 14)
                            g3.DrawString("-", Me.fonttype1, Brushes.Black, tt2 + kankaku, yy - 4)
                            tt2 = tt2 + 14
                        ElseIf s1.Substring(k, 1) = "^" Then ' 2乗
                            g3.DrawString("2", Me.fonttype2, Brushes.Black, tt2 + kankaku + 4, yy - 12)
                            tt2 = tt2 + 10
                        ElseIf s1.Substring(k, 1) >= "a" And s1.Substring(k, 1) <= "z" Then
                            g3.DrawString(s1.Substring(k, 1), Me.fonttype3, Brushes.Black, tt2 + kankaku, yy - 12 - 5 + 2)
                            tt2 = tt2 + 14
                        Else
                            g3.DrawString(s1.Substring(k, 1), Me.fonttype1, Brushes.Black, tt2 + kankaku, yy - 12)
                            tt2 = tt2 + 14
                        End If
                        If j2 = 6 Then
                            If s1.Substring(k, 1) = "+" Or s1.Substring(k, 1) = "-" Then
                                totttt = tt2 + 5 - 14
                            End If
                        End If
                    Next
                    If s1.IndexOf("√") >= 0 Then
                        g3.DrawLine(Me.pen1b, t3 + kankaku, yy - 11, t3 + kankaku + 15 * tt1 - 7, yy - 11)
                    End If
                    ' Apart from letters, every denominator character is drawn as itself in
                    ' fonttype1, including ^ and ~.
                    For k = 0 To s2.Length - 1
                        If s2.Substring(k, 1) >= "a" And s2.Substring(k, 1) <= "z" Then
                            g3.DrawString(s2.Substring(k, 1), Me.fonttype3, Brushes.Black, xx + t + 5 + 15 * k, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(s2.Substring(k, 1), Me.fonttype1, Brushes.Black, xx + t + 5 + 15 * k, 23 + yy - 12)
                        End If
                    Next
                    tttt = s2.ToString.Length * 13 + 5
                    g3.DrawLine(Me.pen1b, xx + t + 5, 25 + yy - 12, xx + t + tttt + 13, 25 + yy - 12)
                    t = t + tttt + 7 + 5
                    j = j + s2.ToString.Length + 1
                Else
                    kankaku = (s1.ToString.Length - s2.ToString.Length) * 7
                    tt2 = xx + t + 5
                    j2 = 0
                    kanakazu = 0
                    kanakazu2 = 0
                    t2 = 0
                    totttt = 0
                    For k = 0 To s1.Length - 1
                        If s1.Substring(k, 1) = "√" Then
                            g3.DrawString("√", Me.fonttype1, Brushes.Black, tt2, yy - 12)
                            kanakazu = tt2 + 15 + 5
                            tt2 = tt2 + 15 + 2
                            j2 = 6
                            kanakazu2 = 2
                        ElseIf s1.Substring(k, 1) = "Æ" Then
                            g3.DrawString("+", Me.fonttype1, Brushes.Black, tt2, yy - 14)
                            g3.DrawString("-", Me.fonttype1, Brushes.Black, tt2, yy - 4)
                            tt2 = tt2 + 14
                        ElseIf s1.Substring(k, 1) = "^" Then ' 2乗
                            g3.DrawString("2", Me.fonttype2, Brushes.Black, tt2 + 4, yy - 12)
                            tt2 = tt2 + 10
                        ElseIf s1.Substring(k, 1) >= "a" And s1.Substring(k, 1) <= "z" Then
                            ' In this branch numerator letters sit 2 px lower than gyou2 places
                            ' them, matching the other fraction branch.
                            g3.DrawString(s1.Substring(k, 1), Me.fonttype3, Brushes.Black, tt2, yy - 12 - 5 + 2)
                            tt2 = tt2 + 14
                        Else
                            g3.DrawString(s1.Substring(k, 1), Me.fonttype1, Brushes.Black, tt2, yy - 12)
                            tt2 = tt2 + 14
                        End If
                        If j2 = 6 Then
                            If s1.Substring(k, 1) = "+" Or s1.Substring(k, 1) = "-" Then
                                totttt = tt2 + 5 - 14
                            End If
                        End If
                    Next

                    If j2 = 6 Then
                        t2 = tt2 + 5
                        If t2 > totttt And totttt > 0 Then
                            g3.DrawLine(Me.pen1b, kanakazu, yy - 11, totttt, yy - 11)
                        Else
                            g3.DrawLine(Me.pen1b, kanakazu, yy - 11, t2, yy - 11)
                        End If

                    End If
                    For k = 0 To s2.Length - 1
                        If s2.Substring(k, 1) >= "a" And s2.Substring(k, 1) <= "z" Then
                            g3.DrawString(s2.Substring(k, 1), Me.fonttype3, Brushes.Black, xx + t + 5 + kankaku + kanakazu2 + 15 * k, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(s2.Substring(k, 1), Me.fonttype1, Brushes.Black, xx + t + 5 + kankaku + kanakazu2 + 15 * k, 23 + yy - 12)
                        End If
                    Next

                    tttt = s1.ToString.Length * 14 + 5
                    g3.DrawLine(Me.pen1b, xx + t + 5, 25 + yy - 12, xx + t + tttt + 7 + j2, 25 + yy - 12)
                    t = t + tttt + 7 + 5 + j2 - 5
                    j = j + s1.ToString.Length + 1
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), Me.fonttype1, Brushes.Black, xx + t, yy)
                If Strings.Left(st, 1).Length = Me.LenB(Strings.Left(st, 1)) Then
                    t = t + 14
                    j = j + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        t = t + 12
                    Else
                        t = t + 28
                    End If
                    j = j + 2
                End If
            End If
            ' The wrap and trailing-punctuation rule is the same as in gyou2; each new line starts
            ' 40 px lower on the 600 px tall img3.
            If j >= su * 2 Or t > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), Me.fonttype1, Brushes.Black, xx + t, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                tt1 = t
                j = 0

                yy = yy + tt
                t = 0
            End If

            st = st.Remove(0, 1)
        Next
        subg4.Dispose()
        subimg4.Dispose()
    End Sub
    ''' <summary>
    ''' Measures st exactly as gyou2 would lay it out, with the same advances, segment parsing and
    ''' wrapping, but without drawing on img. It returns t at the last "=" met, or 0 when st
    ''' contains no "=". Neither xx nor yy affects the result, which depends only on st and su.
    ''' After a wrap t restarts at 0, so an "=" on a wrapped line is measured from that line's
    ''' start.
    ''' </summary>
    Public Function GyouIti(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) As Integer
        Dim t, tt, tt1, tt2, i, j, j2, k, t1, kankaku, kanakazu, kanakazu2, totttt, t2, t3, tttt As Integer
        Dim s1, s2, s3 As String
        Dim subimg4 As New Bitmap(50, 100)
        Dim subg4 As Graphics = Graphics.FromImage(subimg4)
        Dim rubi As Boolean = False
        tt = 40
        yy = 12 + yy
        t = 0
        j = 0
        ' Any change to an advance in gyou2 must be repeated here, or the returned offsets will no
        ' longer match the drawn text and the aligned "=" signs will drift apart.
        For i = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                rubi = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                rubi = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    t = t + 22
                Else
                    t = t + 15
                End If
                j = j + 1
            ElseIf Strings.Left(st, 1) = "=" Then
                ' The value is the offset just before the "=", which then advances 14 px as in
                ' gyou2. Any later "=" overwrites it.
                GyouIti = t
                t = t + 14
                j = j + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                t1 = st.IndexOf("$")
                s1 = Strings.Left(st, t1)
                s2 = ""
                For k = 1 To s1.Length + 2
                    s2 = s2 + " "
                Next
                st = st.Remove(0, t1) + s2
                t = t + s1.Length * 32
                j = j + s1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then ' 2乗
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then ' 3乗
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "~" Then ' 3
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "¡" Then '4
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Í" Then '(
                ' The bracket glyph is still rendered into the scratch tile but never placed on
                ' img, so only the changes to t and j matter in these branches.
                subg4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                subg4.DrawString("(", Me.fonttype1, Brushes.Black, -7, 0)
                t = t + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                subg4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                subg4.DrawString(")", Me.fonttype1, Brushes.Black, -4, 0)
                t = t + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then '{
                subg4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                subg4.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                t = t + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                subg4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                subg4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                t = t + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                t1 = st.IndexOf("&")
                s1 = Strings.Left(st, t1)
                s2 = ""
                For k = 1 To s1.Length + 2
                    s2 = s2 + " "
                Next
                st = st.Remove(0, t1) + s2
                t = t + 19
                j = j + 1
                s3 = s1
                For k = 1 To s1.Length
                    ' The advances inside a root match gyou2: 19 px for the √, then 18, 10, 15 or
                    ' 23 px per character depending on its class.
                    If Strings.Left(s3, 1) >= "a" And Strings.Left(s3, i) < "{" Then
                        If Strings.Left(s3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            t = t + 18
                        Else
                            t = t + 18
                        End If
                        j = j + 1
                    ElseIf Strings.Left(s3, 1) = "^" Then ' 2乗
                        t = t + 10
                        j = j + 1
                    ElseIf Strings.Left(s3, 1) >= "'" And Strings.Left(s3, 1) < ":" Then
                        t = t + 15
                        j = j + 1
                    Else
                        t = t + 23
                        j = j + 1
                    End If

                    s3 = s3.Remove(0, 1)
                Next
            ElseIf Strings.Left(st, 1) = "@" Then ' _
                st = st.Remove(0, 1) + "   "
                t1 = st.IndexOf("@")
                s1 = Strings.Left(st, t1)
                s2 = ""
                For k = 1 To s1.Length + 2
                    s2 = s2 + " "
                Next
                st = st.Remove(0, t1) + s2
                t = t + s1.Length * 16
                j = j + s1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then ' _
                st = st.Remove(0, 1) + "   "
                t1 = st.IndexOf("¢")
                s1 = Strings.Left(st, t1)
                s2 = ""
                For k = 1 To s1.Length + 2
                    s2 = s2 + " "
                Next
                st = st.Remove(0, t1) + s2

                If s1.Length = 2 Then
                Else
                End If
                t = t + s1.Length * 16
                j = j + s1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                t = t + 17
                j = j + 1
            ElseIf Strings.Left(st, 1) = "^" Then ' 2乗
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then ' 2乗
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then ' 3乗
                t = t + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                t1 = st.IndexOf("/")
                s1 = Strings.Left(st, t1)
                st = st.Remove(0, t1 + 1) + "                   　  "
                t1 = st.IndexOf("#")
                s2 = Strings.Left(st, t1)
                st = st.Remove(0, t1) + "                    　 "

                t = t + 2
                If s1 = "0" Then

                    t = t + 15
                    j = j + 1
                ElseIf s2 = "1" Then

                    t = t + s1.Length * 15
                    j = j + s1.ToString.Length
                ElseIf s1.ToString.Length < s2.ToString.Length Then

                    kankaku = (s2.ToString.Length - s1.ToString.Length) * 7
                    ' Inside fractions, tt2, kanakazu and totttt start from xx, but none of them
                    ' feeds into t. The fraction's contribution is only the final advance, which
                    ' is why the result does not depend on position.
                    tt2 = xx + t + 5
                    j2 = 0
                    kanakazu = 0
                    kanakazu2 = 0
                    t2 = 0
                    totttt = 0
                    For k = 0 To s1.Length - 1
                        If s1.Substring(k, 1) = "√" Then

                            kanakazu = tt2 + 15 + 5
                            tt2 = tt2 + 15 + 2
                            j2 = 6
                            kanakazu2 = 2
                            t3 = tt2
                            tt1 = s1.Length - s1.IndexOf("√")
                        ElseIf s1.Substring(k, 1) = "Æ" Then

                            tt2 = tt2 + 14
                        ElseIf s1.Substring(k, 1) = "^" Then ' 2乗

                            tt2 = tt2 + 10
                        ElseIf s1.Substring(k, 1) >= "a" And s1.Substring(k, 1) <= "z" Then
                            tt2 = tt2 + 14
                        Else
                            tt2 = tt2 + 14
                        End If
                        If j2 = 6 Then
                            If s1.Substring(k, 1) = "+" Or s1.Substring(k, 1) = "-" Then
                                totttt = tt2 + 5 - 14
                            End If
                        End If
                    Next
                    If s1.IndexOf("√") > 0 Then
                    End If
                    For k = 0 To s2.Length - 1
                        If s2.Substring(k, 1) >= "a" And s2.Substring(k, 1) <= "z" Then

                        ElseIf s2.Substring(k, 1) = "^" Then ' 2乗

                        ElseIf s2.Substring(k, 1) = "ß" Then
                            rubi = True

                        ElseIf s2.Substring(k, 1) = "á" Then
                            rubi = True

                        Else
                            If rubi = False Then
                            Else
                            End If
                        End If
                    Next
                    tttt = s2.ToString.Length * 13 + 5

                    ' This advance must stay equal to gyou2's, tttt + 12 for a longer denominator,
                    ' so that an "=" after a fraction is measured correctly.
                    t = t + tttt + 7 + 5
                    j = j + s2.ToString.Length + 1
                Else
                    kankaku = (s1.ToString.Length - s2.ToString.Length) * 7
                    tt2 = xx + t + 5
                    j2 = 0
                    kanakazu = 0
                    kanakazu2 = 0
                    t2 = 0
                    totttt = 0
                    For k = 0 To s1.Length - 1
                        If s1.Substring(k, 1) = "√" Then

                            kanakazu = tt2 + 15 + 5
                            tt2 = tt2 + 15 + 2
                            j2 = 6
                            kanakazu2 = 2
                        ElseIf s1.Substring(k, 1) = "Æ" Then

                            tt2 = tt2 + 14
                        ElseIf s1.Substring(k, 1) = "^" Then ' 2乗

                            tt2 = tt2 + 10
                        ElseIf s1.Substring(k, 1) >= "a" And s1.Substring(k, 1) <= "z" Then
                            tt2 = tt2 + 14
                        Else
                            tt2 = tt2 + 14
                        End If
                        If j2 = 6 Then
                            If s1.Substring(k, 1) = "+" Or s1.Substring(k, 1) = "-" Then
                                totttt = tt2 + 5 - 14
                            End If
                        End If
                    Next

                    If j2 = 6 Then
                        t2 = tt2 + 5
                        If t2 > totttt And totttt > 0 Then

                        Else

                        End If

                    End If
                    For k = 0 To s2.Length - 1
                        If s2.Substring(k, 1) >= "a" And s2.Substring(k, 1) <= "z" Then

                        ElseIf s2.Substring(k, 1) = "^" Then ' 2乗

                        ElseIf s2.Substring(k, 1) = "ß" Then
                            rubi = True

                        ElseIf s2.Substring(k, 1) = "á" Then
                            rubi = True

                        Else
                            If rubi = False Then
                            Else
                            End If

                        End If
                    Next

                    tttt = s1.ToString.Length * 14 + 5

                    t = t + tttt + 7 + 5 + j2 - 5
                    j = j + s1.ToString.Length + 1
                End If
            Else

                If Strings.Left(st, 1).Length = Me.LenB(Strings.Left(st, 1)) Then
                    t = t + 14
                    j = j + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        t = t + 12
                    Else
                        t = t + 28
                    End If
                    j = j + 2
                End If
            End If
            ' Wrapping uses su just as gyou2 does, so callers must pass the same su they draw the
            ' line with, or the returned offset can refer to a different line.
            If j >= su * 2 Or t > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                tt1 = t
                j = 0

                yy = yy + tt
                t = 0
            End If

            st = st.Remove(0, 1)
        Next
        subg4.Dispose()
        subimg4.Dispose()
    End Function

    Private Sub Form92_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The Form91 default instance supplies the font choice, the arrays and every option read
        ' below, so it must already hold them when this form loads. RadioButton1 switches all four
        ' fonttype fields to the bold set.
        If Form91.RadioButton1.Checked = True Then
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
        Dim t, t1 As Integer
        Dim s As String
        Dim i, j As Integer
        Dim c, c1, c2, ca, ss, a1, a2, a3, b1, b2, b3 As String
        Dim b, jj As Integer
        Dim d, d1, d2, d3, d4, d5 As String
        ' Indices 0 to 100 are copied for each array; the answer layouts read up to monstkota(30).
        For jj = 0 To 100
            mondai(jj) = Form91.mondai(jj)
            moniti(jj) = Form91.moniti(jj)
            monstkota(jj) = Form91.monstkota(jj)
            monkotas(jj) = Form91.monkotas(jj)
        Next

        ' White background over the whole bitmap; everything after this is drawn on top of it.
        g.FillRectangle(Brushes.White, 0, 0, Me.img.Width, Me.img.Height)
        ' RadioButton40 chooses a title made of a fixed prefix and TextBox1, drawn at x 190;
        ' otherwise TextBox2 is drawn at x 100. The answer half repeats the title 1040 px lower
        ' with a suffix appended.
        If Form91.RadioButton40.Checked = True Then

            g.DrawString("小テスト" & Form91.TextBox1.Text, Me.fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form91.TextBox2.Text, Me.fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds a 550 by 60 box at (740, 30) holding a label for the student's class
        ' and name; the answer half gets the same box.
        If Form91.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(Me.pen1b, 740, 30, 550, 60)
        End If
        ' Vertical offset of the answer half, added to every y there. It is reset to 0 and to 1040
        ' at several points below, so each block depends on the value that the blocks before it
        ' left.
        Dim moji As Integer
        moji = 1040
        ' Answer x offset for layout 1, taken from moniti(10): 400 for 2, 300 for 3 and 350
        ' otherwise. Layouts 2 and 22 replace it with 70, and so does moniti(10) = 6 inside layout
        ' 1.
        b = 350
        If moniti(10) = 2 Then
            b = 400

        End If
        If moniti(10) = 3 Then
            b = 300
        End If
        If moniti(10) = 4 Then
            b = 350
        End If
        If Form91.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form91.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + moji)
        Else
            g.DrawString(Form91.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + moji)
        End If
        If Form91.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + moji)
            g.DrawRectangle(Me.pen1b, 740, 30 + moji, 550, 60)
        End If

        ' Problems sit in two columns: odd i at x 0 and y 75*(i+1), even i at x 650 and y 75*i.
        ' Problems 1 and 2 therefore share y 150, and 9 and 10 share y 750. Labels use full-width
        ' digits, except problem 10, which gets a half-width "(10)".
        If moniti(1) = 1 Then

            ' The heading uses su 20, so it wraps at 40 columns or 540 px. The problems use su 30
            ' in the question half and su 35 in the answer half.
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 9
                If i Mod 2 = 0 Then
                    gyou2(650, 75 * i, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")" & "  " & mondai(i), 30)
                Else
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")" & "  " & mondai(i), 30)
                End If
            Next
            gyou2(650, 750, "(10)" & "  " & mondai(10), 30)
        End If

        ' Layout 1 answer half: under each problem, up to three answer lines are drawn at x + b,
        ' each prefixed with "=". The first sits on the problem's own row and the others 50 and
        ' 100 px lower. With moniti(10) = 6, b becomes 70 and only two answers are drawn, 50 and
        ' 100 px below the problem.
        If moniti(1) = 1 Then
            gyou2(0, 90 + moji, mondai(0), 20)

            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 750 + moji, "(10)" & "  " & mondai(10), 35)
                    Else
                        gyou2(650, 75 * i + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")" & "  " & mondai(i), 35)
                    End If
                    If moniti(10) = 6 Then
                        b = 70
                        ' This reads as (monstkota(i) = "") = False, so empty entries are skipped.
                        ' In VB a Nothing string also compares equal to "", so unset entries are
                        ' skipped as well.
                        If monstkota(i) = "" = False Then
                            gyou2(b + 650, 75 * i + moji + 50, "=" & monstkota(i), 35)
                        End If
                        If monstkota(i + 10) = "" = False Then
                            gyou2(b + 650, 75 * i + moji + 100, "=" & monstkota(i + 10), 35)
                        End If
                    Else
                        If monstkota(i) = "" = False Then
                            gyou2(b + 650, 75 * i + moji, "=" & monstkota(i), 35)
                        End If
                        If monstkota(i + 10) = "" = False Then
                            gyou2(b + 650, 75 * i + moji + 50, "=" & monstkota(i + 10), 35)
                        End If
                        If monstkota(i + 20) = "" = False Then
                            gyou2(b + 650, 75 * i + moji + 100, "=" & monstkota(i + 20), 35)
                        End If
                    End If
                Else
                    gyou2(0, 75 * i + 75 + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")" & "  " & mondai(i), 35)
                    If moniti(10) = 6 Then
                        b = 70
                        If monstkota(i) = "" = False Then
                            gyou2(b, 75 * i + 75 + moji + 50, "=" & monstkota(i), 35)
                        End If
                        If monstkota(i + 10) = "" = False Then
                            gyou2(b, 75 * i + 75 + moji + 100, "=" & monstkota(i + 10), 35)
                        End If
                    Else
                        If monstkota(i) = "" = False Then
                            gyou2(b, 75 * i + 75 + moji, "=" & monstkota(i), 35)
                        End If
                        If monstkota(i + 10) = "" = False Then
                            gyou2(b, 75 * i + 75 + moji + 50, "=" & monstkota(i + 10), 35)
                        End If
                        If monstkota(i + 20) = "" = False Then
                            gyou2(b, 75 * i + 75 + moji + 100, "=" & monstkota(i + 20), 35)
                        End If
                    End If
                End If

            Next
        End If

        If moniti(1) = 2 Then

            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 9
                If i Mod 2 = 0 Then
                    gyou2(650, 75 * i, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")" & "  " & mondai(i), 30)
                Else
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")" & "  " & mondai(i), 30)
                End If
            Next
            gyou2(650, 750, "(10)" & "  " & mondai(10), 30)
        End If

        If moniti(1) = 2 Then
            b = 70
            gyou2(0, 90 + moji, mondai(0), 20)
            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 750 + moji, "(10)" & "  " & mondai(10), 35)
                    Else
                        gyou2(650, 75 * i + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")" & "  " & mondai(i), 35)
                    End If
                    If monstkota(i) = "" = False Then
                        gyou2(b + 650, 75 * i + moji + 37, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) = "" = False Then
                        gyou2(b + 650, 75 * i + moji + 74, "=" & monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) = "" = False Then
                        gyou2(b + 650, 75 * i + moji + 111, "=" & monstkota(i + 20), 35)
                    End If
                Else
                    gyou2(0, 75 * i + 75 + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")" & "  " & mondai(i), 35)

                    If monstkota(i) = "" = False Then
                        gyou2(b, 75 * i + 75 + moji + 37, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) = "" = False Then
                        gyou2(b, 75 * i + 75 + moji + 74, "=" & monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) = "" = False Then
                        gyou2(b, 75 * i + 75 + moji + 111, "=" & monstkota(i + 20), 35)
                    End If
                End If

            Next
        End If

        If moniti(1) = 22 Then

            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 9
                If i Mod 2 = 0 Then
                    gyou2(650, 75 * i, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")" & "  " & mondai(i), 30)
                Else
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")" & "  " & mondai(i), 30)
                End If
            Next
            gyou2(650, 750, "(10)" & "  " & mondai(10), 30)
        End If

        ' Layout 22 is layout 2 with two answer lines, 50 and 100 px below the problem, and no
        ' third line.
        If moniti(1) = 22 Then
            b = 70
            gyou2(0, 90 + moji, mondai(0), 20)
            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 750 + moji, "(10)" & "  " & mondai(10), 35)
                    Else
                        gyou2(650, 75 * i + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")" & "  " & mondai(i), 35)
                    End If
                    If monstkota(i) = "" = False Then
                        gyou2(b + 650, 75 * i + moji + 50, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) = "" = False Then
                        gyou2(b + 650, 75 * i + moji + 100, "=" & monstkota(i + 10), 35)
                    End If
                Else
                    gyou2(0, 75 * i + 75 + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")" & "  " & mondai(i), 35)
                    If monstkota(i) = "" = False Then
                        gyou2(b, 75 * i + 75 + moji + 50, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) = "" = False Then
                        gyou2(b, 75 * i + 75 + moji + 100, "=" & monstkota(i + 10), 35)
                    End If
                End If
            Next
        End If

        ' Extra rule length for layout 4: 30 px when moniti(10) is 3, otherwise none.
        If moniti(10) = 3 Then
            t = 30
        Else
            t = 0
        End If
        ' Layout 4 splits mondai(i) at its first two backslashes into c, c2 and ca. c is drawn at
        ' the top, ca 30 px under it, c2 40 px to the left of ca, and a rule 72 px below the top,
        ' each part with su 15. Every problem string needs two backslashes; with fewer, IndexOf
        ' gives -1 and Substring throws.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 10
                c = ""
                c2 = ""
                ca = ""
                ss = mondai(i)
                t1 = ss.IndexOf("\")
                c = ss.Substring(0, t1)
                ss = ss.Substring(t1 + 1)
                t1 = ss.IndexOf("\")
                c2 = ss.Substring(0, t1)
                ca = ss.Substring(t1 + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        ' Problem 10's label is built from i.ToString(), so its digits stay
                        ' half-width.
                        gyou2(650, 75 * i, "(" & i.ToString() & ")", 30)
                    Else
                        gyou2(650, 75 * i, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 30)
                    End If
                    gyou2(750, 75 * i + 30, c2, 15)
                    gyou2(790, 75 * i, c, 15)
                    gyou2(790, 75 * i + 30, ca, 15)
                    g.DrawLine(Me.pen1b, 750, 75 * i + 72, 930 + t, 75 * i + 72)

                Else
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 30)
                    gyou2(100, 75 * i + 75 + 30, c2, 15)
                    gyou2(140, 75 * i + 75, c, 15)
                    gyou2(140, 75 * i + 75 + 30, ca, 15)
                    g.DrawLine(Me.pen1b, 100, 75 * i + 75 + 72, 280 + t, 75 * i + 75 + 72)

                End If
            Next
        End If
        ' b stays 0 from here on unless the moniti checks further down change it. Layout 4's
        ' answer half and layouts 5 to 9 add b to their x positions.
        b = 0
        If moniti(1) = 4 Then
            gyou2(0, 90 + moji, mondai(0), 20)
            For i = 1 To 10
                c = ""
                c2 = ""
                ca = ""
                ss = mondai(i)
                t1 = ss.IndexOf("\")
                c = ss.Substring(0, t1)
                ss = ss.Substring(t1 + 1)
                t1 = ss.IndexOf("\")
                c2 = ss.Substring(0, t1)
                ca = ss.Substring(t1 + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i + moji, "(" & i.ToString() & ")", 30)
                    Else
                        gyou2(650, 75 * i + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 30)
                    End If
                    gyou2(750 + b, 75 * i + 30 + moji, c2, 15)
                    gyou2(750 + b + 40, 75 * i + moji, c, 15)
                    gyou2(750 + b + 40, 75 * i + 30 + moji, ca, 15)
                    g.DrawLine(Me.pen1b, 650 + b + 100, 75 * i + 72 + moji, 650 + b + 100 + 180 + t, 75 * i + 72 + moji)
                    ' Only the answer half adds monkotas(i), just below the rule.
                    gyou2(750 + b + 40, 75 * i + 60 + moji, monkotas(i), 15)

                Else
                    gyou2(0 + b, 75 * i + 75 + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 30)
                    gyou2(100 + b, 75 * i + 75 + 30 + moji, c2, 15)
                    gyou2(100 + b + 40, 75 * i + 75 + moji, c, 15)
                    gyou2(100 + b + 40, 75 * i + 75 + 30 + moji, ca, 15)
                    g.DrawLine(Me.pen1b, 100 + b, 75 * i + 75 + 72 + moji, 280 + b + t, 75 * i + 75 + 72 + moji)
                    gyou2(140 + b, 75 * i + 75 + 60 + moji, monkotas(i), 15)
                End If
            Next
        End If

        ' Starting values for layout 3's alignment: t1 holds the first answer line's "=" offset,
        ' and j is overwritten with each later line's offset.
        t1 = 0
        j = 20
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 9
                If i Mod 2 = 0 Then
                    gyou2(650, 75 * i, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")" & "  " & mondai(i), 30)
                Else
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")" & "  " & mondai(i), 30)
                End If
            Next
            gyou2(650, 750, "(10)" & "  " & mondai(10), 30)
        End If
        ' Layout 3 answers start at x 300, but moniti(2) = 2 or 3 sets b to 350 or 420. Those two
        ' checks run whatever moniti(1) is, so they also move layouts 5 to 9.
        moji = 1040
        If moniti(1) = 3 Then
            b = 300
        End If
        If moniti(2) = 2 Then
            b = 350
        End If
        If moniti(2) = 3 Then
            b = 420
        End If
        ' Layout 3 answer lines contain their own "=" and are aligned on it. The first line is
        ' drawn at b, and GyouIti gives its offset t1; each later line is measured for its own
        ' offset j and drawn at b + t1 - j. Example: "x=3" gives t1 = 15 and "2x+1=3" gives j =
        ' 14+15+14+14 = 57, so the second line starts 42 px left and its "=" also lands at b + 15.
        If moniti(1) = 3 Then
            gyou2(0, 90 + moji, mondai(0), 20)
            For i = 1 To 9
                If i Mod 2 = 0 Then
                    gyou2(650, 75 * i + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")" & "  " & mondai(i), 35)
                    ' When monstkota(i) is empty, t1 keeps the previous problem's value (0 for the
                    ' first), and the later lines align to that.
                    If monstkota(i) = "" = False Then
                        gyou2(b + 650, 75 * i + moji, monstkota(i), 35)
                        t1 = GyouIti(b + 650, 75 * i + moji, monstkota(i), 35)
                    End If
                    If monstkota(i + 10) = "" = False Then
                        j = GyouIti(b + 650, 75 * i + moji, monstkota(i + 10), 35)
                        gyou2(b + 650 + t1 - j, 75 * i + moji + 50, monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) = "" = False Then
                        j = GyouIti(b + 650, 75 * i + moji, monstkota(i + 20), 35)
                        gyou2(b + 650 + t1 - j, 75 * i + moji + 100, monstkota(i + 20), 35)
                    End If
                Else
                    gyou2(0, 75 * i + 75 + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")" & "  " & mondai(i), 35)
                    If monstkota(i) = "" = False Then
                        gyou2(b, 75 * i + 75 + moji, monstkota(i), 35)
                        t1 = GyouIti(b, 75 * i + moji, monstkota(i), 35)
                    End If
                    If monstkota(i + 10) = "" = False Then
                        j = GyouIti(b, 75 * i + moji, monstkota(i + 10), 35)
                        gyou2(b + t1 - j, 75 * i + 75 + moji + 50, monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) = "" = False Then
                        j = GyouIti(b, 75 * i + moji, monstkota(i + 20), 35)
                        gyou2(b + t1 - j, 75 * i + 75 + moji + 100, monstkota(i + 20), 35)
                    End If
                End If
            Next
            ' The loop stops at 9, so problem 10 is drawn here at y 750 in the answer half. Its
            ' offsets are measured with y 375 + moji, which does not change them.
            gyou2(650, 750 + moji, "(10)" & "  " & mondai(10), 35)
            If monstkota(10) = "" = False Then
                t1 = GyouIti(b + 650, 375 + moji, monstkota(10), 35)
                gyou2(b + 650, 750 + moji, monstkota(10), 35)
            End If
            If monstkota(20) = "" = False Then
                j = GyouIti(b + 650, 375 + moji, monstkota(20), 35)
                gyou2(b + 650 + t1 - j, 750 + moji + 50, monstkota(20), 35)
            End If
            If monstkota(30) = "" = False Then
                j = GyouIti(b + 650, 375 + moji, monstkota(30), 35)
                gyou2(b + 650 + t1 - j, 750 + moji + 100, monstkota(30), 35)
            End If

        End If

        moji = 0
        ' Layouts 5 to 9 split mondai(i) at one backslash into c and d, drawn 55 px apart with a
        ' 150 px brace from gkakko to their left. The answer half adds worked lines to the right.
        ' The heading uses su 25.
        If moniti(1) = 5 Then

            gyou2(0, 90 + moji, mondai(0), 25)
            For i = 1 To 10
                s = mondai(i)
                t1 = s.IndexOf("\")
                c = s.Substring(0, t1)
                d = s.Substring(t1 + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i + moji, "(10)", 35)
                    Else
                        gyou2(650, 75 * i + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    End If
                    gkakko(650 + 70, 75 * i + moji + 10, 150)
                    gyou2(86 + b + 650, 75 * i + moji, c, 20)
                    gyou2(86 + b + 650, 75 * i + moji + 55, d, 20)
                Else
                    gyou2(0, 75 * i + 75 + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    gkakko(70, 75 * i + 75 + moji + 10, 150)
                    gyou2(86 + b, 75 * i + 75 + moji, c, 20)
                    gyou2(86 + b, 75 * i + 75 + moji + 55, d, 20)
                End If
            Next
            moji = 1040
            gyou2(0, 90 + moji, mondai(0), 25)
            For i = 1 To 10
                s = mondai(i)
                t1 = s.IndexOf("\")
                c = s.Substring(0, t1)
                d = s.Substring(t1 + 1)
                ' monkotas(i) must hold one backslash. Its two parts are printed as "c1,c2" 110 px
                ' below the problem, at x + 400 from the brace column.
                s = monkotas(i)
                t1 = s.IndexOf("\")
                c1 = s.Substring(0, t1)
                c2 = s.Substring(t1 + 1)
                ' monstkota(i) must hold four backslashes, giving a1, b1, a2, b2 and b3 in that
                ' order; fewer makes Substring throw. a1 is drawn over a2 with b1 20 px left of
                ' a2, then a rule 70 px down from +200 to +400, b2 under it, and monstkota(i+10)
                ' below that.
                s = monstkota(i)
                t1 = s.IndexOf("\")
                a1 = s.Substring(0, t1)
                s = s.Substring(t1 + 1)
                t1 = s.IndexOf("\")
                b1 = s.Substring(0, t1)
                s = s.Substring(t1 + 1)
                t1 = s.IndexOf("\")
                a2 = s.Substring(0, t1)
                s = s.Substring(t1 + 1)
                t1 = s.IndexOf("\")
                b2 = s.Substring(0, t1)
                b3 = s.Substring(t1 + 1)

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i + moji, "(10)", 35)
                    Else
                        gyou2(650, 75 * i + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    End If
                    gkakko(650 + 70, 75 * i + moji + 10, 150)
                    gyou2(86 + b + 650, 75 * i + moji, c, 20)
                    gyou2(86 + b + 650, 75 * i + moji + 55, d, 20)
                    gyou2(86 + b + 650 + 400, 75 * i + moji + 110, c1 + "," + c2, 20)
                    gyou2(86 + b + 650 + 220, 75 * i + moji, a1, 20)
                    gyou2(86 + b + 650 + 220, 75 * i + moji + 30, a2, 20)
                    gyou2(86 + b + 650 + 200, 75 * i + moji + 30, b1, 20)
                    ' b3 is appended after three spaces unless it equals b2 with surrounding
                    ' spaces trimmed.
                    If b2.Trim() = b3 Then
                        gyou2(86 + b + 650 + 220, 75 * i + moji + 60, b2, 20)

                    Else
                        gyou2(86 + b + 650 + 220, 75 * i + moji + 60, b2 & "   " & b3, 20)
                    End If

                    gyou2(86 + b + 650 + 220, 75 * i + moji + 90, monstkota(i + 10), 20)
                    g.DrawLine(Me.pen1b, 86 + b + 650 + 200, 75 * i + moji + 70, 86 + b + 650 + 400, 75 * i + moji + 70)
                Else
                    gyou2(0, 75 * i + 75 + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    gkakko(70, 75 * i + 75 + moji + 10, 150)
                    gyou2(86 + b, 75 * i + 75 + moji, c, 20)
                    gyou2(86 + b, 75 * i + 75 + moji + 55, d, 20)
                    gyou2(86 + b + 400, 75 * i + 75 + moji + 110, c1 + "," + c2, 20)
                    gyou2(86 + b + 220, 75 * i + 75 + moji, a1, 20)
                    gyou2(86 + b + 220, 75 * i + 75 + moji + 30, a2, 20)
                    gyou2(86 + b + 200, 75 * i + 75 + moji + 30, b1, 20)
                    If b2.Trim() = b3 Then
                        gyou2(86 + b + 220, 75 * i + 75 + moji + 60, b2, 20)

                    Else
                        gyou2(86 + b + 220, 75 * i + 75 + moji + 60, b2 & "   " & b3, 20)
                    End If

                    gyou2(86 + b + 220, 75 * i + 75 + moji + 90, monstkota(i + 10), 20)
                    g.DrawLine(Me.pen1b, 86 + b + 200, 75 * i + 75 + moji + 70, 86 + b + 400, 75 * i + 75 + moji + 70)
                End If
            Next
        End If

        ' The question halves of layouts 6 and 8 start from this reset. Layout 8 has no reset of
        ' its own before its question half and relies on this one.
        moji = 0
        If moniti(1) = 6 Then

            gyou2(0, 90 + moji, mondai(0), 25)
            For i = 1 To 10
                s = mondai(i)
                t1 = s.IndexOf("\")
                c = s.Substring(0, t1)
                d = s.Substring(t1 + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i + moji, "(10)", 35)
                    Else
                        gyou2(650, 75 * i + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    End If
                    gkakko(650 + 70, 75 * i + moji + 10, 150)
                    gyou2(86 + b + 650, 75 * i + moji, c, 20)
                    gyou2(86 + b + 650, 75 * i + moji + 55, d, 20)

                Else
                    gyou2(0, 75 * i + 75 + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    gkakko(70, 75 * i + 75 + moji + 10, 150)
                    gyou2(86 + b, 75 * i + 75 + moji, c, 20)
                    gyou2(86 + b, 75 * i + 75 + moji + 55, d, 20)
                End If
            Next
            moji = 1040
            gyou2(0, 90 + moji, mondai(0), 25)
            For i = 1 To 10
                s = mondai(i)
                t1 = s.IndexOf("\")
                c = s.Substring(0, t1)
                d = s.Substring(t1 + 1)
                s = monkotas(i)
                t1 = s.IndexOf("\")
                c1 = s.Substring(0, t1)
                c2 = s.Substring(t1 + 1)
                ' Layout 6 needs two backslashes in monstkota(i), giving a1, a2 and b2. a2 and b2
                ' are shifted by t - t1 so that their "=" signs fall under a1's.
                s = monstkota(i)
                t1 = s.IndexOf("\")
                a1 = s.Substring(0, t1)
                s = s.Substring(t1 + 1)
                t1 = s.IndexOf("\")
                a2 = s.Substring(0, t1)
                b2 = s.Substring(t1 + 1)

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i + moji, "(10)", 35)
                    Else
                        gyou2(650, 75 * i + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    End If
                    gkakko(650 + 70, 75 * i + moji + 10, 150)
                    gyou2(86 + b + 650, 75 * i + moji, c, 20)
                    gyou2(86 + b + 650, 75 * i + moji + 55, d, 20)
                    gyou2(86 + b + 650 + 400, 75 * i + moji + 110, c1 + "," + c2, 20)
                    gyou2(86 + b + 650 + 220, 75 * i + moji, a1, 20)
                    ' The offsets are measured with su 20, as the lines are drawn.
                    t = GyouIti(86 + b + 650 + 220, 75 * i + moji, a1, 20)
                    t1 = GyouIti(86 + b + 650 + 220, 75 * i + moji, a2, 20)

                    gyou2(86 + b + 650 + 220 + t - t1, 75 * i + moji + 30, a2, 20)
                    t1 = GyouIti(86 + b + 650 + 220, 75 * i + moji + 60, b2, 20)

                    gyou2(86 + b + 650 + 220 + t - t1, 75 * i + moji + 60, b2, 20)

                    gyou2(86 + b + 650 + 220, 75 * i + moji + 90, monstkota(i + 10), 20)

                Else
                    gyou2(0, 75 * i + 75 + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    gkakko(70, 75 * i + 75 + moji + 10, 150)
                    gyou2(86 + b, 75 * i + 75 + moji, c, 20)
                    gyou2(86 + b, 75 * i + 75 + moji + 55, d, 20)
                    gyou2(86 + b + 400, 75 * i + 75 + moji + 110, c1 + "," + c2, 20)
                    gyou2(86 + b + 220, 75 * i + 75 + moji, a1, 20)
                    ' The y passed to GyouIti differs from the drawn line's y, which leaves the
                    ' returned offsets unchanged.
                    t = GyouIti(86 + b + 220, 75 * i + moji, a1, 20)
                    t1 = GyouIti(86 + b + 220, 75 * i + 75 + moji + 30, a2, 20)

                    gyou2(86 + b + 220 + t - t1, 75 * i + 75 + moji + 30, a2, 20)
                    t1 = GyouIti(86 + b + 220, 75 * i + 75 + moji + 60, b2, 20)

                    gyou2(86 + b + 220 + t - t1, 75 * i + 75 + moji + 60, b2, 20)
                    gyou2(86 + b + 220, 75 * i + 75 + moji + 90, monstkota(i + 10), 20)
                End If
            Next
        End If

        If moniti(1) = 7 Then
            moji = 0
            gyou2(0, 90 + moji, mondai(0), 25)
            For i = 1 To 10
                s = mondai(i)
                t1 = s.IndexOf("\")
                c = s.Substring(0, t1)
                d = s.Substring(t1 + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i + moji, "(10)", 35)
                    Else
                        gyou2(650, 75 * i + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    End If
                    gkakko(650 + 70, 75 * i + moji + 10, 150)
                    gyou2(86 + b + 650, 75 * i + moji, c, 20)
                    gyou2(86 + b + 650, 75 * i + moji + 55, d, 20)

                Else
                    gyou2(0, 75 * i + 75 + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    gkakko(70, 75 * i + 75 + moji + 10, 150)
                    gyou2(86 + b, 75 * i + 75 + moji, c, 20)
                    gyou2(86 + b, 75 * i + 75 + moji + 55, d, 20)
                End If
            Next
            moji = 1040
            gyou2(0, 90 + moji, mondai(0), 25)
            For i = 1 To 10
                s = mondai(i)
                t1 = s.IndexOf("\")
                c = s.Substring(0, t1)
                d = s.Substring(t1 + 1)
                s = monkotas(i)
                t1 = s.IndexOf("\")
                c1 = s.Substring(0, t1)
                c2 = s.Substring(t1 + 1)
                ' Layout 7 parses monstkota(i) and monstkota(i+10) into five parts each, so both
                ' entries need four backslashes or Substring throws.
                s = monstkota(i)
                t1 = s.IndexOf("\")
                a1 = s.Substring(0, t1)
                s = s.Substring(t1 + 1)
                t1 = s.IndexOf("\")
                a2 = s.Substring(0, t1)
                s = s.Substring(t1 + 1)
                t1 = s.IndexOf("\")
                b1 = s.Substring(0, t1)
                s = s.Substring(t1 + 1)
                t1 = s.IndexOf("\")
                b2 = s.Substring(0, t1)
                b3 = s.Substring(t1 + 1)
                s = monstkota(i + 10)
                t1 = s.IndexOf("\")
                d1 = s.Substring(0, t1)
                s = s.Substring(t1 + 1)
                t1 = s.IndexOf("\")
                d2 = s.Substring(0, t1)
                s = s.Substring(t1 + 1)
                t1 = s.IndexOf("\")
                d3 = s.Substring(0, t1)
                s = s.Substring(t1 + 1)
                t1 = s.IndexOf("\")
                d4 = s.Substring(0, t1)
                d5 = s.Substring(t1 + 1)

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i + moji, "(10)", 35)
                    Else
                        gyou2(650, 75 * i + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    End If
                    gkakko(650 + 70, 75 * i + moji + 10, 150)
                    gyou2(86 + b + 650, 75 * i + moji, c, 20)
                    gyou2(86 + b + 650, 75 * i + moji + 55, d, 20)
                    ' Here "c1,c2" goes 50 px further left than in layout 5, at +350. The worked
                    ' lines keep layout 5's places: +220, with b1 at +200 and the rule from +200
                    ' to +400.
                    gyou2(86 + b + 650 + 350, 75 * i + moji + 110, c1 + "," + c2, 20)
                    gyou2(86 + b + 650 + 220, 75 * i + moji, a1, 20)
                    gyou2(86 + b + 650 + 220, 75 * i + moji + 30, a2, 20)
                    gyou2(86 + b + 650 + 200, 75 * i + moji + 30, b1, 20)
                    gyou2(86 + b + 650 + 220, 75 * i + moji + 60, b2, 20)

                    g.DrawLine(Me.pen1b, 86 + b + 650 + 200, 75 * i + moji + 70, 86 + b + 650 + 400, 75 * i + moji + 70)
                Else
                    gyou2(0, 75 * i + 75 + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    gkakko(70, 75 * i + 75 + moji + 10, 150)
                    gyou2(86 + b, 75 * i + 75 + moji, c, 20)
                    gyou2(86 + b, 75 * i + 75 + moji + 55, d, 20)
                    gyou2(86 + b + 350, 75 * i + 75 + moji + 110, c1 + "," + c2, 20)
                    gyou2(86 + b + 220, 75 * i + 75 + moji, a1, 20)
                    gyou2(86 + b + 220, 75 * i + 75 + moji + 30, a2, 20)
                    gyou2(86 + b + 200, 75 * i + 75 + moji + 30, b1, 20)
                    gyou2(86 + b + 220, 75 * i + 75 + moji + 60, b2, 20)

                    g.DrawLine(Me.pen1b, 86 + b + 200, 75 * i + 75 + moji + 70, 86 + b + 400, 75 * i + 75 + moji + 70)
                End If
            Next
        End If

        If moniti(1) = 8 Then
            gyou2(0, 90 + moji, mondai(0), 25)
            For i = 1 To 10
                s = mondai(i)
                t1 = s.IndexOf("\")
                c = s.Substring(0, t1)
                d = s.Substring(t1 + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i + moji, "(10)", 35)
                    Else
                        gyou2(650, 75 * i + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    End If
                    gkakko(650 + 70, 75 * i + moji + 10, 150)
                    gyou2(86 + b + 650, 75 * i + moji, c, 20)
                    gyou2(86 + b + 650, 75 * i + moji + 55, d, 20)

                Else
                    gyou2(0, 75 * i + 75 + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    gkakko(70, 75 * i + 75 + moji + 10, 150)
                    gyou2(86 + b, 75 * i + 75 + moji, c, 20)
                    gyou2(86 + b, 75 * i + 75 + moji + 55, d, 20)
                End If
            Next
            moji = 1040
            gyou2(0, 90 + moji, mondai(0), 25)
            For i = 1 To 10
                s = mondai(i)
                t1 = s.IndexOf("\")
                c = s.Substring(0, t1)
                d = s.Substring(t1 + 1)
                s = monkotas(i)
                t1 = s.IndexOf("\")
                c1 = s.Substring(0, t1)
                c2 = s.Substring(t1 + 1)
                s = monstkota(i)
                t1 = s.IndexOf("\")
                a1 = s.Substring(0, t1)
                s = s.Substring(t1 + 1)
                t1 = s.IndexOf("\")
                a2 = s.Substring(0, t1)
                s = s.Substring(t1 + 1)
                t1 = s.IndexOf("\")
                b1 = s.Substring(0, t1)
                s = s.Substring(t1 + 1)
                t1 = s.IndexOf("\")
                b2 = s.Substring(0, t1)
                b3 = s.Substring(t1 + 1)
                s = monstkota(i + 10)
                t1 = s.IndexOf("\")
                d1 = s.Substring(0, t1)
                s = s.Substring(t1 + 1)
                t1 = s.IndexOf("\")
                d2 = s.Substring(0, t1)
                s = s.Substring(t1 + 1)
                t1 = s.IndexOf("\")
                d3 = s.Substring(0, t1)
                s = s.Substring(t1 + 1)
                t1 = s.IndexOf("\")
                d4 = s.Substring(0, t1)
                d5 = s.Substring(t1 + 1)

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i + moji, "(10)", 35)
                    Else
                        gyou2(650, 75 * i + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    End If
                    gkakko(650 + 70, 75 * i + moji + 10, 150)
                    gyou2(86 + b + 650, 75 * i + moji, c, 20)
                    gyou2(86 + b + 650, 75 * i + moji + 55, d, 20)
                    gyou2(86 + b + 650 + 350, 75 * i + moji + 110, c1 + "," + c2, 20)
                    gyou2(86 + b + 650 + 320, 75 * i + moji, a1, 20)
                    gyou2(86 + b + 650 + 320, 75 * i + moji + 30, a2, 20)
                    gyou2(86 + b + 650 + 300, 75 * i + moji + 30, b1, 20)
                    gyou2(86 + b + 650 + 320, 75 * i + moji + 60, b2, 20)

                    g.DrawLine(Me.pen1b, 86 + b + 650 + 300, 75 * i + moji + 70, 86 + b + 650 + 500, 75 * i + moji + 70)
                Else
                    gyou2(0, 75 * i + 75 + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    gkakko(70, 75 * i + 75 + moji + 10, 150)
                    gyou2(86 + b, 75 * i + 75 + moji, c, 20)
                    gyou2(86 + b, 75 * i + 75 + moji + 55, d, 20)
                    gyou2(86 + b + 350, 75 * i + 75 + moji + 110, c1 + "," + c2, 20)
                    gyou2(86 + b + 320, 75 * i + 75 + moji, a1, 20)
                    gyou2(86 + b + 320, 75 * i + 75 + moji + 30, a2, 20)
                    gyou2(86 + b + 300, 75 * i + 75 + moji + 30, b1, 20)
                    gyou2(86 + b + 320, 75 * i + 75 + moji + 60, b2, 20)

                    g.DrawLine(Me.pen1b, 86 + b + 300, 75 * i + 75 + moji + 70, 86 + b + 500, 75 * i + 75 + moji + 70)
                End If
            Next
        End If

        ' Layout 9 takes a1, a2 and b3 from monstkota(i), which needs two backslashes, b1 from
        ' monstkota(i+10) and a3 from monstkota(i+20). a2 and b3 are drawn 50 and 100 px down and
        ' aligned on a1's "=". b1 and "c1,c2" go at +350.
        If moniti(1) = 9 Then
            moji = 0
            gyou2(0, 90 + moji, mondai(0), 25)
            For i = 1 To 10
                s = mondai(i)
                t1 = s.IndexOf("\")
                c = s.Substring(0, t1)
                d = s.Substring(t1 + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i + moji, "(10)", 35)
                    Else
                        gyou2(650, 75 * i + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    End If
                    gkakko(650 + 70, 75 * i + moji + 10, 150)
                    gyou2(86 + b + 650, 75 * i + moji, c, 20)
                    gyou2(86 + b + 650, 75 * i + moji + 55, d, 20)

                Else
                    gyou2(0, 75 * i + 75 + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    gkakko(70, 75 * i + 75 + moji + 10, 150)
                    gyou2(86 + b, 75 * i + 75 + moji, c, 20)
                    gyou2(86 + b, 75 * i + 75 + moji + 55, d, 20)
                End If
            Next
            moji = 1040
            gyou2(0, 90 + moji, mondai(0), 20)
            For i = 1 To 10
                s = mondai(i)
                t1 = s.IndexOf("\")
                c = s.Substring(0, t1)
                d = s.Substring(t1 + 1)
                s = monkotas(i)
                t1 = s.IndexOf("\")
                c1 = s.Substring(0, t1)
                c2 = s.Substring(t1 + 1)
                s = monstkota(i)
                t1 = s.IndexOf("\")
                a1 = s.Substring(0, t1)
                s = s.Substring(t1 + 1)
                t1 = s.IndexOf("\")
                a2 = s.Substring(0, t1)
                b3 = s.Substring(t1 + 1)
                b1 = monstkota(i + 10)
                a3 = monstkota(i + 20)

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i + moji, "(10)", 35)
                    Else
                        gyou2(650, 75 * i + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    End If
                    gkakko(650 + 70, 75 * i + moji + 10, 150)
                    gyou2(86 + b + 650, 75 * i + moji, c, 20)
                    gyou2(86 + b + 650, 75 * i + moji + 55, d, 20)
                    gyou2(86 + b + 650 + 160, 75 * i + moji, a1, 20)
                    t = GyouIti(86 + b + 650 + 160, 75 * i + moji, a1, 20)
                    ' a1 is measured with su 20 and a2 with su 35, the same su each line is drawn
                    ' with, so the wrap points agree with the drawn text.
                    t1 = GyouIti(86 + b + 650 + 160, 75 * i + moji + 50, a2, 35)

                    gyou2(86 + b + 650 + t - t1 + 160, 75 * i + moji + 50, a2, 35)
                    t1 = GyouIti(86 + b + 650 + 160, 75 * i + moji + 100, b3, 35)
                    gyou2(86 + b + 650 + t - t1 + 160, 75 * i + moji + 100, b3, 35)

                    gyou2(86 + b + 650 + 350, 75 * i + moji + 50, b1, 35)
                    gyou2(86 + b + 650 + 350, 75 * i + moji + 100, c1 + "," + c2, 35)
                Else
                    gyou2(0, 75 * i + 75 + moji, "(" & StrConv(i.ToString(), VbStrConv.Wide) & ")", 35)
                    gkakko(70, 75 * i + 75 + moji + 10, 150)
                    gyou2(86 + b, 75 * i + 75 + moji, c, 20)
                    gyou2(86 + b, 75 * i + 75 + moji + 55, d, 20)
                    gyou2(86 + b + 160, 75 * i + 75 + moji, a1, 20)
                    t = GyouIti(86 + b + 160, 75 * i + 75 + moji, a1, 20)
                    t1 = GyouIti(86 + b + 160, 75 * i + 75 + moji + 50, a2, 35)
                    gyou2(86 + b + t - t1 + 160, 75 * i + 75 + moji + 50, a2, 35)
                    t1 = GyouIti(86 + b + 160, 75 * i + 75 + moji + 100, b3, 35)
                    gyou2(86 + b + t - t1 + 160, 75 * i + 75 + moji + 100, b3, 35)

                    gyou2(86 + b + 350, 75 * i + 75 + moji + 50, b1, 35)
                    gyou2(86 + b + 350, 75 * i + 75 + moji + 100, c1 + "," + c2, 35)
                End If
            Next
        End If

        ' PictureBox1.Image is only set here, so the print and clipboard handlers have an image
        ' only after Load has run to this point.
        Me.PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks a Yes/No question and, on Yes, places the shown image on the clipboard. Passing True
    ''' keeps the data available after the application exits. On No nothing happens.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        Dim ans As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If ans = DialogResult.Yes Then
            With Me.PictureBox1
                ' When no image is set, nothing is placed on the clipboard, but the confirmation
                ' message below still appears.
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With

            MessageBox.Show("クリックボードにコピーしました。")
        End If


    End Sub
End Class
