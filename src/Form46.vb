''' <summary>
''' Draws a quiz sheet and its answer sheet into one 1310×1940 bitmap, shows it in PictureBox1, and
''' lets the user print it or copy it to the clipboard. On load the form copies problem strings and
''' layout codes from Form41 and picks a regular or bold font set from a Form41 radio button. It
''' then places six problems at fixed coordinates by calling gyou2, once in the top half and once
''' 1040 px lower with answers added. gyou2 reads a marked-up string one character at a time, draws
''' it through the shared Graphics g and wraps lines; gyou23 does the same onto the smaller img3
''' through g3. The fonttype fields must be set in Load before any gyou call, and pd_PrintPage reads
''' PictureBox1.Image, which Load assigns as its last step.
''' </summary>
Public Class Form46
    Inherits System.Windows.Forms.Form

    Dim memoryImage As Bitmap 'ビットマップの作成
    ''' <summary>
    ''' A public bitmap with its own Graphics; the sheet built in Load is drawn on img, not on this
    ''' bitmap.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940) 'newで作成した画像をビットマップの作成して設定
    Public gc As Graphics = Graphics.FromImage(canvas) 'ビットマップ設定
    ''' <summary>
    ''' The whole sheet: problems from y 0 and answers from y 1040 on. Load paints it white, draws
    ''' on it through g and gives it to PictureBox1, so its 1310×1940 size sets the printed aspect
    ''' ratio.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    ''' <summary>
    ''' Shared drawing target for gyou2 and gkakko; every call draws onto img.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)


    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Target of gyou23 and kakko; anything drawn outside 300×600 is clipped.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    Dim fntcm As New Font("Times New Roman", 23) '小文字ｍ幅29
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' fnt/fntb, fntt/fnttb, fntcc/fntccb and fntTaitol1/fntTaitol2 are the regular/bold pairs Load
    ''' picks between for fonttype1–4.
    ''' </summary>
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
    ''' pen1b draws every fraction bar, root overline, arc and name box in this form.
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
    ''' Copies of Form41's arrays for indexes 0 to 100, filled in Load. moniti(1) selects the layout
    ''' (1 or 4 are drawn) and moniti(10) = 3 widens the layout-4 rules. mondai(0) is the
    ''' instruction line and mondai(v) the problems; monstkota at v, v+10 and v+20 gives up to three
    ''' answer lines, and monkotas(v) gives the layout-4 answer.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Set once in Load: 1 for body text, 2 for small digits such as superscripts, 3 for lowercase
    ''' Latin letters, 4 for headings. gyou2 and gyou23 read them, so they must be set before either
    ''' is called.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Counts bytes in Shift_JIS, so a half-width character gives 1 and most full-width characters
    ''' give 2. gyou2 and gyou23 compare this with Length to tell half-width from full-width
    ''' characters.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is larger; e.g.
    ''' ("abcde", 2) gives "de". A negative iLength makes the start index pass the end, and
    ''' Substring throws.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    '左から指定文字数を取得
    'stTarget：対象文字列  iLength：指定文字数
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' iLength equal to the length returns the whole string; a negative value reaches Substring
        ' and throws.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A new PrintDocument is made for each click, and pd_PrintPage is hooked to it so it draws
        ' the page image.
        Dim PD As New System.Drawing.Printing.PrintDocument
        AddHandler PD.PrintPage, AddressOf Me.pd_PrintPage

        Dim PDdlg As New System.Windows.Forms.PrintDialog
        PDdlg.Document = PD

        Dim Pmgn As New System.Windows.Forms.PageSetupDialog
        Pmgn.Document = PD

        ' Margins are in hundredths of an inch (150 = 1.5 in). They are set before the page setup
        ' dialog opens, so it starts with them and the user may change them.
        Pmgn.PageSettings.Margins.Top = 150
        Pmgn.PageSettings.Margins.Bottom = 150
        Pmgn.PageSettings.Margins.Right = 150
        Pmgn.PageSettings.Margins.Left = 150
        ' The print dialog comes first, then page setup; printing starts only if both return OK,
        ' and cancelling either leaves nothing printed.
        If PDdlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            If Pmgn.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                PD.Print()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Scales the whole sheet to fit the margin rectangle on a single page, keeping its
    ''' proportions. It relies on Load having set PictureBox1.Image.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim marginBounds As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' Using the smaller ratio keeps the whole image on the page. With a 650×900 margin box,
        ' 650/1310 ≈ 0.496 and 900/1940 ≈ 0.464, so the scale is 0.464 and the image prints at
        ' about 608×900 from the top-left margin corner.
        Dim scale As Double = Math.Min(marginBounds.Width / pimg.Width, marginBounds.Height / pimg.Height)
        marginBounds = New Rectangle(marginBounds.X, marginBounds.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        ' 印刷する
        e.Graphics.DrawImage(Me.PictureBox1.Image, marginBounds)
        ' The sheet always fits on one page, so the job ends after this single call.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws "{" into a 30×60 scratch bitmap on white, then stretches it onto g3 at (xx-10, yy-13),
    ''' 30 wide and bai tall, so bai sets the brace's height. The white background is opaque and
    ''' covers what was under that 30×bai box.
    ''' </summary>
    Public Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Same as kakko, but draws onto the main sheet through g instead of g3.
    ''' </summary>
    Public Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Draws st at (xx, yy+12) by taking one character from its front on each pass. jidu is the x
    ''' advance within the current line and suu counts half-width units. When suu reaches 2·su or
    ''' jidu passes 27·su, the line wraps 40 px down and jidu goes back to 0. Paired markers ($,
    ''' &amp;, @, ¢, #) enclose runs that are drawn as a unit; single markers draw superscripts,
    ''' stretched brackets or ±.
    ''' </summary>
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' Reusable 50×100 scratch image for brackets; it is stretched to 50×200 when drawn, so
        ' brackets come out twice as tall as the text.
        Dim imgu As New Bitmap(50, 100)
        Dim gu As Graphics = Graphics.FromImage(imgu)
        ' Turned on by Þ and off by Ý, and turned on by the ß/á denominator markers. While on,
        ' plain denominator characters sit 4 px lower (yy-8 rather than yy-12). The value carries
        ' over to later fractions in the same call.
        Dim ff As Boolean = False
        ' Line pitch: each wrap moves the baseline down by this many pixels.
        Dim yg As Integer = 40
        ' The 12 px drop is applied once; each wrap then adds yg to this shifted y.
        yy = 12 + yy
        Dim jidu As Integer = 0
        Dim suu As Integer = 0
        Dim x3Has As Integer
        Dim x3Has2 As Integer
        ' The pass count is fixed by st's length at entry. Each pass removes exactly one leading
        ' character at the bottom, and the run markers pad st with spaces so later passes still
        ' find characters. An empty st draws nothing.
        For i As Integer = 1 To st.Length
            ' Þ and Ý draw nothing and add no width; they are still removed at the bottom like any
            ' other character.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                ff = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                ff = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, i) < "{" Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + jidu, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    jidu += 22
                Else
                    jidu += 15
                End If
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                Dim m As Integer = st.IndexOf("$")
                Dim x1 As String = Microsoft.VisualBasic.Left(st, m)
                Dim x2 As String = ""
                For k As Integer = 1 To x1.Length + 2
                    x2 = x2 + " "
                Next
                st = st.Remove(0, m) + x2
                g.DrawString(x1, fnti, Brushes.Black, xx + jidu + 3, yy)
                jidu += (x1.Length) * 32
                suu += x1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + jidu + 3, yy - 12)
                jidu += 12
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + jidu + 3, yy - 12)
                jidu += 12
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + jidu + 3, yy)
                jidu += 12
                suu += 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + jidu + 3, yy)
                jidu += 12
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                gu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gu.DrawString("(", fonttype1, Brushes.Black, -7, 0)

                g.DrawImage(imgu, xx + jidu + 5, yy - 12, 50, 200)
                jidu += 11
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                gu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gu.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(imgu, xx + jidu + 3, yy - 12, 50, 200)
                ' 14 - 5 + 3 gives a 12 px advance for the closing bracket, 1 px more than the
                ' opening one.
                jidu += 14 - 5 + 3

                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                gu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gu.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                g.DrawImage(imgu, xx + jidu + 5, yy - 12, 50, 200)
                jidu += 11
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                gu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gu.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(imgu, xx + jidu + 3, yy - 12, 50, 200)
                jidu += 14 - 5 + 3
                suu += 1


            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                Dim m As Integer = st.IndexOf("&")
                Dim x1 As String = Microsoft.VisualBasic.Left(st, m)
                Dim x2 As String = ""
                For k As Integer = 1 To x1.Length + 2
                    x2 = x2 + " "
                Next
                st = st.Remove(0, m) + x2
                g.DrawString("√", fnt, Brushes.Black, xx + jidu + 3, yy)
                jidu += 19
                suu += 1

                Dim x3 As String = x1
                For j As Integer = 1 To x1.Length
                    ' Radicand letters advance 18 px in fonttype3. "^" draws a small 2 in fntt (10
                    ' px). Digits and the ASCII punctuation from ' to / advance 15 px, and any
                    ' other character advances 23 px.
                    If Microsoft.VisualBasic.Left(x3, 1) >= "a" And Microsoft.VisualBasic.Left(x3, i) < "{" Then
                        g.DrawString(Microsoft.VisualBasic.Left(x3, 1), fonttype3, Brushes.Black, xx + jidu, yy - 6 + 3)
                        ' Both branches add 18, so m and w get no extra width inside a root.
                        If Microsoft.VisualBasic.Left(x3, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then

                            jidu += 18
                        Else
                            jidu += 18
                        End If
                        suu += 1
                    ElseIf Microsoft.VisualBasic.Left(x3, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + jidu, yy)
                        jidu += 10
                        suu += 1
                    ElseIf Microsoft.VisualBasic.Left(x3, 1) >= "'" And Microsoft.VisualBasic.Left(x3, 1) < ":" Then
                        g.DrawString(Microsoft.VisualBasic.Left(x3, 1), fonttype1, Brushes.Black, xx + jidu, yy - 6 + 7)
                        jidu += 15
                        suu += 1
                    Else
                        g.DrawString(Microsoft.VisualBasic.Left(x3, 1), fonttype1, Brushes.Black, xx + jidu, yy - 6 + 7)
                        jidu += 23
                        suu += 1
                    End If
                    ' x3 is consumed from the front, so Left(x3, 1) is always the character for
                    ' this pass.
                    x3 = x3.Remove(0, 1)
                Next
                g.DrawLine(pen1b, xx + jidu - x1.Length * 16 + 10, yy + 1, xx + jidu + 5, yy + 1)

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                Dim m As Integer = st.IndexOf("@")
                Dim x1 As String = Microsoft.VisualBasic.Left(st, m)
                Dim x2 As String = ""
                For k As Integer = 1 To x1.Length + 2
                    x2 = x2 + " "
                Next
                st = st.Remove(0, m) + x2
                g.DrawString(x1, fonttype1, Brushes.Black, xx + jidu + 3, yy)
                jidu += ((x1.Length) * 16)
                suu += x1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                Dim m As Integer = st.IndexOf("¢")
                Dim x1 As String = Microsoft.VisualBasic.Left(st, m)
                Dim x2 As String = ""
                For k As Integer = 1 To x1.Length + 2
                    x2 = x2 + " "
                Next
                st = st.Remove(0, m) + x2
                g.DrawString(x1, fonttype1, Brushes.Black, xx + jidu + 3, yy)
                If x1.Length = 2 Then
                    g.DrawArc(pen1b, xx + jidu + 8, yy - 2, 12 * 2, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + jidu + 8, yy - 2, 12 * 3, 10, 185, 170)
                End If
                jidu += ((x1.Length) * 16)
                suu += x1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + jidu + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + jidu + 3, yy + 8)
                jidu += 17
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + jidu + 3, yy)
                jidu += 12
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + jidu + 3, yy - 12)
                jidu += 12
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + jidu + 3, yy - 12)
                jidu += 12
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                Dim i1 As Integer = st.IndexOf("/")
                Dim s1 As String = Microsoft.VisualBasic.Left(st, i1)
                st = st.Remove(0, i1 + 1) + "                   " + "　" + "  "
                i1 = st.IndexOf("#")
                Dim s2 As String = Microsoft.VisualBasic.Left(st, i1)
                st = st.Remove(0, i1) + "                    " + "　" + " "
                jidu += 2
                ' A numerator of "0" prints just 0, and a denominator of "1" prints the numerator
                ' inline. Only the remaining cases draw a stacked fraction.
                If s1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + jidu, yy)
                    jidu += 15
                    suu += 1
                ElseIf s2 = "1" Then
                    g.DrawString(s1, fonttype1, Brushes.Black, xx + jidu, yy)
                    jidu += s1.Length * 15
                    suu += s1.ToString().Length
                Else
                    ' Longer denominator: the numerator moves right by alA1 = 7 px per extra
                    ' denominator character to center it. For s1 = "1" and s2 = "123", alA1 = 14.
                    If s1.ToString().Length < s2.ToString().Length Then

                        Dim alA1 As Integer = (s2.ToString().Length - s1.ToString().Length) * 7
                        Dim alX As Integer = xx + jidu + 5
                        Dim alT As Integer = 0
                        Dim alS As Integer = 0
                        Dim alU As Integer = 0
                        Dim alR As Integer = 0
                        Dim alHasiT As Integer = 0
                        For i5 As Integer = 0 To s1.Length - 1
                            ' A √ in the numerator moves the next character 17 px right. x3Has
                            ' records the x after the sign, and x3Has2 counts the characters from
                            ' the sign to the end, sign included; both feed the overline below.
                            If s1.Substring(i5, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, alX + alA1, yy - 12)
                                alS = alX + 15 + 5 '下の横線の長さ
                                alX = alX + 15 + 2 '√の間隔
                                alT = 6
                                alR = 2
                                x3Has = alX
                                x3Has2 = s1.Length - s1.IndexOf("√")
                            ElseIf s1.Substring(i5, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, alX + alA1, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, alX + alA1, yy - 4)
                                alX += 14
                            ElseIf s1.Substring(i5, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, alX + alA1 + 4, yy - 12)
                                alX += 10
                            ElseIf s1.Substring(i5, 1) >= "a" And s1.Substring(i5, 1) <= "z" Then
                                g.DrawString(s1.Substring(i5, 1), fonttype3, Brushes.Black, alX + alA1, yy - 12 - 5 + 2)
                                alX += 14
                            Else
                                g.DrawString(s1.Substring(i5, 1), fonttype1, Brushes.Black, alX + alA1, yy - 12)
                                alX += 14
                            End If
                            ' After a √, each "+" or "-" sets alHasiT to 5 px into that sign's
                            ' cell, and the last one wins.
                            If alT = 6 Then
                                If s1.Substring(i5, 1) = "+" Or s1.Substring(i5, 1) = "-" Then
                                    alHasiT = alX + 5 - 14
                                End If
                            End If
                        Next
                        ' In this branch the overline spans 15 px for each numerator character
                        ' from the "√" to the end. It is drawn only when the numerator contains a
                        ' "√", including one in first position.
                        If s1.IndexOf("√") >= 0 Then
                            ' Example: s1 = "√3" gives x3Has2 = 2, so the overline is 23 px long
                            ' and sits 11 px above the text line.
                            g.DrawLine(pen1b, x3Has + alA1, (yy) - 11, x3Has + alA1 + 15 * (x3Has2) - 7, (yy) - 11)
                        End If
                        ' Denominator characters sit on a fixed 15 px grid from xx+jidu+5, 23 px
                        ' below the numerator line. Letters use fonttype3 and "^" a small 2.
                        For i6 As Integer = 0 To s2.Length - 1
                            If s2.Substring(i6, 1) >= "a" And s2.Substring(i6, 1) <= "z" Then
                                g.DrawString(s2.Substring(i6, 1), fonttype3, Brushes.Black, xx + jidu + 5 + 15 * i6, 23 + yy - 12 - 5 + 2)
                            ElseIf s2.Substring(i6, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + jidu + 5 + 15 * i6, 23 + yy - 12 + 2)

                            ElseIf s2.Substring(i6, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + jidu + 5 + 15 * i6, 23 + yy - 8)
                                ff = True
                                g.DrawLine(pen1b, xx + jidu + 15 + 15 * (i6 + 1), 25 + yy - 9, xx + jidu + 15 + 15 * (i6 + 1) + 10, 25 + yy - 9)
                            ElseIf s2.Substring(i6, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + jidu + 5 + 15 * i6, 23 + yy - 8)
                                ff = True
                                g.DrawLine(pen1b, xx + jidu + 15 + 15 * (i6 + 1), 25 + yy - 9, xx + jidu + 15 + 15 * (i6 + 1) + 25, 25 + yy - 9)
                            Else
                                If ff = False Then
                                    g.DrawString(s2.Substring(i6, 1), fonttype1, Brushes.Black, xx + jidu + 5 + 15 * i6, 23 + yy - 12)
                                Else
                                    g.DrawString(s2.Substring(i6, 1), fonttype1, Brushes.Black, xx + jidu + 5 + 15 * i6, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' Bar length is 13 px per denominator character plus 5. A two-character
                        ' denominator gives h1 = 31: the bar runs from jidu+5 to jidu+44 (39 px)
                        ' and jidu grows by 43.
                        Dim h1 As Integer = (s2.ToString().Length) * 13 + 5
                        g.DrawLine(pen1b, xx + jidu + 5, 25 + yy - 12, xx + jidu + h1 + 13, 25 + yy - 12)
                        jidu += h1 + 7 + 5
                        ' A fraction counts as its longer part plus one in the wrap budget.
                        suu += s2.ToString().Length + 1
                    Else

                        ' Numerator at least as long as the denominator: the numerator starts
                        ' unshifted at alX, and alA1 instead moves the denominator right by 7 px
                        ' per extra numerator character.
                        Dim alA1 As Integer = (s1.ToString().Length - s2.ToString().Length) * 7
                        Dim alX As Integer = xx + jidu + 5
                        Dim alT As Integer = 0
                        Dim alS As Integer = 0
                        Dim alU As Integer = 0
                        Dim alR As Integer = 0
                        Dim alHasiT As Integer = 0
                        For i5 As Integer = 0 To s1.Length - 1
                            ' alS is where the overline will begin, 20 px after the √ is drawn.
                            If s1.Substring(i5, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, alX, yy - 12)
                                alS = alX + 15 + 5 '下の横線の長さ
                                alX = alX + 15 + 2 '√の間隔
                                alT = 6
                                alR = 2
                            ElseIf s1.Substring(i5, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, alX, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, alX, yy - 4)
                                alX += 14
                            ElseIf s1.Substring(i5, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, alX + 4, yy - 12)
                                alX += 10
                            ElseIf s1.Substring(i5, 1) >= "a" And s1.Substring(i5, 1) <= "z" Then
                                g.DrawString(s1.Substring(i5, 1), fonttype3, Brushes.Black, alX, yy - 12 - 5)
                                alX += 14
                            Else
                                g.DrawString(s1.Substring(i5, 1), fonttype1, Brushes.Black, alX, yy - 12)
                                alX += 14
                            End If
                            If alT = 6 Then
                                If s1.Substring(i5, 1) = "+" Or s1.Substring(i5, 1) = "-" Then
                                    alHasiT = alX + 5 - 14
                                End If
                            End If
                        Next
                        ' The overline is drawn only if a √ was seen. It stops at the last + or -
                        ' after the √ when there is one, otherwise 5 px past the numerator. For
                        ' "√2+1" from X: alS = X+20, "+" sets alHasiT = X+36 and alU = X+64, so
                        ' the line covers X+20 to X+36, which is over the "2" only.
                        If alT = 6 Then
                            alU = alX + 5
                            ' alHasiT stays 0 when no sign followed the √, so the > 0 test
                            ' separates that case from a real position.
                            If alU > alHasiT And alHasiT > 0 Then
                                g.DrawLine(pen1b, alS, (yy) - 11, alHasiT, (yy) - 11)
                            Else
                                g.DrawLine(pen1b, alS, (yy) - 11, alU, (yy) - 11)
                            End If
                        End If
                        ' The denominator is offset by alA1 and by alR, which is 2 when the
                        ' numerator holds a √, so it stays centered under the wider numerator.
                        For i6 As Integer = 0 To s2.Length - 1
                            If s2.Substring(i6, 1) >= "a" And s2.Substring(i6, 1) <= "z" Then
                                g.DrawString(s2.Substring(i6, 1), fonttype3, Brushes.Black, xx + jidu + 5 + alA1 + alR + 15 * i6, 23 + yy - 12 - 5 + 2)
                            ElseIf s2.Substring(i6, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + jidu + 5 + alA1 + alR + 15 * i6, 23 + yy - 12 + 2)

                            ElseIf s2.Substring(i6, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + jidu + 5 + alA1 + alR + 15 * i6, 23 + yy - 8)
                                ff = True
                                g.DrawLine(pen1b, xx + jidu + 15 + alA1 + alR + 15 * (i6 + 1), 25 + yy - 9, xx + jidu + 15 + alA1 + alR + 15 * (i6 + 1) + 10, 25 + yy - 9)
                            ElseIf s2.Substring(i6, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + jidu + 5 + alA1 + alR + 15 * i6, 23 + yy - 8)
                                ff = True
                                g.DrawLine(pen1b, xx + jidu + 15 + alA1 + alR + 15 * (i6 + 1), 25 + yy - 9, xx + jidu + 15 + alA1 + alR + 15 * (i6 + 1) + 25, 25 + yy - 9)
                            Else
                                If ff = False Then
                                    g.DrawString(s2.Substring(i6, 1), fonttype1, Brushes.Black, xx + jidu + 5 + alA1 + alR + 15 * i6, 23 + yy - 12)
                                Else
                                    g.DrawString(s2.Substring(i6, 1), fonttype1, Brushes.Black, xx + jidu + 5 + alA1 + alR + 15 * i6, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' Here the bar follows the numerator: 14 px per character plus 5, with alT
                        ' (6 after a √) added. For s1 = "12" and s2 = "3": h1 = 33, the bar runs
                        ' from jidu+5 to jidu+40, jidu grows by 40, and the "3" is shifted 7 px.
                        Dim h1 As Integer = (s1.ToString().Length) * 14 + 5
                        g.DrawLine(pen1b, xx + jidu + 5, 25 + yy - 12, xx + jidu + h1 + 7 + alT, 25 + yy - 12)
                        jidu += h1 + 7 + 5 + alT - 5
                        suu += s1.ToString().Length + 1
                    End If

                End If
            Else
                ' Any other character is drawn in fonttype1. One Shift_JIS byte means half-width:
                ' 14 px and 1 unit. "°" takes 12 px but counts 2 units. Other full-width
                ' characters take 28 px and 2 units, so suu measures width in half-width units.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + jidu, yy)

                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    jidu += 14
                    suu += 1
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "°" Then
                    jidu += 12
                    suu += 2
                Else
                    jidu += 28
                    suu += 2
                End If
            End If
            ' With su = 30, the line wraps at 60 units or past 810 px; with su = 20, at 40 units
            ' or past 540 px. Either limit alone triggers the wrap.
            If suu >= su * 2 Or jidu > 27 * su Then
                ' If the next character is a full- or half-width period or comma, it is drawn at
                ' the end of this line so a line never starts with it. The appended space and the
                ' Remove drop the current character, and the bottom Remove then drops the
                ' punctuation, so it is not drawn twice and the pass count still matches.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + jidu, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                Dim n As Integer = jidu
                suu = 0
                yy = yy + yg
                jidu = 0
            End If
            ' Removes the character handled in this pass; every branch above relies on st losing
            ' exactly one leading character here.
            st = st.Remove(0, 1)
        Next
        ' Only the scratch bracket image is released; g and img stay alive for later calls.
        gu.Dispose()
        imgu.Dispose()
    End Sub

    ''' <summary>
    ''' Same markup, advances and wrapping as gyou2, but drawn onto img3 through g3. The
    ''' differences: there is no Þ/Ý switch, lowercase letters are tested as a..z, radicands use
    ''' fntcc and fnt rather than the fonttype fonts, and denominators only tell letters from other
    ''' characters.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim imgu As New Bitmap(50, 100)
        Dim gu As Graphics = Graphics.FromImage(imgu)
        Dim yg As Integer = 40
        yy = 12 + yy
        Dim jidu As Integer = 0
        Dim suu As Integer = 0
        Dim x3Has As Integer
        Dim x3Has2 As Integer
        ' The pass count is fixed at entry, as in gyou2, and the run markers pad st to keep it.
        For i As Integer = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + jidu, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    jidu += 22
                Else
                    jidu += 15
                End If
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                Dim m As Integer = st.IndexOf("$")
                Dim x1 As String = Microsoft.VisualBasic.Left(st, m)
                Dim x2 As String = ""
                For k As Integer = 1 To x1.Length + 2
                    x2 = x2 + " "
                Next
                st = st.Remove(0, m) + x2
                g3.DrawString(x1, fnti, Brushes.Black, xx + jidu + 3, yy)
                jidu += (x1.Length) * 32
                suu += x1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + jidu + 3, yy - 12)
                jidu += 12
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + jidu + 3, yy - 12)
                jidu += 12
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + jidu + 3, yy)
                jidu += 12
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + jidu + 3, yy)
                jidu += 12
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                gu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gu.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(imgu, xx + jidu + 5, yy - 12, 50, 200)
                jidu += 11
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                gu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gu.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(imgu, xx + jidu + 3, yy - 12, 50, 200)
                jidu += 14 - 5 + 3
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                gu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gu.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(imgu, xx + jidu + 5, yy - 12, 50, 200)
                jidu += 11
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                gu.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gu.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(imgu, xx + jidu + 3, yy - 12, 50, 200)
                jidu += 14 - 5 + 3
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                Dim m As Integer = st.IndexOf("&")
                Dim x1 As String = Microsoft.VisualBasic.Left(st, m)
                Dim x2 As String = ""
                For k As Integer = 1 To x1.Length + 2
                    x2 = x2 + " "
                Next
                st = st.Remove(0, m) + x2
                g3.DrawString("√", fnt, Brushes.Black, xx + jidu + 3, yy)
                jidu += 19
                suu += 1

                Dim x3 As String = x1
                For j As Integer = 1 To x1.Length
                    ' Inside a root, letters use fntcc and other characters use fnt, so the bold
                    ' choice made in Load does not reach them.
                    If Microsoft.VisualBasic.Left(x3, 1) >= "a" And Microsoft.VisualBasic.Left(x3, i) < "{" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(x3, 1), fntcc, Brushes.Black, xx + jidu, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(x3, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            jidu += 18
                        Else
                            jidu += 18
                        End If
                        suu += 1
                    ElseIf Microsoft.VisualBasic.Left(x3, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + jidu, yy)
                        jidu += 10
                        suu += 1
                    ElseIf Microsoft.VisualBasic.Left(x3, 1) >= "'" And Microsoft.VisualBasic.Left(x3, 1) < ":" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(x3, 1), fnt, Brushes.Black, xx + jidu, yy - 6 + 7)
                        jidu += 15
                        suu += 1
                    Else
                        g3.DrawString(Microsoft.VisualBasic.Left(x3, 1), fnt, Brushes.Black, xx + jidu, yy - 6 + 7)
                        jidu += 23
                        suu += 1
                    End If
                    x3 = x3.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + jidu - x1.Length * 16 + 10, yy + 1, xx + jidu + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                Dim m As Integer = st.IndexOf("@")
                Dim x1 As String = Microsoft.VisualBasic.Left(st, m)
                Dim x2 As String = ""
                For k As Integer = 1 To x1.Length + 2
                    x2 = x2 + " "
                Next
                st = st.Remove(0, m) + x2
                g3.DrawString(x1, fonttype1, Brushes.Black, xx + jidu + 3, yy)
                jidu += ((x1.Length) * 16)
                suu += x1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                Dim m As Integer = st.IndexOf("¢")
                Dim x1 As String = Microsoft.VisualBasic.Left(st, m)
                Dim x2 As String = ""
                For k As Integer = 1 To x1.Length + 2
                    x2 = x2 + " "
                Next
                st = st.Remove(0, m) + x2
                g3.DrawString(x1, fonttype1, Brushes.Black, xx + jidu + 3, yy)
                If x1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + jidu + 8, yy - 2, 12 * 2, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + jidu + 8, yy - 2, 12 * 3, 10, 185, 170)
                End If
                jidu += ((x1.Length) * 16)
                suu += x1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + jidu + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + jidu + 3, yy + 8)
                jidu += 17
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + jidu + 3, yy)
                jidu += 12
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + jidu + 3, yy - 12)
                jidu += 12
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + jidu + 3, yy - 12)
                jidu += 12
                suu += 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                Dim i1 As Integer = st.IndexOf("/")
                Dim s1 As String = Microsoft.VisualBasic.Left(st, i1)
                st = st.Remove(0, i1 + 1) + "                   " + "　" + "  "
                i1 = st.IndexOf("#")
                Dim s2 As String = Microsoft.VisualBasic.Left(st, i1)
                st = st.Remove(0, i1) + "                    " + "　" + " "
                jidu += 2
                If s1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + jidu, yy)
                    jidu += 15
                    suu += 1
                ElseIf s2 = "1" Then
                    g3.DrawString(s1, fonttype1, Brushes.Black, xx + jidu, yy)
                    jidu += s1.Length * 15
                    suu += s1.ToString().Length
                Else
                    If s1.ToString().Length < s2.ToString().Length Then
                        Dim alA1 As Integer = (s2.ToString().Length - s1.ToString().Length) * 7
                        Dim alX As Integer = xx + jidu + 5
                        Dim alT As Integer = 0
                        Dim alS As Integer = 0
                        Dim alU As Integer = 0
                        Dim alR As Integer = 0
                        Dim alHasiT As Integer = 0
                        For i5 As Integer = 0 To s1.Length - 1
                            If s1.Substring(i5, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, alX + alA1, yy - 12)
                                alS = alX + 15 + 5 '下の横線の長さ
                                alX = alX + 15 + 2 '√の間隔
                                alT = 6
                                alR = 2
                                x3Has = alX
                                x3Has2 = s1.Length - s1.IndexOf("√")
                            ElseIf s1.Substring(i5, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, alX + alA1, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, alX + alA1, yy - 4)
                                alX += 14
                            ElseIf s1.Substring(i5, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, alX + alA1 + 4, yy - 12)
                                alX += 10
                            ElseIf s1.Substring(i5, 1) >= "a" And s1.Substring(i5, 1) <= "z" Then
                                g3.DrawString(s1.Substring(i5, 1), fonttype3, Brushes.Black, alX + alA1, yy - 12 - 5 + 2)
                                alX += 14
                            Else
                                g3.DrawString(s1.Substring(i5, 1), fonttype1, Brushes.Black, alX + alA1, yy - 12)
                                alX += 14
                            End If
                            If alT = 6 Then
                                If s1.Substring(i5, 1) = "+" Or s1.Substring(i5, 1) = "-" Then
                                    alHasiT = alX + 5 - 14
                                End If
                            End If
                        Next
                        If s1.IndexOf("√") >= 0 Then
                            g3.DrawLine(pen1b, x3Has + alA1, (yy) - 11, x3Has + alA1 + 15 * (x3Has2) - 7, (yy) - 11)
                        End If
                        ' Denominator characters are only split into letters (fonttype3) and
                        ' others (fonttype1); "^", ß and á get no special drawing here.
                        For i6 As Integer = 0 To s2.Length - 1
                            If s2.Substring(i6, 1) >= "a" And s2.Substring(i6, 1) <= "z" Then
                                g3.DrawString(s2.Substring(i6, 1), fonttype3, Brushes.Black, xx + jidu + 5 + 15 * i6, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(s2.Substring(i6, 1), fonttype1, Brushes.Black, xx + jidu + 5 + 15 * i6, 23 + yy - 12)
                            End If
                        Next
                        Dim h1 As Integer = (s2.ToString().Length) * 13 + 5
                        g3.DrawLine(pen1b, xx + jidu + 5, 25 + yy - 12, xx + jidu + h1 + 13, 25 + yy - 12)
                        jidu += h1 + 7 + 5
                        suu += s2.ToString().Length + 1
                    Else

                        Dim alA1 As Integer = (s1.ToString().Length - s2.ToString().Length) * 7
                        Dim alX As Integer = xx + jidu + 5
                        Dim alT As Integer = 0
                        Dim alS As Integer = 0
                        Dim alU As Integer = 0
                        Dim alR As Integer = 0
                        Dim alHasiT As Integer = 0
                        For i5 As Integer = 0 To s1.Length - 1
                            If s1.Substring(i5, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, alX, yy - 12)
                                alS = alX + 15 + 5 '下の横線の長さ
                                alX = alX + 15 + 2 '√の間隔
                                alT = 6
                                alR = 2
                            ElseIf s1.Substring(i5, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, alX, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, alX, yy - 4)
                                alX += 14
                            ElseIf s1.Substring(i5, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, alX + 4, yy - 12)
                                alX += 10
                            ElseIf s1.Substring(i5, 1) >= "a" And s1.Substring(i5, 1) <= "z" Then
                                g3.DrawString(s1.Substring(i5, 1), fonttype3, Brushes.Black, alX, yy - 12 - 5 + 2)
                                alX += 14
                            Else
                                g3.DrawString(s1.Substring(i5, 1), fonttype1, Brushes.Black, alX, yy - 12)
                                alX += 14
                            End If
                            If alT = 6 Then
                                If s1.Substring(i5, 1) = "+" Or s1.Substring(i5, 1) = "-" Then
                                    alHasiT = alX + 5 - 14
                                End If
                            End If
                        Next
                        ' The overline rule matches gyou2: it stops at the last + or - after the √
                        ' when there is one.
                        If alT = 6 Then
                            alU = alX + 5
                            If alU > alHasiT And alHasiT > 0 Then
                                g3.DrawLine(pen1b, alS, (yy) - 11, alHasiT, (yy) - 11)
                            Else
                                g3.DrawLine(pen1b, alS, (yy) - 11, alU, (yy) - 11)
                            End If
                        End If
                        ' The denominator shift alA1 + alR centers it under a longer numerator, as
                        ' in gyou2.
                        For i6 As Integer = 0 To s2.Length - 1
                            If s2.Substring(i6, 1) >= "a" And s2.Substring(i6, 1) <= "z" Then
                                g3.DrawString(s2.Substring(i6, 1), fonttype3, Brushes.Black, xx + jidu + 5 + alA1 + alR + 15 * i6, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(s2.Substring(i6, 1), fonttype1, Brushes.Black, xx + jidu + 5 + alA1 + alR + 15 * i6, 23 + yy - 12)
                            End If
                        Next
                        Dim h1 As Integer = (s1.ToString().Length) * 14 + 5
                        g3.DrawLine(pen1b, xx + jidu + 5, 25 + yy - 12, xx + jidu + h1 + 7 + alT, 25 + yy - 12)
                        jidu += h1 + 7 + 5 + alT - 5
                        suu += s1.ToString().Length + 1
                    End If

                End If
            Else
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + jidu, yy)

                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    jidu += 14
                    suu += 1
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "°" Then
                    jidu += 12
                    suu += 2
                Else
                    jidu += 28
                    suu += 2
                End If
            End If
            ' Wrap limits and the period/comma carry-over match gyou2, with the line pitch yg of
            ' 40 px.
            If suu >= su * 2 Or jidu > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + jidu, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                Dim n As Integer = jidu
                suu = 0
                yy = yy + yg
                jidu = 0
            End If
            st = st.Remove(0, 1)
        Next
        gu.Dispose()
        imgu.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the sheet in a fixed order. It copies data from Form41, chooses fonts, paints the
    ''' background and headings for both halves, draws layout 1 or 4 twice (problems on top, answers
    ''' 1040 px lower), then shows img. gyou2 depends on the fonttype fields, so they are chosen
    ''' first.
    ''' </summary>
    Private Sub Form46_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim a As Integer
        ' v(1)…v(6) hold the problem indexes typed into Form41's TextBox3…TextBox8. The
        ' assignments convert the text implicitly, so empty or non-numeric text throws.
        Dim v(6) As Integer

        ' RadioButton1 selects the bold set for all four fonttype fields; otherwise the regular
        ' set is used.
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

        ' Indexes 0 to 100 are copied, so each Form41 array must have at least 101 elements;
        ' mondai(101…120) stays Nothing.
        For i As Integer = 0 To 100
            mondai(i) = Form41.mondai(i)
            moniti(i) = Form41.moniti(i)
            monstkota(i) = Form41.monstkota(i)
            monkotas(i) = Form41.monkotas(i)
        Next

        v(1) = Form41.TextBox3.Text
        v(2) = Form41.TextBox4.Text
        v(3) = Form41.TextBox5.Text
        v(4) = Form41.TextBox6.Text
        v(5) = Form41.TextBox7.Text
        v(6) = Form41.TextBox8.Text

        ' Codes 2 and 22 are drawn with the layout-1 code.
        If moniti(1) = 2 Or moniti(1) = 22 Then
            moniti(1) = 1
        End If

        ' A new Bitmap starts transparent, so the white fill gives an opaque page for display,
        ' printing and the clipboard.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 uses the fixed quiz label plus TextBox1 as the heading; otherwise TextBox2
        ' is the whole heading, drawn further left.
        If Form41.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form41.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form41.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds a name line inside a box from x 740 to 1290, y 30 to 90.
        If Form41.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' a is the vertical offset of the answer half, and c = 70 indents each answer line under
        ' its problem.
        a = 1040
        Dim c As Integer = 70
        If Form41.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form41.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + a)
        Else
            g.DrawString(Form41.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + a)
        End If
        If Form41.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + a)
            g.DrawRectangle(pen1b, 740, 30 + a, 550, 60)
        End If
        ' Layout 1: odd problems in the left column (x 0) and even ones in the right (x 650).
        ' Pairs share a row: s = 1 and 2 at y 150, 3 and 4 at 400, 5 and 6 at 650. Labels use
        ' full-width digits through StrConv.
        If moniti(1) = 1 Then 'タイプ１
            ' The instruction line mondai(0) wraps at 20, narrower than the problems' 30.
            gyou2(0, 90, mondai(0), 20)
            For s As Integer = 1 To 6
                If s Mod 2 = 0 Then
                    gyou2(650, 125 * s - 100, "(" & StrConv(s.ToString(), vbWide) & ")" & " " & " " & mondai(v(s)), 30)
                Else
                    gyou2(0, 125 * s + 125 - 100, "(" & StrConv(s.ToString(), vbWide) & ")" & " " & " " & mondai(v(s)), 30)
                End If

            Next
        End If

        ' The answer half repeats layout 1 at +1040 with wrap 35, then adds up to three "=" lines
        ' from monstkota at v, v+10 and v+20, each 50 px lower. Empty or Nothing entries are
        ' skipped because VB treats Nothing as equal to "". v(s) + 20 must stay within 100.
        If moniti(1) = 1 Then 'タイプ１解答
            gyou2(0, 90 + a, mondai(0), 20)
            For s As Integer = 1 To 6
                If s Mod 2 = 0 Then
                    gyou2(650, 125 * s + a - 100, "(" & StrConv(s.ToString(), vbWide) & ")" & " " & " " & mondai(v(s)), 35)
                    If Not monstkota(v(s)) = "" Then
                        gyou2(c + 650, 125 * s + a - 100 + 50, "=" & monstkota(v(s)), 35)
                    End If
                    If Not monstkota(v(s) + 10) = "" Then
                        gyou2(c + 650, 125 * s + a + 50 - 100 + 50, "=" & monstkota(v(s) + 10), 35)
                    End If
                    If Not monstkota(v(s) + 20) = "" Then
                        gyou2(c + 650, 125 * s + a + 100 - 100 + 50, "=" & monstkota(v(s) + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * s + 125 + a - 100, "(" & StrConv(s.ToString(), vbWide) & ")" & " " & " " & mondai(v(s)), 35)
                    If Not monstkota(v(s)) = "" Then
                        gyou2(c, 125 * s + 125 + a - 100 + 50, "=" & monstkota(v(s)), 35)
                    End If
                    If Not monstkota(v(s) + 10) = "" Then
                        gyou2(c, 125 * s + 125 + a + 50 - 100 + 50, "=" & monstkota(v(s) + 10), 35)
                    End If
                    If Not monstkota(v(s) + 20) = "" Then
                        gyou2(c, 125 * s + 125 + a + 100 - 100 + 50, "=" & monstkota(v(s) + 20), 35)
                    End If
                End If

            Next
        End If

        ' a goes back to 0 so the layout-4 problems land in the top half.
        a = 0
        Dim z As Integer
        If moniti(10) = 3 Then '１行三段なのに三段
            z = 30
        Else
            z = 0
        End If
        ' Layout 4: each problem string must hold two backslashes. "a\b\c" splits into m1 = "a",
        ' m2 = "b" and m3 = "c". m2 is drawn 100 px in and 30 px down, m1 and m3 140 px in above
        ' and below, and a rule 72 px down, 180 + z px long. With fewer backslashes IndexOf gives
        ' -1 and Substring throws.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For s As Integer = 1 To 6
                Dim m1 As String = ""
                Dim m2 As String = ""
                Dim m3 As String = ""
                Dim m As Integer
                Dim m4 As String = ""
                m4 = mondai(v(s))
                m = m4.IndexOf("\")
                m1 = m4.Substring(0, m)
                m4 = m4.Substring(m + 1)
                m = m4.IndexOf("\")
                m2 = m4.Substring(0, m)
                m3 = m4.Substring(m + 1)
                If s Mod 2 = 0 Then
                    gyou2(650, 125 * s + a - 100, "(" & StrConv(s.ToString(), vbWide) & ")", 35)
                    gyou2(650 + 100, 125 * s + a - 100 + 30, m2, 15)
                    gyou2(650 + 100 + 40, 125 * s + a - 100, m1, 15)
                    gyou2(650 + 100 + 40, 125 * s + a - 100 + 30, m3, 15)
                    g.DrawLine(pen1b, 650 + 100, 125 * s + a - 100 + 72, 650 + 100 + 180 + z, 125 * s + a - 100 + 72)

                Else
                    gyou2(0, 125 * s + 125 + a - 100, "(" & StrConv(s.ToString(), vbWide) & ")", 35)
                    gyou2(0 + 100, 125 * s + 125 - 100 + a + 30, m2, 15)
                    gyou2(0 + 100 + 40, 125 * s + 125 - 100 + a, m1, 15)
                    gyou2(0 + 100 + 40, 125 * s + 125 - 100 + a + 30, m3, 15)
                    g.DrawLine(pen1b, 0 + 100, 125 * s + 125 - 100 + 72, 0 + 100 + 180 + z, 125 * s + 125 - 100 + 72)
                End If

            Next
        End If


        '解答タイプ４
        c = 0
        ' The answer half repeats layout 4 at +1040 and adds monkotas(v(s)) at +60. gyou2 adds 12
        ' to y, so the answer text starts at the rule's y, just under it.
        a = 1040
        If moniti(1) = 4 Then
            gyou2(0, 90 + a, mondai(0), 20)
            For s As Integer = 1 To 6
                Dim m1 As String = ""
                Dim m2 As String = ""
                Dim m3 As String = ""
                Dim m As Integer
                Dim m4 As String = ""
                m4 = mondai(v(s))
                m = m4.IndexOf("\")
                m1 = m4.Substring(0, m)
                m4 = m4.Substring(m + 1)
                m = m4.IndexOf("\")
                m2 = m4.Substring(0, m)
                m3 = m4.Substring(m + 1)
                If s Mod 2 = 0 Then
                    gyou2(650 + c, 125 * s + a - 100, "(" & StrConv(s.ToString(), vbWide) & ")", 35)
                    gyou2(650 + c + 100, 125 * s + a - 100 + 30, m2, 15)
                    gyou2(650 + c + 100 + 40, 125 * s + a - 100, m1, 15)
                    gyou2(650 + c + 100 + 40, 125 * s + a - 100 + 30, m3, 15)
                    g.DrawLine(pen1b, 650 + c + 100, 125 * s + a - 100 + 72, 650 + c + 100 + 180 + z, 125 * s + a - 100 + 72)
                    gyou2(650 + c + 100 + 40, 125 * s + a - 100 + 60, monkotas(v(s)), 15)
                Else
                    gyou2(0 + c, 125 * s + 125 + a - 100, "(" & StrConv(s.ToString(), vbWide) & ")", 35)
                    gyou2(0 + c + 100, 125 * s + 125 - 100 + a + 30, m2, 15)
                    gyou2(0 + c + 100 + 40, 125 * s + 125 - 100 + a, m1, 15)
                    gyou2(0 + c + 100 + 40, 125 * s + 125 - 100 + a + 30, m3, 15)
                    g.DrawLine(pen1b, 0 + c + 100, 125 * s + 125 + a - 100 + 72, 0 + c + 100 + 180 + z, 125 * s + 125 + a - 100 + 72)
                    gyou2(0 + c + 100 + 40, 125 * s + 125 + a - 100 + 60, monkotas(v(s)), 15)
                End If
            Next
        End If
        ' Assigned last, so the picture box, printing and the clipboard copy all get the finished
        ' sheet.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks before copying. The image is copied only if the picture box has one, and passing True
    ''' keeps the data on the clipboard after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？",
                    "",
                    MessageBoxButtons.YesNo,
                    MessageBoxIcon.Information)

        'DialogResult Enum
        If result = DialogResult.Yes Then
            With PictureBox1
                'イメージがある場合のみコピー
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)

                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub
End Class
