' Builds a printable worksheet of ten problems and its answer sheet as one 1310x1940 bitmap,
' taking the problem texts, answers and layout options from Form41. Form42_Load chooses a bold or
' regular font set, copies Form41's arrays, then draws the problem half at the top of img and the
' answer half 1040 px lower. gyou2 does the text work: it lays out one marked-up string, handling
' inline markers for fractions, roots, raised digits and stretched brackets, and wraps by a width
' budget. The finished img becomes PictureBox1.Image. Button1 prints that image scaled to one
' page, and clicking the picture copies it to the clipboard.
Imports System.Drawing.Printing
Public Class Form42
    Dim memoryImage As Bitmap
    ''' <summary>
    ''' Public sheet-sized bitmap with its Graphics, the same 1310x1940 size as img. The helper
    ''' methods below declare their own local gc, which hides this field inside them.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The sheet itself: every drawing call in Form42_Load and gyou2 goes through g onto this
    ''' bitmap, and the load handler hands it to PictureBox1, which printing and clipboard copy read
    ''' back. Problems sit near the top and answers start at y = 1040.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' 300x600 bitmap whose Graphics g3 is the target of kakko and gyou23, separate from the sheet.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' These fonts live as long as the form does. Form42_Load points fonttype1 to fonttype4 at
    ''' either the bold or the regular member of the pairs fntb/fnt, fnttb/fntt, fntccb/fntcc and
    ''' fntTaitol2/fntTaitol1. The other fonts here are used directly by the drawing code.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23) '欧文・数式用フォント2
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26) '欧文・数式用フォント2
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic) '欧文・数式用フォント2

    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic) '欧文・数式用フォント2
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic) '欧文・数式用フォント2
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic) '欧文・数式用フォント
    ''' <summary>
    ''' pen1b is the pen the shown drawing code passes to every DrawLine and DrawArc call, such as
    ''' fraction bars, root overbars, arcs and the rules under vertical arithmetic.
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
    ''' Layout selectors copied from Form41. moniti(1) picks the sheet mode: the load handler draws
    ''' for 1, 2 and 4. moniti(10) picks the answer column offset b, the under-problem answer layout
    ''' (6) and the longer arithmetic rule (3).
    ''' </summary>
    Public moniti(100) As Integer             '文字入力指定'''
    ''' <summary>
    ''' Per-problem answer text that mode 4 writes under the rule of each vertical arithmetic
    ''' problem, indexed by problem number 1 to 10.
    ''' </summary>
    Public monkotas(100) As String           '個別指定解答
    ''' <summary>
    ''' Index 0 holds the heading line drawn at the top of each half, and 1 to 10 hold the problem
    ''' texts. In mode 4 each problem holds three parts separated by backslashes.
    ''' </summary>
    Public mondai(120) As String             '問題
    ''' <summary>
    ''' Answer lines for the answer half. Problem jj can have up to three lines, stored at jj, jj +
    ''' 10 and jj + 20, so indices 1 to 30 are read. An empty string means no line.
    ''' </summary>
    Public monstkota(100) As String          '選択肢答
    Public monnum As Integer

    ''' <summary>
    ''' Draws a "{" into a 30x60 white tile, then stretches the tile onto g3 at width 30 and height
    ''' bai, so bai sets the brace's drawn height in pixels. With bai = 120 the glyph is drawn twice
    ''' as tall as the tile.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer) ' 括弧
        Dim image As Bitmap
        Dim gc As Graphics
        image = New Bitmap(30, 60)
        gc = Graphics.FromImage(image)
        gc.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gc.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The -10/-13 shift lines the tile's glyph up with the point the caller gives, since the
        ' glyph sits inside the tile with its own top and left margins.
        g3.DrawImage(image, xx - 10, yy - 13, 30, bai)
        gc.Dispose()
        image.Dispose()
    End Sub

    ''' <summary>
    ''' Same as kakko, but it draws onto the sheet graphics g instead of g3.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim image As Bitmap
        Dim gc As Graphics
        image = New Bitmap(30, 60)
        gc = Graphics.FromImage(image)
        gc.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gc.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(image, xx - 10, yy - 13, 30, bai)
        gc.Dispose()
        image.Dispose()
    End Sub
    ''' <summary>
    ''' Lays out st starting at (xx, yy) on the sheet. It reads st one leading character at a time,
    ''' chooses a glyph or a marker action, moves the pen right by a, and adds a width count to k,
    ''' where double-byte characters count 2. When k reaches 2*su or a passes 27*su it drops down 40
    ''' px and returns to xx. Marker pairs such as $..$, &amp;..&amp;, @..@, ¢..¢ and #num/den# are
    ''' read ahead and handled in a single pass. fonttype1 to fonttype3 must already be set by
    ''' Form42_Load.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)  ' 1行文字列
        Dim i, k, j, h, p, a, c, f, m, n, ly, u, ii As Integer
        Dim st1, st2, stt, sdd, s As String
        Dim image As Bitmap
        Dim gc As Graphics
        ' A 50x100 scratch tile for the bracket markers. Each bracket is drawn into it and the
        ' tile is then stretched to 50x200, so brackets come out twice as tall as plain text.
        image = New Bitmap(50, 100)
        gc = Graphics.FromImage(image)
        ' sqr is switched on by Þ and off by Ý, and is also switched on when a denominator holds ß
        ' or á. While sqr is on, plain denominator characters are drawn 4 px lower (yy-8 instead
        ' of yy-12).
        Dim sqr As Boolean = False

        ' c is the line pitch used on wrap. The 12 px added to yy moves the first baseline down so
        ' the raised superscripts at yy-12 stay at or below the caller's y.
        c = 40
        yy = 12 + yy
        a = 0   'ｘ方向文字表示位置
        k = 0      '1行文字数
        Dim lin As Integer
        Dim sq1 As Integer
        Dim sq2 As Integer
        Dim sqx As Integer
        Dim sqn As Integer
        ' The loop count is fixed at the starting length, and each pass removes exactly one
        ' character at the end. Branches that consume a whole marker group add spaces to st so it
        ' never empties early. For "$ab$c" (length 5), pass 1 leaves "$c" plus 7 spaces, the final
        ' Remove drops the "$", pass 2 draws "c", and passes 3 to 5 draw padding spaces.
        For i = 1 To st.Length()
            ' Þ and Ý only switch sqr. They draw nothing and add nothing to a or k, and the shared
            ' Remove at the end still consumes them.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                sqr = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                sqr = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, i) < "{" Then        ' 英字表示
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    a = a + 22
                Else
                    a = a + 15
                End If
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                j = st.IndexOf("$")
                st1 = Microsoft.VisualBasic.Left(st, j)
                st2 = ""
                For m = 1 To st1.Length + 2
                    st2 = st2 & " "
                Next
                st = st.Remove(0, j) & st2
                g.DrawString(st1, fnti, Brushes.Black, xx + a + 3, yy)
                a = a + st1.Length * 32
                k = k + st1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gc.DrawString("(", fonttype1, Brushes.Black, -7, -0)
                g.DrawImage(image, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gc.DrawString(")", fonttype1, Brushes.Black, -4, -0)
                g.DrawImage(image, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gc.DrawString("{", fonttype1, Brushes.Black, -7, -0)
                g.DrawImage(image, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gc.DrawString("}", fonttype1, Brushes.Black, -4, -0)
                g.DrawImage(image, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                j = st.IndexOf("&")
                st1 = Microsoft.VisualBasic.Left(st, j)
                st2 = ""
                For m = 1 To st1.Length + 2
                    st2 = st2 & " "
                Next
                st = st.Remove(0, j) & st2
                g.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
                a = a + 19
                k = k + 1
                s = st1
                For m = 1 To st1.Length
                    If Microsoft.VisualBasic.Left(s, 1) >= "a" And Microsoft.VisualBasic.Left(s, i) < "{" Then        ' 英字表示
                        g.DrawString(Microsoft.VisualBasic.Left(s, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(s, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            a = a + 18
                        Else
                            a = a + 18
                        End If
                        k = k + 1
                    ElseIf Microsoft.VisualBasic.Left(s, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + a, yy)
                        a = a + 10
                        k = k + 1
                    ElseIf Microsoft.VisualBasic.Left(s, 1) >= "'" And Microsoft.VisualBasic.Left(s, 1) < ":" Then
                        g.DrawString(Microsoft.VisualBasic.Left(s, 1), fonttype1, Brushes.Black, xx + a, yy - 6 + 7)
                        a = a + 15
                        k = k + 1
                    Else
                        g.DrawString(Microsoft.VisualBasic.Left(s, 1), fonttype1, Brushes.Black, xx + a, yy - 6 + 7)
                        a = a + 23
                        k = k + 1
                    End If
                    s = s.Remove(0, 1)
                Next
                ' The bar starts 16 px per radicand character back from the end, plus 10, and ends
                ' 5 px past it. For radicand "2" starting at a0, a ends at a0 + 34, so the bar
                ' runs from a0 + 28 to a0 + 39.
                g.DrawLine(pen1b, xx + a - st1.Length * 16 + 10, yy + 1, xx + a + 5, yy + 1)

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                j = st.IndexOf("@")
                st1 = Microsoft.VisualBasic.Left(st, j)
                st2 = ""
                For m = 1 To st1.Length + 2
                    st2 = st2 & " "
                Next
                st = st.Remove(0, j) & st2
                g.DrawString(st1, fonttype1, Brushes.Black, xx + a + 3, yy)
                a = a + st1.Length * 16
                k = k + st1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                j = st.IndexOf("¢")
                st1 = Microsoft.VisualBasic.Left(st, j)
                st2 = ""
                For m = 1 To st1.Length + 2
                    st2 = st2 & " "
                Next
                st = st.Remove(0, j) & st2
                g.DrawString(st1, fonttype1, Brushes.Black, xx + a + 3, yy)
                If st1.Length = 2 Then
                    g.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                End If
                a = a + st1.Length * 16
                k = k + st1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + a + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + a + 3, yy + 8)
                a = a + 17
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then     '分数かつ約分
                st = st.Remove(0, 1) & "  "
                j = st.IndexOf("/")
                sdd = Microsoft.VisualBasic.Left(st, j)
                ' The long space padding keeps st longer than the remaining pass count after the
                ' whole fraction is consumed in this pass. The "#" left at the front is dropped by
                ' the shared Remove.
                st = st.Remove(0, j + 1) & "                   　  "
                j = st.IndexOf("#")
                stt = Microsoft.VisualBasic.Left(st, j)
                st = st.Remove(0, j) & "                    　 "
                a = a + 2
                If sdd = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + a, yy)
                    a = a + 15
                    k = k + 1
                ElseIf stt = "1" Then
                    g.DrawString(sdd, fonttype1, Brushes.Black, xx + a, yy)
                    a = a + sdd.Length * 15
                    k = k + sdd.ToString.Length
                Else
                    ' Numerator shorter than denominator: the numerator is shifted right by sq1 =
                    ' 7 px per character of difference to center it. For "#1/12#", sq1 = 7, the
                    ' bar runs from xx+a+5 to xx+a+44 (p = 31), a grows by 43 and k by 3.
                    If sdd.ToString.Length < stt.ToString.Length Then
                        sq1 = (stt.ToString.Length - sdd.ToString.Length) * 7
                        ly = xx + a + 5
                        lin = 0
                        sq2 = 0
                        u = 0
                        n = 0
                        m = 0
                        For ii = 0 To sdd.Length - 1
                            ' A root in the numerator draws "√", sets lin = 6 and n = 2 as markers
                            ' that a root was seen, and records in sqx and sqn where the radicand
                            ' starts and how many characters it runs to the end.
                            If sdd.Substring(ii, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, ly + sq1, yy - 12)
                                sq2 = ly + 15 + 5
                                ly = ly + 15 + 2
                                lin = 6
                                n = 2
                                sqx = ly
                                sqn = sdd.Length - sdd.IndexOf("√")
                            ElseIf sdd.Substring(ii, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, ly + sq1, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, ly + sq1, yy - 4)
                                ly = ly + 14
                            ElseIf sdd.Substring(ii, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, ly + sq1 + 4, yy - 12)
                                ly = ly + 10
                            Else
                                If sdd.Substring(ii, 1) >= "a" And sdd.Substring(ii, 1) <= "z" Then
                                    g.DrawString(sdd.Substring(ii, 1), fonttype3, Brushes.Black, ly + sq1, yy - 12 - 5 + 2)
                                Else
                                    g.DrawString(sdd.Substring(ii, 1), fonttype1, Brushes.Black, ly + sq1, yy - 12)
                                End If
                                ly = ly + 14
                            End If
                            ' After a root, a "+" or "-" records in m the x where that sign
                            ' begins. Only the other branch uses m to stop the overbar there.
                            If lin = 6 Then
                                If sdd.Substring(ii, 1) = "+" Or sdd.Substring(ii, 1) = "-" Then
                                    m = ly + 5 - 14
                                End If
                            End If
                        Next
                        ' Drawn only when the numerator holds a √. The bar
                        ' covers 15 px per character from the √ to the end of the numerator, less
                        ' 7.
                        If sdd.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, sqx + sq1, yy - 11, sqx + sq1 + (15 * sqn) - 7, yy - 11)
                        End If
                        ' Denominator characters sit on a 15 px grid. ß and á draw a root with a
                        ' 10 px or 25 px overbar after it and turn on sqr, which drops the
                        ' following plain characters 4 px so they sit under that bar.
                        For ii = 0 To stt.Length - 1
                            If stt.Substring(ii, 1) >= "a" And stt.Substring(ii, 1) <= "z" Then
                                g.DrawString(stt.Substring(ii, 1), fonttype3, Brushes.Black, xx + a + 5 + (15 * ii), 23 + yy - 12 - 5 + 2)
                            Else
                                If stt.Substring(ii, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + a + 5 + 5 + (15 * ii), 23 + yy - 12 + 2)
                                Else
                                    If stt.Substring(ii, 1) = "ß" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + (15 * ii), 23 + yy - 8)
                                        sqr = True
                                        g.DrawLine(pen1b, xx + a + 15 + (15 * (ii + 1)), 25 + yy - 9, xx + a + 15 + (15 * (ii + 1)) + 10, 25 + yy - 9)
                                    Else
                                        If stt.Substring(ii, 1) = "á" Then
                                            g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + (15 * ii), 23 + yy - 8)
                                            sqr = True
                                            g.DrawLine(pen1b, xx + a + 15 + (15 * (ii + 1)), 25 + yy - 9, xx + a + 15 + (15 * (ii + 1)) + 25, 25 + yy - 9)
                                        Else
                                            If sqr = False Then
                                                g.DrawString(stt.Substring(ii, 1), fonttype1, Brushes.Black, xx + a + 5 + (15 * ii), 23 + yy - 12)
                                            Else
                                                g.DrawString(stt.Substring(ii, 1), fonttype1, Brushes.Black, xx + a + 5 + (15 * ii), 23 + yy - 8)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' The bar length depends on denominator length only: p = 13 per character
                        ' + 5. The line extends 13 px past p, and a advances 12 px past p to leave
                        ' a gap before the next item.
                        p = stt.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + p + 13, 25 + yy - 12)
                        a = a + p + 7 + 5
                        k = k + stt.ToString.Length + 1
                    Else
                        ' Numerator at least as long as the denominator: here the denominator is
                        ' centered, shifted by sq1 plus n, which is 2 when the numerator has a
                        ' root.
                        sq1 = (sdd.ToString.Length - stt.ToString.Length) * 7
                        ly = xx + a + 5
                        lin = 0
                        sq2 = 0
                        u = 0
                        n = 0
                        m = 0
                        For ii = 0 To sdd.Length - 1
                            If sdd.Substring(ii, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, ly, yy - 12)
                                sq2 = ly + 15 + 5
                                ly = ly + 15 + 2
                                lin = 6
                                n = 2
                            ElseIf sdd.Substring(ii, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, ly, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, ly, yy - 4)
                                ly = ly + 14
                            ElseIf sdd.Substring(ii, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, ly + 4, yy - 12)
                                ly = ly + 10
                            Else
                                If sdd.Substring(ii, 1) >= "a" And sdd.Substring(ii, 1) <= "z" Then
                                    g.DrawString(sdd.Substring(ii, 1), fonttype3, Brushes.Black, ly, yy - 12 - 5)
                                Else
                                    g.DrawString(sdd.Substring(ii, 1), fonttype1, Brushes.Black, ly, yy - 12)
                                End If
                                ly = ly + 14
                            End If
                            If lin = 6 Then
                                If sdd.Substring(ii, 1) = "+" Or sdd.Substring(ii, 1) = "-" Then
                                    m = ly + 5 - 14
                                End If
                            End If
                        Next
                        ' With a root, the overbar runs from sq2 to m if a sign followed the root,
                        ' otherwise to u. For "#√3+1/2#", sq2 = ly0+20, m = ly0+36 and u = ly0+64,
                        ' so the bar covers only the "3".
                        If lin = 6 Then
                            u = ly + 5
                            If u > m And m > 0 Then
                                g.DrawLine(pen1b, sq2, yy - 11, m, yy - 11)
                            Else
                                g.DrawLine(pen1b, sq2, yy - 11, u, yy - 11)
                            End If
                        End If
                        For ii = 0 To stt.Length - 1
                            If stt.Substring(ii, 1) >= "a" And stt.Substring(ii, 1) <= "z" Then
                                g.DrawString(stt.Substring(ii, 1), fonttype3, Brushes.Black, xx + a + 5 + sq1 + n + (15 * ii), 23 + yy - 12 - 5 + 2)
                            Else
                                If stt.Substring(ii, 1) = "^" Then
                                    g.DrawString("2", fonttype2, Brushes.Black, xx + a + 5 + sq1 + n + (15 * ii), 23 + yy - 12 + 2)
                                Else
                                    If stt.Substring(ii, 1) = "ß" Then
                                        g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + sq1 + n + (15 * ii), 23 + yy - 8)
                                        sqr = True
                                        g.DrawLine(pen1b, xx + a + 15 + sq1 + n + (15 * (ii + 1)), 25 + yy - 9, xx + a + 15 + sq1 + n + (15 * (ii + 1)) + 10, 25 + yy - 9)
                                    Else
                                        If stt.Substring(ii, 1) = "á" Then
                                            g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + sq1 + n + (15 * ii), 23 + yy - 8)
                                            sqr = True
                                            g.DrawLine(pen1b, xx + a + 15 + sq1 + n + (15 * (ii + 1)), 25 + yy - 9, xx + a + 15 + sq1 + n + (15 * (ii + 1)) + 25, 25 + yy - 9)
                                        Else
                                            If sqr = False Then
                                                g.DrawString(stt.Substring(ii, 1), fonttype1, Brushes.Black, xx + a + 5 + sq1 + n + (15 * ii), 23 + yy - 12)
                                            Else
                                                g.DrawString(stt.Substring(ii, 1), fonttype1, Brushes.Black, xx + a + 5 + sq1 + n + (15 * ii), 23 + yy - 8)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' The bar is 14 px per numerator character + 5, plus lin (6 when a root is
                        ' present), so a root widens both the bar and the advance.
                        p = sdd.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + p + 7 + lin, 25 + yy - 12)
                        a = a + p + 7 + 5 + lin - 5
                        k = k + sdd.ToString.Length + 1
                    End If
                End If
            Else
                ' Any other character is drawn in fonttype1. When its Shift_JIS byte count equals
                ' its length, it is single-byte: it advances 14 and counts 1. Otherwise it
                ' advances 28 and counts 2, except "°", which reaches that branch and advances
                ' only 12.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + a, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    a = a + 14
                    k = k + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        a = a + 12
                    Else
                        a = a + 28
                    End If
                    k = k + 2
                End If
            End If
            ' Wrap test. With su = 30 a line breaks once k reaches 60 or a passes 810 px. With su
            ' = 20 the limits are 40 and 540. Before breaking, a following "。", "，", "," or "｡" is
            ' drawn at the end of the current line and consumed, with a space appended to keep the
            ' pass count balanced, so punctuation does not start the next line.
            If k >= su * 2 Or a > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + a, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                f = a
                k = 0
                yy = yy + c
                a = 0 '96/06/29
            End If
            ' Every pass ends by dropping exactly one leading character. This is what keeps the
            ' fixed loop count in step with the padding added by the marker branches.
            st = st.Remove(0, 1)
        Next
        ' Only the scratch tile and its Graphics are disposed here. The sheet graphics g stays
        ' open for later calls.
        gc.Dispose()
        image.Dispose()
    End Sub
    ''' <summary>
    ''' Same markup layout as gyou2, drawn onto g3 instead of the sheet. It differs in these ways: Þ
    ''' and Ý are not handled, letters are tested up to "z", radicand characters use fntcc and fnt
    ''' rather than the chosen set, denominators draw ß and á as plain characters, and one numerator
    ''' branch raises letters by 3 px less.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)  ' 1行文字列
        Dim i, k, j, h, p, a, c, f, m, n, ly, u, ii As Integer
        Dim st1, st2, stt, sdd, s As String
        Dim image As Bitmap
        Dim gc As Graphics
        image = New Bitmap(50, 100)
        gc = Graphics.FromImage(image)
        c = 40
        yy = 12 + yy
        a = 0   'ｘ方向文字表示位置
        k = 0      '1行文字数
        Dim lin As Integer
        Dim sq1 As Integer
        Dim sq2 As Integer
        Dim sqx As Integer
        Dim sqn As Integer
        ' The loop count is fixed from the starting length and one character is removed per pass,
        ' with marker branches padding st, just as in gyou2.
        For i = 1 To st.Length()
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then        ' 英字表示
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    a = a + 22
                Else
                    a = a + 15
                End If
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                j = st.IndexOf("$")
                st1 = Microsoft.VisualBasic.Left(st, j)
                st2 = ""
                For m = 1 To st1.Length + 2
                    st2 = st2 & " "
                Next
                st = st.Remove(0, j) & st2
                g3.DrawString(st1, fnti, Brushes.Black, xx + a + 3, yy)
                a = a + st1.Length * 32
                k = k + st1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gc.DrawString("(", fonttype1, Brushes.Black, -7, -0)
                g3.DrawImage(image, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gc.DrawString(")", fonttype1, Brushes.Black, -4, -0)
                g3.DrawImage(image, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gc.DrawString("{", fonttype1, Brushes.Black, -7, -0)
                g3.DrawImage(image, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                gc.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gc.DrawString("}", fonttype1, Brushes.Black, -4, -0)
                g3.DrawImage(image, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                j = st.IndexOf("&")
                st1 = Microsoft.VisualBasic.Left(st, j)
                st2 = ""
                For m = 1 To st1.Length + 2
                    st2 = st2 & " "
                Next
                st = st.Remove(0, j) & st2
                g3.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
                a = a + 19
                k = k + 1
                s = st1
                For m = 1 To st1.Length
                    If Microsoft.VisualBasic.Left(s, 1) >= "a" And Microsoft.VisualBasic.Left(s, i) < "{" Then        ' 英字表示
                        g3.DrawString(Microsoft.VisualBasic.Left(s, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(s, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            a = a + 18
                        Else
                            a = a + 18
                        End If
                        k = k + 1
                    ElseIf Microsoft.VisualBasic.Left(s, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + a, yy)
                        a = a + 10
                        k = k + 1
                    ElseIf Microsoft.VisualBasic.Left(s, 1) >= "'" And Microsoft.VisualBasic.Left(s, 1) < ":" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(s, 1), fnt, Brushes.Black, xx + a, yy - 6 + 7)
                        a = a + 15
                        k = k + 1
                    Else
                        g3.DrawString(Microsoft.VisualBasic.Left(s, 1), fnt, Brushes.Black, xx + a, yy - 6 + 7)
                        a = a + 23
                        k = k + 1
                    End If
                    s = s.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + a - st1.Length * 16 + 10, yy + 1, xx + a + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                j = st.IndexOf("@")
                st1 = Microsoft.VisualBasic.Left(st, j)
                st2 = ""
                For m = 1 To st1.Length + 2
                    st2 = st2 & " "
                Next
                st = st.Remove(0, j) & st2
                g3.DrawString(st1, fonttype1, Brushes.Black, xx + a + 3, yy)
                a = a + st1.Length * 16
                k = k + st1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                j = st.IndexOf("¢")
                st1 = Microsoft.VisualBasic.Left(st, j)
                st2 = ""
                For m = 1 To st1.Length + 2
                    st2 = st2 & " "
                Next
                st = st.Remove(0, j) & st2
                g3.DrawString(st1, fonttype1, Brushes.Black, xx + a + 3, yy)
                If st1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                End If
                a = a + st1.Length * 16
                k = k + st1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + a + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + a + 3, yy + 8)
                a = a + 17
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then     '分数かつ約分
                st = st.Remove(0, 1) & "  "
                j = st.IndexOf("/")
                sdd = Microsoft.VisualBasic.Left(st, j)
                ' The padding, including the trailing spaces, keeps st from running out before the
                ' loop count is reached once the whole fraction has been consumed here.
                st = st.Remove(0, j + 1) & "                   　  "
                j = st.IndexOf("#")
                stt = Microsoft.VisualBasic.Left(st, j)
                st = st.Remove(0, j) & "                    　 "
                a = a + 2
                If sdd = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + a, yy)
                    a = a + 15
                    k = k + 1
                ElseIf stt = "1" Then
                    g3.DrawString(sdd, fonttype1, Brushes.Black, xx + a, yy)
                    a = a + sdd.Length * 15
                    k = k + sdd.ToString.Length
                Else
                    If sdd.ToString.Length < stt.ToString.Length Then
                        sq1 = (stt.ToString.Length - sdd.ToString.Length) * 7
                        ly = xx + a + 5
                        lin = 0
                        sq2 = 0
                        u = 0
                        n = 0
                        m = 0
                        For ii = 0 To sdd.Length - 1
                            If sdd.Substring(ii, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, ly + sq1, yy - 12)
                                sq2 = ly + 15 + 5
                                ly = ly + 15 + 2
                                lin = 6
                                n = 2
                                sqx = ly
                                sqn = sdd.Length - sdd.IndexOf("√")
                            ElseIf sdd.Substring(ii, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, ly + sq1, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, ly + sq1, yy - 4)
                                ly = ly + 14
                            ElseIf sdd.Substring(ii, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, ly + sq1 + 4, yy - 12)
                                ly = ly + 10
                            Else
                                If sdd.Substring(ii, 1) >= "a" And sdd.Substring(ii, 1) <= "z" Then
                                    g3.DrawString(sdd.Substring(ii, 1), fonttype3, Brushes.Black, ly + sq1, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(sdd.Substring(ii, 1), fonttype1, Brushes.Black, ly + sq1, yy - 12)
                                End If
                                ly = ly + 14
                            End If
                            If lin = 6 Then
                                If sdd.Substring(ii, 1) = "+" Or sdd.Substring(ii, 1) = "-" Then
                                    m = ly + 5 - 14
                                End If
                            End If
                        Next
                        If sdd.IndexOf("√") >= 0 Then
                            g3.DrawLine(pen1b, sqx + sq1, yy - 11, sqx + sq1 + (15 * sqn) - 7, yy - 11)
                        End If
                        For ii = 0 To stt.Length - 1
                            If stt.Substring(ii, 1) >= "a" And stt.Substring(ii, 1) <= "z" Then
                                g3.DrawString(stt.Substring(ii, 1), fonttype3, Brushes.Black, xx + a + 5 + (15 * ii), 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(stt.Substring(ii, 1), fonttype1, Brushes.Black, xx + a + 5 + (15 * ii), 23 + yy - 12)
                            End If
                        Next
                        p = stt.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + p + 13, 25 + yy - 12)
                        a = a + p + 7 + 5
                        k = k + stt.ToString.Length + 1
                    Else
                        sq1 = (sdd.ToString.Length - stt.ToString.Length) * 7
                        ly = xx + a + 5
                        lin = 0
                        sq2 = 0
                        u = 0
                        n = 0
                        m = 0
                        For ii = 0 To sdd.Length - 1
                            If sdd.Substring(ii, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, ly, yy - 12)
                                sq2 = ly + 15 + 5
                                ly = ly + 15 + 2
                                lin = 6
                                n = 2
                            ElseIf sdd.Substring(ii, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, ly, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, ly, yy - 4)
                                ly = ly + 14
                            ElseIf sdd.Substring(ii, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, ly + 4, yy - 12)
                                ly = ly + 10
                            Else
                                If sdd.Substring(ii, 1) >= "a" And sdd.Substring(ii, 1) <= "z" Then
                                    g3.DrawString(sdd.Substring(ii, 1), fonttype3, Brushes.Black, ly, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(sdd.Substring(ii, 1), fonttype1, Brushes.Black, ly, yy - 12)
                                End If
                                ly = ly + 14
                            End If
                            If lin = 6 Then
                                If sdd.Substring(ii, 1) = "+" Or sdd.Substring(ii, 1) = "-" Then
                                    m = ly + 5 - 14
                                End If
                            End If
                        Next
                        If lin = 6 Then
                            u = ly + 5
                            If u > m And m > 0 Then
                                g3.DrawLine(pen1b, sq2, yy - 11, m, yy - 11)
                            Else
                                g3.DrawLine(pen1b, sq2, yy - 11, u, yy - 11)
                            End If
                        End If
                        For ii = 0 To stt.Length - 1
                            If stt.Substring(ii, 1) >= "a" And stt.Substring(ii, 1) <= "z" Then
                                g3.DrawString(stt.Substring(ii, 1), fonttype3, Brushes.Black, xx + a + 5 + sq1 + n + (15 * ii), 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(stt.Substring(ii, 1), fonttype1, Brushes.Black, xx + a + 5 + sq1 + n + (15 * ii), 23 + yy - 12)
                            End If
                        Next
                        p = sdd.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + p + 7 + lin, 25 + yy - 12)
                        a = a + p + 7 + 5 + lin - 5
                        k = k + sdd.ToString.Length + 1
                    End If
                End If
            Else
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + a, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    a = a + 14
                    k = k + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        a = a + 12
                    Else
                        a = a + 28
                    End If
                    k = k + 2
                End If
            End If
            ' The wrap and punctuation rules are the same as in gyou2: break at k >= 2*su or a >
            ' 27*su, pulling a following period or comma onto the current line.
            If k >= su * 2 Or a > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + a, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                f = a
                k = 0
                yy = yy + c
                a = 0 '96/06/29
            End If
            st = st.Remove(0, 1)
        Next
        gc.Dispose()
        image.Dispose()
    End Sub
    ''' <summary>
    ''' Counts the string's bytes in Shift_JIS, which gives 1 per single-byte character and 2 per
    ''' double-byte one. gyou2 and gyou23 use this to choose the 14 px or 28 px advance. GetEncoding
    ''' throws if the running framework does not provide Shift_JIS.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        '   LenB 相当機能
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is larger.
    ''' sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab". A negative iLength passes the
    ''' test and makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        '   Right 相当機能
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is larger.
    ''' sLeft("abcde", 2) gives "ab". A negative iLength reaches Substring(0, negative), which
    ''' throws.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        '   Left 相当機能
        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If
    End Function
    ''' <summary>
    ''' Prints the sheet image. The page handler is attached before anything is shown. The print
    ''' dialog and then the page setup dialog must both return OK, and only then does Print run.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim pdoc As New PrintDocument '印刷文書(紙)を代表するコンポーネント
        AddHandler pdoc.PrintPage, AddressOf pd_PrintPage
        Dim pdialog As New PrintDialog '印刷ダイアログを表すコンポーネント
        pdialog.Document = pdoc '使用するPrintDocumentを指定する
        Dim ppdialog As New PageSetupDialog
        ppdialog.Document = pdoc
        ' PageSettings margins are in hundredths of an inch, so these preset 1.5 inch margins on
        ' every side. Setting them before ShowDialog makes them the values the page setup dialog
        ' opens with.
        ppdialog.PageSettings.Margins.Top = 150
        ppdialog.PageSettings.Margins.Bottom = 150
        ppdialog.PageSettings.Margins.Right = 150
        ppdialog.PageSettings.Margins.Left = 150
        If pdialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If ppdialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                pdoc.Print()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Scales the whole 1310x1940 sheet to fit the margin bounds as a single page, keeping its
    ''' aspect ratio.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
        Dim rect As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' Fits the sheet to the margin box by the smaller of the width and height ratios. For a
        ' 650x900 box, the ratios are 0.496 and 0.464, so the scale is 0.464 and the image drawn
        ' is 608x900 at the box's top-left corner.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        e.Graphics.DrawImage(Me.PictureBox1.Image, rect)
        ' The whole sheet goes on one page, so no further pages are requested.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Fonts chosen in Form42_Load from the bold/regular option. gyou2 and gyou23 read them, so
    ''' those methods may only run after the load handler has assigned them.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Runs when the form loads, in this order: choose the font set, copy Form41's arrays, clear
    ''' the sheet, draw titles and name boxes for both halves, lay out problems and answers for the
    ''' mode in moniti(1), and finally show img in PictureBox1.
    ''' </summary>
    Private Sub Form42_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Form41.RadioButton1 selects the bold set. Otherwise the regular fonts of the same sizes
        ' are used.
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
        Dim c As String
        Dim k, i, jj As Integer
        Dim a, b, gi1 As Integer
        Dim g1, g2, top As String
        ' Copies indices 0 to 100 of the four arrays, so problems, answers and layout codes come
        ' from Form41 as it stands when this form loads.
        For i = 0 To 100
            mondai(i) = Form41.mondai(i)
            moniti(i) = Form41.moniti(i)
            monstkota(i) = Form41.monstkota(i)
            monkotas(i) = Form41.monkotas(i)
        Next


        ' A new Bitmap starts transparent, so the sheet is filled white first so that printing and
        ' the clipboard copy get an opaque page.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' Form41.RadioButton40 chooses a "小テスト" title followed by TextBox1 at x 190. Otherwise
        ' TextBox2 is the title at x 100. The answer half repeats the same choice with "解答"
        ' appended.
        If Form41.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form41.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form41.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' Form41.RadioButton3 adds the class and name line inside a 550x60 box at the top right of
        ' each half.
        If Form41.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' a is the vertical offset of the answer half. b is how far right of each problem's column
        ' the answer lines start: 400 for layout code 2, 300 for code 3, and 350 otherwise. Modes
        ' 1 and 2 reset it to 70 when answers go under the problem.
        a = 1040
        b = 350
        If moniti(10) = 2 Then b = 400
        If moniti(10) = 3 Then b = 300
        If moniti(10) = 4 Then b = 350
        If Form41.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form41.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + a)
        Else
            g.DrawString(Form41.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + a)
        End If
        If Form41.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + a)
            g.DrawRectangle(pen1b, 740, 30 + a, 550, 60)
        End If
        ' Mode 1 problems use two columns. Odd jj goes at x 0, y 75*jj+75, and even jj at x 650, y
        ' 75*jj, so pairs share a row: problems 1 and 2 both sit at y 150, and problems 9 and 10
        ' at y 750. Problem 10 is drawn after the loop with a half-width label.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For jj = 1 To 9
                If jj Mod 2 = 0 Then
                    gyou2(650, 75 * jj, "(" + StrConv(jj.ToString, VbStrConv.Wide) + ")  " + mondai(jj), 30)
                Else
                    gyou2(0, 75 * jj + 75, "(" + StrConv(jj.ToString, VbStrConv.Wide) + ")  " + mondai(jj), 30)
                End If
            Next
            gyou2(650, 750, "(10)  " + mondai(10), 30)
        End If
        ' Mode 1 answer half: problems are drawn again 1040 px lower with a wider wrap (su = 35).
        ' Each non-empty answer among monstkota(jj), (jj+10) and (jj+20) is prefixed with "=" and
        ' placed b px right of the problem, stacked 50 px apart.
        If moniti(1) = 1 Then
            gyou2(0, 90 + a, mondai(0), 20)

            For jj = 1 To 10 Step 1
                If jj Mod 2 = 0 Then
                    If jj = 10 Then
                        gyou2(650, 750 + a, "(10)  " + mondai(10), 35)
                    Else
                        gyou2(650, 75 * jj + a, "(" + StrConv(jj.ToString, VbStrConv.Wide) + ")  " + mondai(jj), 35)
                    End If
                    ' Layout code 6 moves answers under the problem (b = 70, rows at +50 and +100)
                    ' and shows at most two of them. Once set, b keeps that value for the rest of
                    ' the loop.
                    If moniti(10) = 6 Then
                        b = 70
                        If monstkota(jj) <> "" Then
                            gyou2(b + 650, 75 * jj + a + 50, "=" + monstkota(jj), 35)
                        End If
                        If monstkota(jj + 10) <> "" Then
                            gyou2(b + 650, 75 * jj + a + 100, "=" + monstkota(jj + 10), 35)
                        End If
                    Else
                        If monstkota(jj) <> "" Then
                            gyou2(b + 650, 75 * jj + a, "=" + monstkota(jj), 35)
                        End If
                        If monstkota(jj + 10) <> "" Then
                            gyou2(b + 650, 75 * jj + a + 50, "=" + monstkota(jj + 10), 35)
                        End If
                        If monstkota(jj + 20) <> "" Then
                            gyou2(b + 650, 75 * jj + a + 100, "=" + monstkota(jj + 20), 35)
                        End If
                    End If
                Else
                    gyou2(0, 75 * jj + 75 + a, "(" + StrConv(jj.ToString, VbStrConv.Wide) + ")  " + mondai(jj), 35)
                    If moniti(10) = 6 Then
                        b = 70
                        If monstkota(jj) <> "" Then
                            gyou2(b, 75 * jj + 75 + a + 50, "=" + monstkota(jj), 35)
                        End If
                        If monstkota(jj + 10) <> "" Then
                            gyou2(b, 75 * jj + 75 + a + 100, "=" + monstkota(jj + 10), 35)
                        End If
                    Else
                        If monstkota(jj) <> "" Then
                            gyou2(b, 75 * jj + 75 + a, "=" + monstkota(jj), 35)
                        End If
                        If monstkota(jj + 10) <> "" Then
                            gyou2(b, 75 * jj + 75 + a + 50, "=" + monstkota(jj + 10), 35)
                        End If
                        If monstkota(jj + 20) <> "" Then
                            gyou2(b, 75 * jj + 75 + a + 100, "=" + monstkota(jj + 20), 35)
                        End If
                    End If

                End If
            Next
        End If
        ' Mode 2 draws the problem half exactly as mode 1 does.
        If moniti(1) = 2 Then
            gyou2(0, 90, mondai(0), 20)
            For jj = 1 To 9
                If jj Mod 2 = 0 Then
                    gyou2(650, 75 * jj, "(" + StrConv(jj.ToString, VbStrConv.Wide) + ")  " + mondai(jj), 30)
                Else
                    gyou2(0, 75 * jj + 75, "(" + StrConv(jj.ToString, VbStrConv.Wide) + ")  " + mondai(jj), 30)
                End If
            Next
            gyou2(650, 750, "(10)  " + mondai(10), 30)
        End If
        ' Mode 2 always puts the answers under the problem at x offset 70, up to three lines at
        ' +37, +74 and +111, which is tighter than mode 1's 50 px spacing.
        If moniti(1) = 2 Then
            b = 70
            gyou2(0, 90 + a, mondai(0), 20)
            For jj = 1 To 10 Step 1
                If jj Mod 2 = 0 Then
                    If jj = 10 Then
                        gyou2(650, 750 + a, "(10)  " + mondai(10), 35)
                    Else
                        gyou2(650, 75 * jj + a, "(" + StrConv(jj.ToString, VbStrConv.Wide) + ")  " + mondai(jj), 35)
                    End If
                    If monstkota(jj) <> "" Then
                        gyou2(b + 650, 75 * jj + a + 37, "=" + monstkota(jj), 35)
                    End If
                    If monstkota(jj + 10) <> "" Then
                        gyou2(b + 650, 75 * jj + a + 74, "=" + monstkota(jj + 10), 35)
                    End If
                    If monstkota(jj + 20) <> "" Then
                        gyou2(b + 650, 75 * jj + a + 111, "=" + monstkota(jj + 20), 35)
                    End If
                Else
                    gyou2(0, 75 * jj + 75 + a, "(" + StrConv(jj.ToString, VbStrConv.Wide) + ")  " + mondai(jj), 35)
                    If monstkota(jj) <> "" Then
                        gyou2(b, 75 * jj + 75 + a + 37, "=" + monstkota(jj), 35)
                    End If
                    If monstkota(jj + 10) <> "" Then
                        gyou2(b, 75 * jj + 75 + a + 74, "=" + monstkota(jj + 10), 35)
                    End If
                    If monstkota(jj + 20) <> "" Then
                        gyou2(b, 75 * jj + 75 + a + 111, "=" + monstkota(jj + 20), 35)
                    End If

                End If
            Next
        End If
        ' Layout code 3 makes the rule under each vertical arithmetic problem 30 px longer.
        If moniti(10) = 3 Then
            gi1 = 30
        Else
            gi1 = 0
        End If
        ' Mode 4 splits each problem at two backslashes into c, g1 and g2. It draws c on the top
        ' row, g1 to the left of g2 on the row below, and a rule 72 px under the label. For
        ' "12\x\34", c is "12", g1 is "x" and g2 is "34". A problem without two backslashes makes
        ' Substring throw.
        If moniti(1) = 4 Then         ' 筆算　タテ
            gyou2(0, 90, mondai(0), 20)
            For jj = 1 To 10
                c = ""
                g1 = ""
                g2 = ""
                top = mondai(jj)
                k = top.IndexOf("\")
                c = top.Substring(0, k)
                top = top.Substring(k + 1)
                k = top.IndexOf("\")
                g1 = top.Substring(0, k)
                g2 = top.Substring(k + 1)
                If jj Mod 2 = 0 Then
                    If jj = 10 Then
                        ' Problem 10's label uses half-width digits. The other labels are
                        ' converted to full-width.
                        gyou2(650, 75 * jj, "(" + jj.ToString + ")", 30)
                    Else
                        gyou2(650, 75 * jj, "(" + StrConv(jj.ToString, VbStrConv.Wide) + ")", 30)
                    End If
                    gyou2(750, 75 * jj + 30, g1, 15)
                    gyou2(790, 75 * jj, c, 15)
                    gyou2(790, 75 * jj + 30, g2, 15)
                    g.DrawLine(pen1b, 750, 75 * jj + 72, 930 + gi1, 75 * jj + 72)
                Else
                    gyou2(0, 75 * jj + 75, "(" + StrConv(jj.ToString, VbStrConv.Wide) + ")", 30)
                    gyou2(100, 75 * jj + 75 + 30, g1, 15)
                    gyou2(140, 75 * jj + 75, c, 15)
                    gyou2(140, 75 * jj + 75 + 30, g2, 15)
                    g.DrawLine(pen1b, 100, 75 * jj + 75 + 72, 280 + gi1, 75 * jj + 75 + 72)
                End If
            Next
        End If
        ' b is cleared here so the mode 4 answer half uses the same x positions as the problem
        ' half.
        b = 0
        If moniti(1) = 4 Then
            gyou2(0, 90 + a, mondai(0), 20)
            For jj = 1 To 10
                c = ""
                g1 = ""
                g2 = ""
                top = mondai(jj)
                k = top.IndexOf("\")
                c = top.Substring(0, k)
                top = top.Substring(k + 1)
                k = top.IndexOf("\")
                g1 = top.Substring(0, k)
                g2 = top.Substring(k + 1)
                If jj Mod 2 = 0 Then
                    If jj = 10 Then
                        gyou2(650, 75 * jj + a, "(" + jj.ToString + ")", 30)
                    Else
                        gyou2(650, 75 * jj + a, "(" + StrConv(jj.ToString, VbStrConv.Wide) + ")", 30)
                    End If
                    gyou2(750 + b, 75 * jj + 30 + a, g1, 15)
                    gyou2(750 + b + 40, 75 * jj + a, c, 15)
                    gyou2(750 + b + 40, 75 * jj + 30 + a, g2, 15)
                    g.DrawLine(pen1b, 650 + b + 100, 75 * jj + 72 + a, 650 + b + 100 + 180 + gi1, 75 * jj + 72 + a)

                    ' The answer monkotas(jj) is written in the top row's column, 60 px down and
                    ' so just under the rule, in both the left and right column cases.
                    gyou2(750 + b + 40, 75 * jj + 60 + a, monkotas(jj), 15)
                Else
                    gyou2(0 + b, 75 * jj + 75 + a, "(" + StrConv(jj.ToString, VbStrConv.Wide) + ")", 30)
                    gyou2(100 + b, 75 * jj + 75 + 30 + a, g1, 15)
                    gyou2(100 + b + 40, 75 * jj + 75 + a, c, 15)
                    gyou2(100 + b + 40, 75 * jj + 75 + 30 + a, g2, 15)
                    g.DrawLine(pen1b, 100 + b, 75 * jj + 75 + 72 + a, 280 + b + gi1, 75 * jj + 75 + 72 + a)
                    gyou2(140 + b, 75 * jj + 75 + 60 + a, monkotas(jj), 15)
                End If
            Next
        End If
        ' Showing img makes it the source for both printing and clipboard copy. Every drawing step
        ' must finish before this line.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Asks first and copies only on Yes. Passing True to SetDataObject keeps the image on the
    ''' clipboard after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        Dim hantei As DialogResult
        hantei = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
        '「はい」以外の時には、何もしない
        If hantei <> Windows.Forms.DialogResult.Yes Then
            Return
        End If
        With PictureBox1
            If Not (.Image Is Nothing) Then
                Clipboard.SetDataObject(.Image, True)
            End If
        End With
        MessageBox.Show("クリックボードにコピーしました。")
    End Sub
End Class
