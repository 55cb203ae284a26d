''' <summary>
''' Generates sets of ten exercises on multiplying, dividing and squaring monomials with random
''' signed coefficients, works out each answer, and draws the set on the img bitmap shown in
''' PictureBox1. Each generator fills monst with the heading and questions, mkota with answers and
''' stkota with intermediate steps. All three use a one-character markup that Gyou2 turns into
''' fractions, tall brackets, small exponents and roots while wrapping long rows. Every generator
''' calls syoki first, and Button12 later redraws the current set with its answers. Several buttons
''' copy the working arrays into mondai, monkotas, moniti and monstkota before reopening another
''' form, so those copies reflect the set generated last.
''' </summary>
Public Class Form31
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    Public pic As New Bitmap(600, 610)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' img is the sheet every generator clears, draws on through g and then assigns to
    ''' PictureBox1.Image. It is 1300 pixels wide, more than the rows need: they start at x = 0 and
    ''' wrap once a passes 27 × su pixels, which is at most 27 × 30 = 810 for the widths used in
    ''' this class, so a row's last characters still land inside the bitmap.
    ''' </summary>
    Dim img As New Bitmap(1300, 610)
    ''' <summary>
    ''' g is created once and lives as long as the form. syoki, Gyou2, Gkakko and every generator
    ''' draw through it, so all of them paint the same img.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 610)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    Dim img22 As New Bitmap(600, 610)
    Dim g22 As Graphics = Graphics.FromImage(img22)
    ''' <summary>
    ''' img3 with g3 is a second drawing surface, 1090 × 140, that Kakko and Gyou23 draw on instead
    ''' of img.
    ''' </summary>
    Dim img3 As New Bitmap(1090, 140)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Public img4 As New Bitmap(600, 610)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' fnt is the upright 20-point body face for ordinary characters, fraction digits, √ and the
    ''' stretched brackets. Gyou2's fixed advances of 14 pixels for a narrow character and 28 for a
    ''' wide one are paired with this size, so changing it leaves glyphs overlapping or spread
    ''' apart.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    ''' <summary>
    ''' fnti is the italic face for text between $ markers, for which Gyou2 budgets 32 pixels per
    ''' character.
    ''' </summary>
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fntc is the 26-point face of the { that Kakko and Gkakko draw on a scratch bitmap and then
    ''' stretch vertically.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' fntcc is the italic face Gyou2 uses for letters in running text, under a root and in
    ''' fraction parts, so letters stand apart from the upright digits drawn in fnt.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' fntt, at 12 points, draws every small exponent digit (2, 3 or 4) that Gyou2 places beside
    ''' the 20-point text.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)   '20200125追加
    ''' <summary>
    ''' pen1b, one pixel wide, draws every line Gyou2 makes: fraction bars, root overlines and the
    ''' arc over ¢ text.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    ''' <summary>
    ''' One Random serves the whole life of the form, so each generator click continues the same
    ''' sequence rather than starting a new generator.
    ''' </summary>
    Dim rnd As New System.Random
    ''' <summary>
    ''' The mon arrays are public copies that the copy-and-open buttons fill from miti, mkota, monst
    ''' and stkota just before another form is shown. Each holds 101 entries; the buttons write
    ''' indices 0 to 10 of moniti, monkotas and mondai and all of monstkota.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(100) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' monst and mkota hold one set in Gyou2 markup: monst(0) is the heading, monst(1) to monst(10)
    ''' the questions and mkota(1) to mkota(10) the answers. Every generator run overwrites indices
    ''' 1 to 10.
    ''' </summary>
    Public mkota(20) As String
    Public monst(20) As String
    ''' <summary>
    ''' stkota has three slots per question x: x holds a written-out intermediate expression, x + 10
    ''' the next step or the answer, and x + 20 the answer or an empty string, so one run writes
    ''' indices 1 to 30.
    ''' </summary>
    Public stkota(100) As String
    Public itist(20) As Integer
    ''' <summary>
    ''' miti receives fixed codes from the generators, miti(1) = 1 in every one and miti(10) = 3 in
    ''' Mon1 to Mon3, and travels to moniti with the other arrays.
    ''' </summary>
    Public miti(20) As Integer

    ''' <summary>
    ''' Returns the Shift_JIS byte count. Gyou2 compares it with the character count to tell a
    ''' one-byte character (equal counts) from a two-byte one. An empty string gives 0, and Nothing
    ''' makes GetByteCount throw.
    ''' </summary>
    Public Shared Function LenB(stTarget As String) As Integer
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function


    ''' <summary>
    ''' 右の文字列を指定されたByte数分取得します
    ''' </summary>
    ''' <param name="stTarget">切り出し元となる文字列を指定します</param>
    ''' <param name="iLength">切り出すByte数を指定します</param>
    ''' <returns>切り出し後の文字列を取得します</returns>
    ''' <remarks>1文字を1バイトと考えます</remarks>
    Public Shared Function SRight(stTarget As String, iLength As Integer) As String
        ' When the string is long enough, Substring keeps the last iLength characters, e.g.
        ' ("abcdef", 2) gives "ef" and 0 gives "". A longer request returns the whole string. A
        ' negative iLength also passes this test and makes Substring throw, and Nothing for
        ' stTarget fails on .Length.
        If (iLength) <= (stTarget.Length) Then
            SRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            SRight = stTarget
        End If
    End Function

    ''' <summary>
    ''' 左の文字列を指定されたByte数分取得します
    ''' </summary>
    ''' <param name="stTarget">切り出し元となる文字列を指定します</param>
    ''' <param name="iLength">切り出すByte数を指定します</param>
    ''' <returns>切り出し後の文字列を取得します</returns>
    ''' <remarks>1文字を1バイトと考えます</remarks>
    Public Shared Function SLeft(stTarget As String, iLength As Integer) As String
        ' Keeps the first iLength characters, e.g. ("abcdef", 2) gives "ab". A request longer than
        ' the string returns it whole, and a negative one passes this test and makes Substring
        ' throw.
        If (iLength) <= (stTarget.Length) Then
            SLeft = stTarget.Substring(0, iLength)
        Else
            SLeft = stTarget
        End If
    End Function
    ''' <summary>
    ''' Draws a { in fntc on a white 30 × 60 scratch bitmap and stretches it onto img3 at (xx − 10,
    ''' yy − 13), 30 pixels wide and bai pixels tall, so bai = 120 doubles the glyph's height. The
    ''' white background is copied as well, covering whatever img3 held inside that 30 × bai box.
    ''' The scratch bitmap and its Graphics are disposed before returning.
    ''' </summary>
    Sub Kakko(xx As Integer, yy As Integer, bai As Integer)

        Dim img5 As New Bitmap(30, 60)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        g5.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g5.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img5, xx - 10, yy - 13, 30, bai)
        g5.Dispose()
        img5.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the same stretched { as Kakko, with the same offsets and the same white box, but onto
    ''' img through g, the surface the generators show.
    ''' </summary>
    Sub Gkakko(xx As Integer, yy As Integer, bai As Integer)

        Dim img5 As New Bitmap(30, 60)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        g5.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g5.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img5, xx - 10, yy - 13, 30, bai)
        g5.Dispose()
        img5.Dispose()
    End Sub

    ''' <summary>
    ''' Lays out one markup string on img from (xx, yy + 12). Each pass takes the first character of
    ''' st, draws it or the construct it opens, and then drops one character. It advances a, the
    ''' pixel offset from xx, and b, a width count of 1 for a narrow character and 2 for a wide one.
    ''' su sets the line length, and past it the text wraps to a new line. Markers are single
    ''' characters; #, $, &amp;, @ and ¢ consume everything up to their closing partner in one pass.
    ''' </summary>
    Sub Gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim x, h, ygen, ys, a, b, c, d, e, bb, yd1, ha, ns1, ns2, op, sp, xxx, ssu As Integer
        Dim f, q, k As String
        Dim gp As Boolean
        Dim img5 As New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        ' An empty st returns before drawing anything. The scratch bitmap is disposed first
        ' because the cleanup at the end of the method is skipped.
        If st = "" Then
            g5.Dispose()
            img5.Dispose()
            Exit Sub
        End If
        ' gp chooses the lower of two baselines for fraction denominators. Þ sets it and Ý clears
        ' it, and a √ drawn inside a denominator also sets it.
        gp = False                     '20190822追加
        ' Each wrapped line drops ygen = 40 pixels. With the 12-pixel shift on the next line,
        ' lines begin at yy + 12, yy + 52, yy + 92 and so on.
        ygen = 40
        yy += 12
        a = 0
        b = 0

        ' The pass count is fixed from the starting length, while st loses one character per pass.
        ' Constructs that consume several characters in one pass pad st with spaces, so the Remove
        ' at the bottom never meets an empty string. The leftover passes then lay out those spaces
        ' as blank 14-pixel characters, which also count toward the wrap test.
        For z = 1 To st.Length
            ' Þ and Ý take no width and draw nothing; they only switch gp.
            If Strings.Left(st, 1) = "Þ" Then       '20190822追加
                gp = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    gp = False
                Else
                    ' Letters passing this test are drawn in italic fntcc, 4 pixels above the text
                    ' line. m and w get 22 pixels and every other letter 15, and each letter adds
                    ' 1 to b.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, z) < "{" Then
                        g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            a += 22
                        Else
                            a += 15
                        End If
                        b += 1
                    Else
                        ' $text$ draws the enclosed text in one call with fnti. After the opening
                        ' $ is dropped, e indexes the closing $ and f takes the text before it. st
                        ' is then cut to begin at that $, which the Remove at the end of the pass
                        ' discards. The closing $ is required: without it e is −1 and Strings.Left
                        ' throws. Width is 32 pixels per character, so "$ab$" advances 64 and adds
                        ' 2 to b.
                        If Strings.Left(st, 1) = "$" Then '20200818追加
                            st = st.Remove(0, 1) & "   "
                            e = st.IndexOf("$")
                            f = Strings.Left(st, e)
                            k = ""
                            For h = 1 To f.Length + 2
                                k = k & " "
                            Next
                            st = st.Remove(0, e) + k
                            g.DrawString(f, fnti, Brushes.Black, xx + a + 3, yy)
                            a += f.Length * 32
                            b += f.Length
                        Else
                            ' Ò and Ó draw a small 2 or 3 raised 12 pixels. The generators put Ò
                            ' right after a closing Ì to square a bracketed fraction, as in
                            ' Í#2/3#xÌÒ.
                            If Strings.Left(st, 1) = "Ò" Then
                                g.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy - 12)
                                a += 12
                                b += 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then
                                    g.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy - 12)
                                    a += 12
                                    b += 1
                                Else
                                    ' ~ and ¡ draw a small 3 or 4 at the line's own top instead of
                                    ' raised; Mon11 writes x~ for x cubed.
                                    If Strings.Left(st, 1) = "~" Then
                                        g.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy)
                                        a += 12
                                        b += 1
                                    Else
                                        If Strings.Left(st, 1) = "¡" Then
                                            g.DrawString("4", fntt, Brushes.Black, xx + a + 3, yy)
                                            a += 12
                                            b += 1
                                        Else  '20200128追加から
                                            ' Í, Ì, Ú and Ù draw (, ), { and } at double height.
                                            ' The glyph goes onto the white 50 × 100 scratch
                                            ' image, which is stretched to 50 × 200 at yy − 12 so
                                            ' it reaches past a fraction's denominator row. The
                                            ' white background is copied too, blanking a 50 × 200
                                            ' box on img. That box reaches 188 pixels below yy, so
                                            ' rows must be drawn from the top down: later rows
                                            ' paint over the blank instead of being wiped by it.
                                            If Strings.Left(st, 1) = "Í" Then
                                                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g5.DrawString("(", fnt, Brushes.Black, -7, 0)
                                                g.DrawImage(img5, xx + a + 5, yy - 12, 50, 200)
                                                a += 11
                                                b += 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then
                                                    g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g5.DrawString(")", fnt, Brushes.Black, -4, 0)
                                                    g.DrawImage(img5, xx + a + 3, yy - 12, 50, 200)
                                                    ' Closing brackets advance 14 − 5 + 3 = 12 pixels,
                                                    ' one more than the 11 used for opening ones.
                                                    a += 14 - 5 + 3
                                                    b += 1
                                                Else
                                                    If Strings.Left(st, 1) = "Ú" Then
                                                        g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                        g5.DrawString("{", fnt, Brushes.Black, -7, 0)
                                                        g.DrawImage(img5, xx + a + 5, yy - 12, 50, 200)
                                                        a += 11
                                                        b += 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then
                                                            g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                            g5.DrawString("}", fnt, Brushes.Black, -4, 0)
                                                            g.DrawImage(img5, xx + a + 3, yy - 12, 50, 200)
                                                            a += 14 - 5 + 3
                                                            b += 1
                                                        Else
                                                            ' &text& draws √ and then the text under a rule.
                                                            ' After the opening & is dropped, e indexes the
                                                            ' closing & and f takes the text. st is cut to start
                                                            ' at that &, which is discarded at the end of the
                                                            ' pass. As with $, a missing closing & makes
                                                            ' Strings.Left throw.
                                                            If Strings.Left(st, 1) = "&" Then
                                                                st = st.Remove(0, 1) & "   "
                                                                e = st.IndexOf("&")
                                                                f = Strings.Left(st, e)
                                                                k = ""
                                                                For h = 1 To f.Length + 2
                                                                    k = k & " "
                                                                Next
                                                                st = st.Remove(0, e) + k
                                                                g.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
                                                                a += 22
                                                                ' ys is taken after the 22-pixel advance for the √
                                                                ' glyph, so the rule begins where the content does.
                                                                ys = a
                                                                ' Each inner pass reads the first character of f and
                                                                ' removes it at the end, so the loop walks f once.
                                                                ' Tested letters use fntcc with the same 22 or 15
                                                                ' pixel widths as outside, and ^ draws a small 2 in
                                                                ' 12 pixels. Characters passing the second test take
                                                                ' 14 pixels and the rest 28. Every character adds 1
                                                                ' to b.
                                                                For x = 1 To f.Length
                                                                    If Strings.Left(f, 1) >= "a" And Strings.Left(f, z) < "{" Then
                                                                        g.DrawString(Strings.Left(f, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 2)
                                                                        If Strings.Left(f, 1) = "m" Or Strings.Left(f, 1) = "w" Then
                                                                            a += 22
                                                                        Else
                                                                            a += 15
                                                                        End If
                                                                        b += 1
                                                                    Else  '20200817追加
                                                                        If Strings.Left(f, 1) = "^" Then
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy)
                                                                            a += 12
                                                                            b += 1
                                                                        Else
                                                                            g.DrawString(Strings.Left(f, 1), fnt, Brushes.Black, xx + a, yy)
                                                                            If Strings.Left(f, 1) >= "(" And Strings.Left(f, z) < ":" Then '20210413追加
                                                                                a += 14  '20200817追加から
                                                                                b += 1
                                                                            Else
                                                                                a += 28
                                                                                b += 1
                                                                            End If
                                                                        End If
                                                                    End If  '1211a追加
                                                                    f = f.Remove(0, 1)  '20200817追加から
                                                                Next
                                                                ' The rule runs at yy + 1, along the top of the
                                                                ' text, from ys to the final a, so it spans exactly
                                                                ' the content laid out in the loop.
                                                                g.DrawLine(pen1b, xx + ys, yy + 1, xx + a, yy + 1)  '20200817追加から
                                                            Else  '20200126追加から
                                                                ' @text@ draws the enclosed text upright in fnt in
                                                                ' one call, budgeting 16 pixels per character:
                                                                ' "@ABC@" advances 48 and adds 3 to b.
                                                                If Strings.Left(st, 1) = "@" Then
                                                                    st = st.Remove(0, 1) & "   "
                                                                    e = st.IndexOf("@")
                                                                    f = Strings.Left(st, e)
                                                                    k = ""
                                                                    For h = 1 To f.Length + 2
                                                                        k = k & " "
                                                                    Next
                                                                    st = st.Remove(0, e) + k
                                                                    g.DrawString(f, fnt, Brushes.Black, xx + a + 3, yy)
                                                                    a += f.Length * 16
                                                                    b += f.Length
                                                                Else '20200126追加から
                                                                    ' ¢text¢ draws the text and, over it, the upper half
                                                                    ' of an ellipse 10 pixels tall. DrawArc sweeps 170
                                                                    ' degrees clockwise from 185, running from just past
                                                                    ' the left end over the top to just short of the
                                                                    ' right. The ellipse is 24 pixels wide for two
                                                                    ' characters and 36 otherwise and starts 5 pixels
                                                                    ' right of the text. Width is 16 pixels per
                                                                    ' character, as for @.
                                                                    If Strings.Left(st, 1) = "¢" Then
                                                                        st = st.Remove(0, 1) & "   "
                                                                        e = st.IndexOf("¢")
                                                                        f = Strings.Left(st, e)
                                                                        k = ""
                                                                        For h = 1 To f.Length + 2
                                                                            k = k & " "
                                                                        Next
                                                                        st = st.Remove(0, e) + k
                                                                        g.DrawString(f, fnt, Brushes.Black, xx + a + 3, yy)
                                                                        If f.Length = 2 Then
                                                                            g.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If
                                                                        a += f.Length * 16
                                                                        b += f.Length
                                                                    Else
                                                                        ' Æ stacks + over −, 10 pixels apart, as one
                                                                        ' 17-pixel symbol counting 1 toward b.
                                                                        If Strings.Left(st, 1) = "Æ" Then
                                                                            g.DrawString("+", fnt, Brushes.Black, xx + a + 3, yy - 2)
                                                                            g.DrawString("-", fnt, Brushes.Black, xx + a + 3, yy + 8)
                                                                            a += 17
                                                                            b += 1
                                                                        Else
                                                                            ' ^ draws a small 2 at yy rather than raised, so in
                                                                            ' the 12-point fntt its top lines up with the top of
                                                                            ' the 20-point text. The generators write it
                                                                            ' straight after a letter, as x^ for x squared.
                                                                            If Strings.Left(st, 1) = "^" Then  '20200818追加
                                                                                g.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy)
                                                                                a += 12
                                                                                b += 1
                                                                            Else '200818追加
                                                                                If Strings.Left(st, 1) = "Ò" Then
                                                                                    g.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy - 12)
                                                                                    a += 12
                                                                                    b += 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then
                                                                                        g.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy - 12)
                                                                                        a += 12
                                                                                        b += 1
                                                                                    Else
                                                                                        ' #num/den# draws a fraction. After the opening # is
                                                                                        ' dropped, f takes the text before the / and q the
                                                                                        ' text before the closing #. st is cut to start at
                                                                                        ' that #, which the Remove at the end of the pass
                                                                                        ' discards. Both the / and the closing # are
                                                                                        ' required: a missing one makes IndexOf return −1
                                                                                        ' and Strings.Left throw.
                                                                                        If Strings.Left(st, 1) = "#" Then
                                                                                            st = st.Remove(0, 1) & "  "
                                                                                            e = st.IndexOf("/")
                                                                                            f = Strings.Left(st, e)    '分子の時
                                                                                            st = st.Remove(0, e + 1) & "                   　  "
                                                                                            e = st.IndexOf("#")
                                                                                            q = Strings.Left(st, e)    '分母の時
                                                                                            st = st.Remove(0, e) & "                    　 "

                                                                                            ' a steps 2 pixels before every fraction form,
                                                                                            ' including the two shortcuts that follow.
                                                                                            a += 2
                                                                                            ' A numerator of exactly "0" prints a lone 0. A
                                                                                            ' denominator of exactly "1" prints the numerator
                                                                                            ' inline with no bar, at 15 pixels per character. So
                                                                                            ' "#0/7#" reads 0 and "#6/1#" reads 6.
                                                                                            If f = "0" Then
                                                                                                g.DrawString("0", fnt, Brushes.Black, xx + a, yy)
                                                                                                a += 15
                                                                                                b += 1
                                                                                            Else
                                                                                                If q = "1" Then
                                                                                                    g.DrawString(f, fnt, Brushes.Black, xx + a, yy)
                                                                                                    a += f.Length * 15
                                                                                                    b += f.ToString.Length
                                                                                                Else        '以降 20200705追加

                                                                                                    ' When the numerator has fewer characters, bb = 7
                                                                                                    ' pixels per missing character shifts it right to
                                                                                                    ' centre it over the denominator; "#1/12#" gives bb
                                                                                                    ' = 7. The numerator row is drawn at yy − 12 from
                                                                                                    ' yd1 = xx + a + 5. The denominator row is drawn at
                                                                                                    ' yy + 11 from the same x, 15 pixels per character.
                                                                                                    If f.ToString.Length < q.ToString.Length Then
                                                                                                        bb = (q.ToString.Length - f.ToString.Length) * 7
                                                                                                        yd1 = xx + a + 5
                                                                                                        ha = 0
                                                                                                        ns1 = 0
                                                                                                        ns2 = 0
                                                                                                        sp = 0
                                                                                                        op = 0
                                                                                                        ' Numerator advances are 17 pixels for √, 10 for a
                                                                                                        ' small ^, and 14 for Æ and everything else. A √
                                                                                                        ' also records xxx, where the root's content begins,
                                                                                                        ' and ssu, the characters from the √ to the end of
                                                                                                        ' the numerator, which size the overline drawn after
                                                                                                        ' the loop.
                                                                                                        For w = 0 To f.Length - 1

                                                                                                            If f.Substring(w, 1) = "√" Then
                                                                                                                g.DrawString("√", fnt, Brushes.Black, yd1 + bb, yy - 12)
                                                                                                                ns1 = yd1 + 15 + 5
                                                                                                                yd1 += 15 + 2
                                                                                                                ha = 6
                                                                                                                sp = 2  '20210411追加
                                                                                                                xxx = yd1
                                                                                                                ssu = f.Length - f.IndexOf("√")

                                                                                                            Else
                                                                                                                If f.Substring(w, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fnt, Brushes.Black, yd1 + bb, yy - 14)
                                                                                                                    g.DrawString("-", fnt, Brushes.Black, yd1 + bb, yy - 4)
                                                                                                                    yd1 += 14
                                                                                                                Else
                                                                                                                    If f.Substring(w, 1) = "^" Then
                                                                                                                        g.DrawString("2", fntt, Brushes.Black, yd1 + bb + 4, yy - 12)
                                                                                                                        yd1 += 10
                                                                                                                    Else
                                                                                                                        ' Numerator letters from a to z are italic and drawn
                                                                                                                        ' 3 pixels higher than the digits, still shifted by
                                                                                                                        ' bb.
                                                                                                                        If f.Substring(w, 1) >= "a" And f.Substring(w, 1) <= "z" Then '20211002変更
                                                                                                                            g.DrawString(f.Substring(w, 1), fntcc, Brushes.Black, yd1 + bb, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g.DrawString(f.Substring(w, 1), fnt, Brushes.Black, yd1 + bb, yy - 12)
                                                                                                                        End If
                                                                                                                        yd1 += 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                                If ha = 6 Then
                                                                                                                    If f.Substring(w, 1) = "+" Or f.Substring(w, 1) = "-" Then
                                                                                                                        op = yd1 + 5 - 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The overline is drawn whenever the numerator holds
                                                                                                        ' a √. It is 15 pixels per character
                                                                                                        ' from the √ onward, less 7, drawn at yy - 11 just
                                                                                                        ' above the numerator digits.
                                                                                                        If f.IndexOf("√") >= 0 Then
                                                                                                            g.DrawLine(pen1b, xxx + bb, yy - 11, xxx + bb + 15 * ssu - 7, yy - 11)   '20210411追加しました
                                                                                                        End If

                                                                                                        ' Each denominator character gets a fixed 15-pixel
                                                                                                        ' slot from xx + a + 5, whatever its glyph. ß and á
                                                                                                        ' draw a √ with an overline 10 or 25 pixels long,
                                                                                                        ' starting 25 pixels past the √'s slot. They also
                                                                                                        ' set gp, which lowers the following denominator
                                                                                                        ' characters from yy + 11 to yy + 15. gp is not
                                                                                                        ' cleared when the fraction ends, only by a Ý.
                                                                                                        For w = 0 To q.Length - 1

                                                                                                            If q.Substring(w, 1) >= "a" And q.Substring(w, 1) <= "z" Then '20211002変更
                                                                                                                g.DrawString(q.Substring(w, 1), fntcc, Brushes.Black, xx + a + 5 + 15 * w, 23 + yy - 12 - 5 + 2)
                                                                                                            Else   '20200822追加から
                                                                                                                If q.Substring(w, 1) = "^" Then
                                                                                                                    g.DrawString("2", fntt, Brushes.Black, xx + a + 5 + 15 * w, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If q.Substring(w, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fnt, Brushes.Black, xx + a + 5 + 15 * w, 23 + yy - 8)
                                                                                                                        gp = True
                                                                                                                        g.DrawLine(pen1b, xx + a + 15 + 15 * (w + 1), 25 + yy - 9, xx + a + 15 + 15 * (w + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If q.Substring(w, 1) = "á" Then
                                                                                                                            g.DrawString("√", fnt, Brushes.Black, xx + a + 5 + 15 * w, 23 + yy - 8)
                                                                                                                            gp = True
                                                                                                                            g.DrawLine(pen1b, xx + a + 15 + 15 * (w + 1), 25 + yy - 9, xx + a + 15 + 15 * (w + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If gp = False Then
                                                                                                                                g.DrawString(q.Substring(w, 1), fnt, Brushes.Black, xx + a + 5 + 15 * w, 23 + yy - 12) '20200822追加
                                                                                                                            Else
                                                                                                                                g.DrawString(q.Substring(w, 1), fnt, Brushes.Black, xx + a + 5 + 15 * w, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If

                                                                                                        Next
                                                                                                        ' c = 13 pixels per denominator character + 5. The
                                                                                                        ' bar runs at yy + 13 from xx + a + 5 to xx + a + c
                                                                                                        ' + 13, and a moves past it by c + 12. For "#1/12#",
                                                                                                        ' c = 31, the bar ends at xx + a + 44, a grows by
                                                                                                        ' 43, and b grows by 3, one per denominator
                                                                                                        ' character plus one.
                                                                                                        c = ((q.ToString.Length) * 13) + 5
                                                                                                        g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + c + 13, 25 + yy - 12)
                                                                                                        a = a + c + 7 + 5
                                                                                                        b = b + q.ToString.Length + 1
                                                                                                    Else

                                                                                                        ' When the numerator is at least as long, bb instead
                                                                                                        ' shifts the shorter denominator right, and equal
                                                                                                        ' lengths give bb = 0. For example, "#12/5#" gives
                                                                                                        ' bb = 7, so the 5 starts 7 pixels right of the
                                                                                                        ' numerator's first digit.
                                                                                                        bb = (f.ToString.Length - q.ToString.Length) * 7
                                                                                                        yd1 = xx + a + 5
                                                                                                        ha = 0
                                                                                                        ns1 = 0
                                                                                                        ns2 = 0
                                                                                                        sp = 0
                                                                                                        op = 0
                                                                                                        For w = 0 To f.Length - 1

                                                                                                            ' A √ here sets ha = 6, which widens the bar and the
                                                                                                            ' final advance by 6 pixels, and sp = 2, which moves
                                                                                                            ' the denominator 2 pixels right. ns1, 3 pixels past
                                                                                                            ' where the root's content starts, becomes the
                                                                                                            ' overline's left end.
                                                                                                            If f.Substring(w, 1) = "√" Then
                                                                                                                g.DrawString("√", fnt, Brushes.Black, yd1, yy - 12)
                                                                                                                ns1 = yd1 + 15 + 5
                                                                                                                yd1 += 15 + 2
                                                                                                                ha = 6
                                                                                                                sp = 2
                                                                                                            Else
                                                                                                                If f.Substring(w, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fnt, Brushes.Black, yd1, yy - 14)
                                                                                                                    g.DrawString("-", fnt, Brushes.Black, yd1, yy - 4)
                                                                                                                    yd1 += 14
                                                                                                                Else
                                                                                                                    If f.Substring(w, 1) = "^" Then
                                                                                                                        g.DrawString("2", fntt, Brushes.Black, yd1 + 4, yy - 12)
                                                                                                                        yd1 += 10
                                                                                                                    Else
                                                                                                                        If f.Substring(w, 1) >= "a" And f.Substring(w, 1) <= "z" Then '20211002変更
                                                                                                                            g.DrawString(f.Substring(w, 1), fntcc, Brushes.Black, yd1, yy - 12 - 5)
                                                                                                                        Else
                                                                                                                            g.DrawString(f.Substring(w, 1), fnt, Brushes.Black, yd1, yy - 12)
                                                                                                                        End If
                                                                                                                        yd1 += 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                                If ha = 6 Then
                                                                                                                    If f.Substring(w, 1) = "+" Or f.Substring(w, 1) = "-" Then
                                                                                                                        op = yd1 + 5 - 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The overline runs at yy − 11 from ns1 to ns2, 5
                                                                                                        ' pixels past the numerator's end, or stops at op
                                                                                                        ' when a + or − followed the √. Take "√3+1" starting
                                                                                                        ' at yd1 = X: ns1 = X + 20, the 3 fills X + 17 to X
                                                                                                        ' + 31, op = X + 36 and ns2 = X + 64. The line
                                                                                                        ' therefore covers only the 3.
                                                                                                        If ha = 6 Then
                                                                                                            ns2 = yd1 + 5
                                                                                                            If ns2 > op And op > 0 Then
                                                                                                                g.DrawLine(pen1b, ns1, yy - 11, op, yy - 11)
                                                                                                            Else
                                                                                                                g.DrawLine(pen1b, ns1, yy - 11, ns2, yy - 11)
                                                                                                            End If
                                                                                                        End If
                                                                                                        ' Denominator slots start at xx + a + 5 + bb + sp
                                                                                                        ' and are 15 pixels apart. ß, á and gp work as in
                                                                                                        ' the shorter-numerator branch.
                                                                                                        For w = 0 To q.Length - 1

                                                                                                            If q.Substring(w, 1) >= "a" And q.Substring(w, 1) <= "z" Then
                                                                                                                g.DrawString(q.Substring(w, 1), fntcc, Brushes.Black, xx + a + 5 + bb + sp + 15 * w, 23 + yy - 12 - 5 + 2) '20200822追加
                                                                                                            Else   '20200822追加から
                                                                                                                If q.Substring(w, 1) = "^" Then
                                                                                                                    g.DrawString("2", fntt, Brushes.Black, xx + a + 5 + bb + sp + 15 * w, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If q.Substring(w, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fnt, Brushes.Black, xx + a + 5 + bb + sp + 15 * w, 23 + yy - 8)
                                                                                                                        gp = True
                                                                                                                        g.DrawLine(pen1b, xx + a + 15 + bb + sp + 15 * (w + 1), 25 + yy - 9, xx + a + 15 + bb + sp + 15 * (w + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If q.Substring(w, 1) = "á" Then
                                                                                                                            g.DrawString("√", fnt, Brushes.Black, xx + a + 5 + bb + sp + 15 * w, 23 + yy - 8)
                                                                                                                            gp = True
                                                                                                                            g.DrawLine(pen1b, xx + a + 15 + bb + sp + 15 * (w + 1), 25 + yy - 9, xx + a + 15 + bb + sp + 15 * (w + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If gp = False Then
                                                                                                                                g.DrawString(q.Substring(w, 1), fnt, Brushes.Black, xx + a + 5 + bb + sp + 15 * w, 23 + yy - 12)  '20200822追加
                                                                                                                            Else
                                                                                                                                g.DrawString(q.Substring(w, 1), fnt, Brushes.Black, xx + a + 5 + bb + sp + 15 * w, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If  '20200822追加から
                                                                                                                End If
                                                                                                            End If

                                                                                                        Next
                                                                                                        ' Here the bar follows the numerator: c = 14 pixels
                                                                                                        ' per numerator character + 5, and the bar ends at
                                                                                                        ' xx + a + c + 7 + ha. For "#12/5#", c = 33, the bar
                                                                                                        ' runs from xx + a + 5 to xx + a + 40, a grows by 40
                                                                                                        ' and b by 3. A √ adds ha = 6 to both the bar and
                                                                                                        ' the advance.
                                                                                                        c = ((f.ToString.Length) * 14) + 5
                                                                                                        g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + c + 7 + ha, 25 + yy - 12)
                                                                                                        a = a + c + 7 + 5 + ha - 5
                                                                                                        b = b + f.ToString.Length + 1
                                                                                                    End If
                                                                                                End If
                                                                                            End If  '20200708追加

                                                                                        Else  '20200705追加から
                                                                                            ' Anything else is drawn upright in fnt and sized by
                                                                                            ' its Shift_JIS byte count. A one-byte character,
                                                                                            ' such as a digit, an ASCII sign or a space,
                                                                                            ' advances 14 pixels and adds 1 to b. A two-byte
                                                                                            ' character, such as ×, ÷ or a kanji, advances 28
                                                                                            ' and adds 2. The exception is °, which advances
                                                                                            ' only 12 but still adds 2.
                                                                                            g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + a, yy)
                                                                                            '20220111修正
                                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                a += 14
                                                                                                b += 1
                                                                                            Else
                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    a += 12
                                                                                                Else
                                                                                                    a += 28
                                                                                                End If
                                                                                                b += 2
                                                                                            End If
                                                                                        End If  '20200705追加から
                                                                                    End If
                                                                                End If
                                                                            End If  '20200108追加から
                                                                        End If
                                                                    End If   '20200126追加から
                                                                End If   '20200126追加から
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If  '20200128追加から
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' After every pass the row wraps once b reaches 2 × su or a passes 27 × su pixels;
            ' with su = 25 that is b ≥ 50 or a > 675. If the next character is 。, ，, , or ｡, it is
            ' drawn at the end of this line instead of opening the next one. It is consumed here:
            ' one Remove drops the current character, the Remove at the bottom drops the
            ' punctuation, and the appended space keeps st long enough.
            If b >= su * 2 Or a > 27 * su Then  '20181107修正
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + a, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                d = a
                b = 0
                ' a and b restart at 0, so the next line begins at xx.
                yy = yy + ygen
                a = 0
            End If
            ' Dropping the first character makes Strings.Left(st, 1) the next one on the following
            ' pass. Marker constructs have already trimmed st so that only their closing character
            ' is left to drop.
            st = st.Remove(0, 1)
        Next
        ' The scratch bitmap served every tall bracket in the string and is released only here.
        g5.Dispose()
        img5.Dispose()

    End Sub


    ''' <summary>
    ''' Lays out markup exactly as Gyou2 does, but onto img3 through g3. An empty st is not tested
    ''' for, since the loop then makes no passes. The space padding after a fraction is longer.
    ''' Inside fractions, a numerator ^ in the shorter-numerator branch and numerator letters in the
    ''' longer-numerator branch sit 2 pixels lower than in Gyou2. gp is never assigned before the
    ''' loop, so it starts at the Boolean default False.
    ''' </summary>
    Sub Gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim x, h, ygen, ys, a, b, c, d, e, bb, yd1, ha, ns1, ns2, op, sp, xxx, ssu As Integer
        Dim f, q, k As String
        Dim gp As Boolean
        Dim img5 As New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(img5)

        ' Lines start at yy + 12 and drop 40 pixels each. On the 140-pixel img3, a call with yy =
        ' 0 has lines at 12, 52, 92 and 132, and the last begins 8 pixels above the bottom edge.
        ygen = 40
        yy += 12
        a = 0
        b = 0

        For z = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then       '20190822追加
                gp = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    gp = False
                Else
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, z) < "{" Then
                        g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            a += 22
                        Else
                            a += 15
                        End If
                        b += 1
                    Else
                        If Strings.Left(st, 1) = "$" Then '20200818追加
                            st = st.Remove(0, 1) & "   "
                            e = st.IndexOf("$")
                            f = Strings.Left(st, e)
                            k = ""
                            For h = 1 To f.Length + 2
                                k = k & " "
                            Next
                            st = st.Remove(0, e) + k
                            g3.DrawString(f, fnti, Brushes.Black, xx + a + 3, yy)
                            a += f.Length * 32
                            b += f.Length
                        Else
                            If Strings.Left(st, 1) = "Ò" Then
                                g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy - 12)
                                a += 12
                                b += 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then
                                    g3.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy - 12)
                                    a += 12
                                    b += 1
                                Else
                                    If Strings.Left(st, 1) = "~" Then
                                        g3.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy)
                                        a += 12
                                        b += 1
                                    Else
                                        If Strings.Left(st, 1) = "¡" Then
                                            g3.DrawString("4", fntt, Brushes.Black, xx + a + 3, yy)
                                            a += 12
                                            b += 1
                                        Else  '20200128追加から
                                            If Strings.Left(st, 1) = "Í" Then
                                                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g5.DrawString("(", fnt, Brushes.Black, -7, 0)
                                                g3.DrawImage(img5, xx + a + 5, yy - 12, 50, 200)
                                                a += 11
                                                b += 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then
                                                    g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g5.DrawString(")", fnt, Brushes.Black, -4, 0)
                                                    g3.DrawImage(img5, xx + a + 3, yy - 12, 50, 200)
                                                    a += 14 - 5 + 3
                                                    b += 1
                                                Else
                                                    If Strings.Left(st, 1) = "Ú" Then
                                                        g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                        g5.DrawString("{", fnt, Brushes.Black, -7, 0)
                                                        g3.DrawImage(img5, xx + a + 5, yy - 12, 50, 200)
                                                        a += 11
                                                        b += 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then
                                                            g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                            g5.DrawString("}", fnt, Brushes.Black, -4, 0)
                                                            g3.DrawImage(img5, xx + a + 3, yy - 12, 50, 200)
                                                            a += 14 - 5 + 3
                                                            b += 1
                                                        Else
                                                            If Strings.Left(st, 1) = "&" Then
                                                                st = st.Remove(0, 1) & "   "
                                                                e = st.IndexOf("&")
                                                                f = Strings.Left(st, e)
                                                                k = ""
                                                                For h = 1 To f.Length + 2
                                                                    k = k & " "
                                                                Next
                                                                st = st.Remove(0, e) + k
                                                                g3.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
                                                                a += 22
                                                                ys = a
                                                                For x = 1 To f.Length
                                                                    If Strings.Left(f, 1) >= "a" And Strings.Left(f, z) < "{" Then
                                                                        g3.DrawString(Strings.Left(f, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 2)
                                                                        If Strings.Left(f, 1) = "m" Or Strings.Left(f, 1) = "w" Then
                                                                            a += 22
                                                                        Else
                                                                            a += 15
                                                                        End If
                                                                        b += 1
                                                                    Else  '20200817追加
                                                                        If Strings.Left(f, 1) = "^" Then
                                                                            g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy)
                                                                            a += 12
                                                                            b += 1
                                                                        Else
                                                                            g3.DrawString(Strings.Left(f, 1), fnt, Brushes.Black, xx + a, yy)
                                                                            If Strings.Left(f, 1) >= "(" And Strings.Left(f, z) < ":" Then '20210413追加
                                                                                a += 14  '20200817追加から
                                                                                b += 1
                                                                            Else
                                                                                a += 28
                                                                                b += 1
                                                                            End If
                                                                        End If
                                                                    End If  '1211a追加
                                                                    f = f.Remove(0, 1)  '20200817追加から
                                                                Next
                                                                g3.DrawLine(pen1b, xx + ys, yy + 1, xx + a, yy + 1)  '20200817追加から
                                                            Else  '20200126追加から
                                                                If Strings.Left(st, 1) = "@" Then
                                                                    st = st.Remove(0, 1) & "   "
                                                                    e = st.IndexOf("@")
                                                                    f = Strings.Left(st, e)
                                                                    k = ""
                                                                    For h = 1 To f.Length + 2
                                                                        k = k & " "
                                                                    Next
                                                                    st = st.Remove(0, e) + k
                                                                    g3.DrawString(f, fnt, Brushes.Black, xx + a + 3, yy)
                                                                    a += f.Length * 16
                                                                    b += f.Length
                                                                Else '20200126追加から
                                                                    If Strings.Left(st, 1) = "¢" Then
                                                                        st = st.Remove(0, 1) & "   "
                                                                        e = st.IndexOf("¢")
                                                                        f = Strings.Left(st, e)
                                                                        k = ""
                                                                        For h = 1 To f.Length + 2
                                                                            k = k & " "
                                                                        Next
                                                                        st = st.Remove(0, e) + k
                                                                        g3.DrawString(f, fnt, Brushes.Black, xx + a + 3, yy)
                                                                        If f.Length = 2 Then
                                                                            g3.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g3.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If
                                                                        a += f.Length * 16
                                                                        b += f.Length
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Æ" Then
                                                                            g3.DrawString("+", fnt, Brushes.Black, xx + a + 3, yy - 2)
                                                                            g3.DrawString("-", fnt, Brushes.Black, xx + a + 3, yy + 8)
                                                                            a += 17
                                                                            b += 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "^" Then  '20200818追加
                                                                                g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy)
                                                                                a += 12
                                                                                b += 1
                                                                            Else '200818追加
                                                                                If Strings.Left(st, 1) = "Ò" Then
                                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy - 12)
                                                                                    a += 12
                                                                                    b += 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then
                                                                                        g3.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy - 12)
                                                                                        a += 12
                                                                                        b += 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "#" Then
                                                                                            st = st.Remove(0, 1) & "  "
                                                                                            e = st.IndexOf("/")
                                                                                            f = Strings.Left(st, e)    '分子の時
                                                                                            st = st.Remove(0, e + 1) & "                                       　  "
                                                                                            e = st.IndexOf("#")
                                                                                            q = Strings.Left(st, e)    '分母の時
                                                                                            st = st.Remove(0, e) & "                                    　 "

                                                                                            a += 2
                                                                                            If f = "0" Then
                                                                                                g3.DrawString("0", fnt, Brushes.Black, xx + a, yy)
                                                                                                a += 15
                                                                                                b += 1
                                                                                            Else
                                                                                                If q = "1" Then
                                                                                                    g3.DrawString(f, fnt, Brushes.Black, xx + a, yy)
                                                                                                    a += f.Length * 15
                                                                                                    b += f.ToString.Length
                                                                                                Else        '以降 20200705追加

                                                                                                    If f.ToString.Length < q.ToString.Length Then
                                                                                                        bb = (q.ToString.Length - f.ToString.Length) * 7
                                                                                                        yd1 = xx + a + 5
                                                                                                        ha = 0
                                                                                                        ns1 = 0
                                                                                                        ns2 = 0
                                                                                                        sp = 0
                                                                                                        op = 0
                                                                                                        For w = 0 To f.Length - 1

                                                                                                            If f.Substring(w, 1) = "√" Then
                                                                                                                g3.DrawString("√", fnt, Brushes.Black, yd1 + bb, yy - 12)
                                                                                                                ns1 = yd1 + 15 + 5
                                                                                                                yd1 += 15 + 2
                                                                                                                ha = 6
                                                                                                                sp = 2  '20210411追加
                                                                                                                xxx = yd1
                                                                                                                ssu = f.Length - f.IndexOf("√")

                                                                                                            Else
                                                                                                                If f.Substring(w, 1) = "Æ" Then
                                                                                                                    g3.DrawString("+", fnt, Brushes.Black, yd1 + bb, yy - 14)
                                                                                                                    g3.DrawString("-", fnt, Brushes.Black, yd1 + bb, yy - 4)
                                                                                                                    yd1 += 14
                                                                                                                Else
                                                                                                                    If f.Substring(w, 1) = "^" Then
                                                                                                                        g3.DrawString("2", fntt, Brushes.Black, yd1 + bb + 4, yy - 12 + 2)
                                                                                                                        yd1 += 10
                                                                                                                    Else
                                                                                                                        If f.Substring(w, 1) >= "a" And f.Substring(w, 1) <= "z" Then '20211002変更
                                                                                                                            g3.DrawString(f.Substring(w, 1), fntcc, Brushes.Black, yd1 + bb, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g3.DrawString(f.Substring(w, 1), fnt, Brushes.Black, yd1 + bb, yy - 12)
                                                                                                                        End If
                                                                                                                        yd1 += 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                                If ha = 6 Then
                                                                                                                    If f.Substring(w, 1) = "+" Or f.Substring(w, 1) = "-" Then
                                                                                                                        op = yd1 + 5 - 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        If f.IndexOf("√") >= 0 Then
                                                                                                            g3.DrawLine(pen1b, xxx + bb, yy - 11, xxx + bb + 15 * ssu - 7, yy - 11)
                                                                                                        End If
                                                                                                        For w = 0 To q.Length - 1

                                                                                                            If q.Substring(w, 1) >= "a" And q.Substring(w, 1) <= "z" Then '20211002変更
                                                                                                                g3.DrawString(q.Substring(w, 1), fntcc, Brushes.Black, xx + a + 5 + 15 * w, 23 + yy - 12 - 5 + 2)
                                                                                                            Else   '20200822追加から
                                                                                                                If q.Substring(w, 1) = "^" Then
                                                                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + a + 5 + 15 * w, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If q.Substring(w, 1) = "ß" Then
                                                                                                                        g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + 15 * w, 23 + yy - 8)
                                                                                                                        gp = True
                                                                                                                        g3.DrawLine(pen1b, xx + a + 15 + 15 * (w + 1), 25 + yy - 9, xx + a + 15 + 15 * (w + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If q.Substring(w, 1) = "á" Then
                                                                                                                            g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + 15 * w, 23 + yy - 8)
                                                                                                                            gp = True
                                                                                                                            g3.DrawLine(pen1b, xx + a + 15 + 15 * (w + 1), 25 + yy - 9, xx + a + 15 + 15 * (w + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If gp = False Then
                                                                                                                                g3.DrawString(q.Substring(w, 1), fnt, Brushes.Black, xx + a + 5 + 15 * w, 23 + yy - 12) '20200822追加
                                                                                                                            Else
                                                                                                                                g3.DrawString(q.Substring(w, 1), fnt, Brushes.Black, xx + a + 5 + 15 * w, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If

                                                                                                        Next
                                                                                                        c = ((q.ToString.Length) * 13) + 5
                                                                                                        g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + c + 13, 25 + yy - 12)
                                                                                                        a = a + c + 7 + 5
                                                                                                        b = b + q.ToString.Length + 1
                                                                                                    Else

                                                                                                        bb = (f.ToString.Length - q.ToString.Length) * 7
                                                                                                        yd1 = xx + a + 5
                                                                                                        ha = 0
                                                                                                        ns1 = 0
                                                                                                        ns2 = 0
                                                                                                        sp = 0
                                                                                                        op = 0
                                                                                                        For w = 0 To f.Length - 1

                                                                                                            If f.Substring(w, 1) = "√" Then
                                                                                                                g3.DrawString("√", fnt, Brushes.Black, yd1, yy - 12)
                                                                                                                ns1 = yd1 + 15 + 5
                                                                                                                yd1 += 15 + 2
                                                                                                                ha = 6
                                                                                                                sp = 2
                                                                                                            Else
                                                                                                                If f.Substring(w, 1) = "Æ" Then
                                                                                                                    g3.DrawString("+", fnt, Brushes.Black, yd1, yy - 14)
                                                                                                                    g3.DrawString("-", fnt, Brushes.Black, yd1, yy - 4)
                                                                                                                    yd1 += 14
                                                                                                                Else
                                                                                                                    If f.Substring(w, 1) = "^" Then
                                                                                                                        g3.DrawString("2", fntt, Brushes.Black, yd1 + 4, yy - 12)
                                                                                                                        yd1 += 10
                                                                                                                    Else
                                                                                                                        If f.Substring(w, 1) >= "a" And f.Substring(w, 1) <= "z" Then '20211002変更
                                                                                                                            g3.DrawString(f.Substring(w, 1), fntcc, Brushes.Black, yd1, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g3.DrawString(f.Substring(w, 1), fnt, Brushes.Black, yd1, yy - 12)
                                                                                                                        End If
                                                                                                                        yd1 += 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                                If ha = 6 Then
                                                                                                                    If f.Substring(w, 1) = "+" Or f.Substring(w, 1) = "-" Then
                                                                                                                        op = yd1 + 5 - 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        If ha = 6 Then
                                                                                                            ns2 = yd1 + 5
                                                                                                            If ns2 > op And op > 0 Then
                                                                                                                g3.DrawLine(pen1b, ns1, yy - 11, op, yy - 11)
                                                                                                            Else
                                                                                                                g3.DrawLine(pen1b, ns1, yy - 11, ns2, yy - 11)
                                                                                                            End If
                                                                                                        End If
                                                                                                        For w = 0 To q.Length - 1

                                                                                                            If q.Substring(w, 1) >= "a" And q.Substring(w, 1) <= "z" Then
                                                                                                                g3.DrawString(q.Substring(w, 1), fntcc, Brushes.Black, xx + a + 5 + bb + sp + 15 * w, 23 + yy - 12 - 5 + 2) '20200822追加
                                                                                                            Else   '20200822追加から
                                                                                                                If q.Substring(w, 1) = "^" Then
                                                                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + a + 5 + bb + sp + 15 * w, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If q.Substring(w, 1) = "ß" Then
                                                                                                                        g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + bb + sp + 15 * w, 23 + yy - 8)
                                                                                                                        gp = True
                                                                                                                        g3.DrawLine(pen1b, xx + a + 15 + bb + sp + 15 * (w + 1), 25 + yy - 9, xx + a + 15 + bb + sp + 15 * (w + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If q.Substring(w, 1) = "á" Then
                                                                                                                            g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + bb + sp + 15 * w, 23 + yy - 8)
                                                                                                                            gp = True
                                                                                                                            g3.DrawLine(pen1b, xx + a + 15 + bb + sp + 15 * (w + 1), 25 + yy - 9, xx + a + 15 + bb + sp + 15 * (w + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If gp = False Then
                                                                                                                                g3.DrawString(q.Substring(w, 1), fnt, Brushes.Black, xx + a + 5 + bb + sp + 15 * w, 23 + yy - 12)  '20200822追加
                                                                                                                            Else
                                                                                                                                g3.DrawString(q.Substring(w, 1), fnt, Brushes.Black, xx + a + 5 + bb + sp + 15 * w, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If  '20200822追加から
                                                                                                                End If
                                                                                                            End If

                                                                                                        Next
                                                                                                        c = ((f.ToString.Length) * 14) + 5
                                                                                                        g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + c + 7 + ha, 25 + yy - 12)
                                                                                                        a = a + c + 7 + 5 + ha - 5
                                                                                                        b = b + f.ToString.Length + 1
                                                                                                    End If
                                                                                                End If
                                                                                            End If  '20200708追加

                                                                                        Else  '20200705追加から
                                                                                            g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + a, yy)
                                                                                            '20220111修正
                                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                a += 14
                                                                                                b += 1
                                                                                            Else
                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    a += 12
                                                                                                Else
                                                                                                    a += 28
                                                                                                End If
                                                                                                b += 2
                                                                                            End If

                                                                                        End If  '20200705追加から
                                                                                    End If
                                                                                End If
                                                                            End If  '20200108追加から
                                                                        End If
                                                                    End If   '20200126追加から
                                                                End If   '20200126追加から
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If  '20200128追加から
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Counted from xx = 0, a limit of 27 × su stays inside the 1090-pixel width of img3
            ' for su up to 40 (27 × 40 = 1080).
            If b >= su * 2 Or a > 27 * su Then  '20181107修正
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + a, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                d = a
                b = 0
                yy = yy + ygen
                a = 0

            End If
            st = st.Remove(0, 1)
        Next
        g5.Dispose()
        img5.Dispose()

    End Sub
    ''' <summary>
    ''' Returns the least common multiple as aa * bb / cc, where cc is the largest common divisor
    ''' found. Example: 4 and 6 give cc = 2 and return 2 * 3 * 2 = 12. cc is at least 1,
    ''' because s = 1 always divides, so the division never meets zero. If either argument is 0 the
    ''' result is 0.
    ''' </summary>
    Function Smallbai(aa As Integer, bb As Integer) As Integer
        Dim cc, ss, s0 As Integer
        ' The bound never drops below 200. For pairs whose smaller magnitude is under 200, every s
        ' up to 200 is tried; beyond that the loop stops at the smaller magnitude, which no common
        ' divisor of two non-zero numbers can exceed. Negative arguments work because Mod leaves 0
        ' for any true divisor whatever the sign.
        For s = 1 To Math.Max(200, Math.Min(Math.Abs(aa), Math.Abs(bb)))
            ' The last s that divides both is kept, so cc is the greatest common divisor.
            If aa Mod s = 0 And bb Mod s = 0 Then
                cc = s
            End If
        Next
        ' cc divides both values exactly, so the Double from / converts back to Integer without
        ' rounding, and the result is the original product divided by cc.
        aa = (aa / cc)      '20210927追加
        bb = (bb / cc)      '20210927追加
        s0 = aa * bb * cc   '20210927追加

        Smallbai = s0
    End Function

    ''' <summary>
    ''' Prepares a new set by whitening all of img and deciding whether Button12 is offered. Every
    ''' generator calls it before writing any array.
    ''' </summary>
    Sub syoki()
        ' Whitens the whole of img, including any part past the 600-pixel view.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' Hiding first and then showing on RadioButton6 makes the button's visibility follow the
        ' radio button as it stands at each new set, not whatever an earlier set left.
        Button12.Hide()     '20211007追加
        If RadioButton6.Checked = True Then
            Button12.Show()  '20211007追加
        End If
    End Sub

    ''' <summary>
    ''' Builds ten questions of the form (a·x)² × c·y, where a and c are random signed fractions
    ''' with parts from 1 to 9. It computes each answer a²·c·x²y in lowest terms and draws the set.
    ''' The letters, the order of the two factors and every number are chosen afresh for each
    ''' question.
    ''' </summary>
    Sub Mon1()
        syoki()
        ' Mon1 to Mon3 set both miti(1) and miti(10). The later generators set only miti(1), so
        ' miti(10) then keeps the value from whichever of these three ran last.
        miti(1) = 1
        miti(10) = 3

        ' syoki has already whitened the whole img; this whitens the 600 × 610 area that
        ' PictureBox1 shows once more.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' monst(0) is the heading row that Gyou2 draws at the top. Every generator stores the same
        ' text here.
        monst(0) = "次の計算をしなさい。"
        Dim x As Integer = 1
        Do
            Dim mset1 As String = ""
            Dim mset2 As String = ""
            Dim ms1 As String = ""
            Dim ms4 As String = ""
            Dim ms2 As String = ""
            Dim ms3 As String = ""
            Dim ms5 As String = ""
            ' i picks the letters: 0 to 7, eight chances in ten, give x and y; 8 gives a and b; 9
            ' gives ab and c. ms2 is the letter part squared, written with a ^ after each letter,
            ' so ab becomes a^b^.
            Dim i As Integer = rnd.Next(0, 10)  '20220719　8から10に変更
            If i >= 0 And i <= 7 Then
                ms1 = "x"
                ms2 = "x^"
                ms3 = "y"
            Else
                If i = 8 Then
                    ms1 = "a"
                    ms2 = "a^"
                    ms3 = "b"
                Else
                    If i = 9 Then
                        ms1 = "ab"
                        ms2 = "a^b^"
                        ms3 = "c"
                    End If
                End If
            End If
            ' an is 1 to 9 with a coin-flip sign, and +1 is turned into −1, so the first factor
            ' never starts as a bare +1. A later reduction can still produce 1, for example 2/2.
            Dim an As Integer = rnd.Next(1, 10)   'aの分子部分を指定　-10から
            If rnd.Next(0, 2) < 1 Then
                an = -1 * an
            End If
            If an = 1 Then
                an = -1
            End If
            Dim ad As Integer = rnd.Next(1, 10)   'aの分母部分を指定　
            '約分の作業
            Dim aa As Integer = an
            Dim ba As Integer = ad
            Dim l As Integer = 1
            ' Taking the largest i6 from 1 to 10 that divides both parts gives their greatest
            ' common divisor, since neither part exceeds 9 in size. Mod keeps the sign of the
            ' dividend, so a negative an still leaves 0 for a true divisor. For example, an = −6
            ' and ad = 4 give l = 2 and the reduced fraction −3/2.
            For i6 = 1 To 10
                If aa Mod i6 = 0 And ba Mod i6 = 0 Then
                    l = i6
                End If
            Next

            ' / yields a Double, but l divides both parts exactly, so converting back to Integer
            ' loses nothing.
            an = (aa / l)
            ad = (ba / l)
            Dim bn, bd As Integer
            Do
                bn = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    bn = -1 * bn
                End If
                bd = rnd.Next(1, 10)
                '約分の作業
                aa = bn
                ba = bd
                l = 1
                For i6 = 1 To 10
                    If aa Mod i6 = 0 And ba Mod i6 = 0 Then
                        l = i6
                    End If
                Next
                bn = (aa / l)
                bd = (ba / l)
                '・・・約分作業終わり
                If bd > 1 Then Exit Do
            Loop
            Dim cn, cd As Integer
            cn = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                cn = -1 * cn
            End If
            cd = rnd.Next(1, 10)
            '約分の作業
            aa = cn
            ba = cd
            l = 1
            For i6 = 1 To 100
                If aa Mod i6 = 0 And ba Mod i6 = 0 Then
                    l = i6
                End If
            Next
            cn = (aa / l)
            cd = (ba / l)
            ' ms4 is the c·y factor. When the reduced denominator is 1, the coefficient goes
            ' inline: bracketed when negative, (-y) for −1, and omitted for 1. Otherwise it
            ' becomes # markup, and a negative one is wrapped in Í … Ì with the minus inside. For
            ' example, cn = 4 and cd = 6 reduce to 2/3 and give "#2/3#y".
            If cd = 1 Then
                Select Case cn
                    Case Is < -1
                        ms4 = "(" & cn.ToString & ms3 & ")"
                    Case Is = -1
                        ms4 = "(-" & ms3 & ")"
                    Case Is = 1
                        ms4 = ms3
                    Case Is > 1
                        ms4 = cn.ToString & ms3
                End Select
            Else
                If cn < 0 Then
                    ms4 = "Í-#" & Math.Abs(cn).ToString & "/" & cd.ToString & "#" & ms3 & "Ì"
                Else
                    ms4 = "#" & Math.Abs(cn).ToString & "/" & cd.ToString & "#" & ms3
                End If
            End If


            ' mset1 is the squared factor as shown in the question, and ms5 is the same factor
            ' unsquared. A whole coefficient is bracketed with ( ) and squared with ^, as in
            ' "(3x)^". A fraction is always bracketed with the tall Í … Ì and squared with the
            ' raised Ò, so the square covers the whole fraction times the letter. For example, an
            ' = −2 and ad = 3 give "Í-#2/3#xÌÒ".
            If ad = 1 Then
                Select Case an
                    Case Is < -1
                        mset1 = "(" & an.ToString & ms1 & ")^"
                        ms5 = mset1.Replace("^", "")
                    Case Is = -1
                        mset1 = "(-" & ms1 & ")^"
                        ms5 = "(-" & ms1 & ")"
                    Case Is = 1
                        ' With a coefficient of 1 the square is just the letters followed by ^,
                        ' and ms5 is the bare letters.
                        mset1 = ms1 & "^"
                        ms5 = ms1
                    Case Is > 1
                        mset1 = "(" & an.ToString & ms1 & ")^"
                        ms5 = an.ToString & ms1
                End Select
            Else
                If an < 0 Then
                    mset1 = "Í-#" & Math.Abs(an).ToString & "/" & ad.ToString & "#" & ms1 & "ÌÒ"
                    ms5 = "Í-#" & Math.Abs(an).ToString & "/" & ad.ToString & "#" & ms1 & "Ì"
                Else
                    mset1 = "Í#" & Math.Abs(an).ToString & "/" & ad.ToString & "#" & ms1 & "ÌÒ"
                    ' A positive fractional ms5 drops the tall brackets, since the unsquared
                    ' factor needs none.
                    ms5 = "#" & Math.Abs(an).ToString & "/" & ad.ToString & "#" & ms1
                End If
            End If

            ' A coin flip sets the order of the two factors in the question.
            If rnd.Next(0, 2) < 1 Then
                monst(x) = mset1 & "×" & ms4
            Else
                monst(x) = ms4 & "×" & mset1
            End If

            ' The answer's coefficient is an²·cn over ad²·cd. Each side is at most 9 × 9 × 9 = 729
            ' in size, so searching divisors up to 1000 finds the full gcd. For example, an = −2,
            ' ad = 3, cn = 2 and cd = 3 give 8/27, which is already in lowest terms, and mkota =
            ' "#8/27#x^y".
            aa = an * an * cn
            ba = ad * ad * cd
            l = 1
            For i6 = 1 To 1000
                If aa Mod i6 = 0 And ba Mod i6 = 0 Then
                    l = i6
                End If
            Next
            aa = (aa / l)
            ba = (ba / l)
            ' A whole answer puts its coefficient before the letters, writes −1 as a bare minus
            ' and leaves 1 out. A fractional answer places any minus before the #, outside the
            ' fraction.
            If ba = 1 Then
                Select Case aa
                    Case Is < -1
                        mkota(x) = aa.ToString & ms2 & ms3
                    Case Is = -1
                        mkota(x) = "-" & ms2 & ms3
                    Case Is = 1
                        mkota(x) = ms2 & ms3
                    Case Is > 1
                        mkota(x) = aa.ToString & ms2 & ms3
                End Select
            Else
                If aa < 0 Then
                    mkota(x) = "-#" & Math.Abs(aa).ToString & "/" & ba.ToString & "#" & ms2 & ms3
                Else
                    mkota(x) = "#" & Math.Abs(aa).ToString & "/" & ba.ToString & "#" & ms2 & ms3
                End If
            End If
            ' stkota(x) writes the square out as the unsquared factor twice, times ms4, e.g.
            ' "Í-#2/3#xÌ×Í-#2/3#xÌ×#2/3#y". stkota(x + 10) repeats the answer and stkota(x + 20)
            ' is empty.
            stkota(x) = ms5 & "×" & ms5 & "×" & ms4
            stkota(x + 10) = mkota(x)
            stkota(x + 20) = ""
            x += 1
        Loop Until x > 10
        ' Mon1 alone draws the heading with width 30; the other generators use 15.
        Gyou2(0, 0, monst(0), 30)

        ' Rows sit 55 pixels apart from y = 55 and are drawn top to bottom, the order Gyou2's tall
        ' brackets need. With RadioButton5 checked, each row ends in = and the answer and may run
        ' to width 25 instead of 15 before wrapping.
        For x = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x) & "=" & mkota(x), 25)
            Else
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x), 15)
            End If
        Next
        ' Everything above was drawn into img; assigning it displays the finished set.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds ten questions of the form a·x² × c·y, with a and c random signed fractions, and
    ''' computes the product (an·cn)/(ad·cd)·x²y in lowest terms. Unlike Mon1, nothing is squared as
    ''' a whole in the question; the square belongs to the letter term.
    ''' </summary>
    Sub Mon2()     '分数
        syoki()
        miti(1) = 1
        miti(10) = 3

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim x As Integer = 1
        Do
            Dim mset1 As String = ""     '正解用
            Dim mset2 As String = ""     '正解用
            Dim ms1 As String = ""       '正解用　普通の文字
            Dim ms4 As String = ""       '問題文用　普通の文字
            Dim ms2 As String = ""       '問題文用の指数
            Dim ms3 As String = ""       '問題文用　普通の文字
            Dim hms1 As String = ""      '半角問題文用
            Dim hms2 As String = ""      '半角問題文用指数
            Dim hms3 As String = ""      '半角問題文用普通の文字
            Dim s1 As String = ""        'stkota用
            ' The letter choice follows Mon1 but is stored in the hms variables: x and y eight
            ' times in ten, a and b once, ab and c once.
            Dim i As Integer = rnd.Next(0, 10)  '20220719　8から10に変更
            If i >= 0 And i <= 7 Then
                hms1 = "x"
                hms2 = "x^"
                hms3 = "y"
            Else
                If i = 8 Then
                    hms1 = "a"
                    hms2 = "a^"
                    hms3 = "b"
                Else
                    If i = 9 Then
                        hms1 = "ab"
                        hms2 = "a^b^"
                        hms3 = "c"
                    End If
                End If
            End If

            Dim an As Integer = rnd.Next(1, 10)   'aの分子部分を指定　-10から
            If rnd.Next(0, 2) < 1 Then
                an = -1 * an
            End If
            If an = 1 Then
                an = -1
            End If
            Dim ad As Integer = rnd.Next(1, 10)   'aの分母部分を指定　
            '約分の作業
            Dim aa As Integer = an
            Dim ba As Integer = ad
            Dim l As Integer = 1
            For i6 = 1 To 10
                If aa Mod i6 = 0 And ba Mod i6 = 0 Then
                    l = i6
                End If
            Next
            an = (aa / l)
            ad = (ba / l)
            Dim bn, bd As Integer
            Do
                bn = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    bn = -1 * bn
                End If
                bd = rnd.Next(1, 10)
                '約分の作業
                aa = bn
                ba = bd
                l = 1
                For i6 = 1 To 10
                    If aa Mod i6 = 0 And ba Mod i6 = 0 Then
                        l = i6
                    End If
                Next
                bn = (aa / l)
                bd = (ba / l)
                '・・・約分作業終わり
                If bd > 1 Then Exit Do
            Loop
            ' mset1 puts x² inside the factor. ms1 is the coefficient alone followed by ×, empty
            ' for 1, so stkota can list the numbers before the letters. A negative fraction keeps
            ' its minus inside Í … Ì: an = −3 and ad = 4 give "Í-#3/4#x^Ì" and "Í-#3/4#Ì×".
            If ad = 1 Then
                Select Case an
                    Case Is < -1
                        mset1 = "(" & an.ToString & hms2 & ")"      '正解用
                        ms1 = "(" & an.ToString & ")×"               '正解用の頭　以外に使えたら使う
                    Case Is = -1
                        mset1 = "(-" & hms2 & ")"      '正解用
                        ms1 = "(-1)×"               '正解用の頭　以外に使えたら使う
                    Case Is = 1
                        mset1 = hms2                '正解用
                        ms1 = ""
                    Case Is > 1
                        mset1 = "(" & an.ToString & hms2 & ")"      '正解用
                        ms1 = an.ToString & "×"               '正解用の頭　以外に使えたら使う
                End Select
            Else
                If an < 0 Then
                    mset1 = "Í-#" & Math.Abs(an).ToString & "/" & ad.ToString & "#" & hms2 & "Ì"      '正解用
                    ms1 = "Í-#" & Math.Abs(an).ToString & "/" & ad.ToString & "#Ì×"               '正解用の頭　以外に使えたら使う
                Else
                    ' A positive fraction in mset1 is still wrapped in Í … Ì, while ms1 leaves it
                    ' bare.
                    mset1 = "Í#" & Math.Abs(an).ToString & "/" & ad.ToString & "#" & hms2 & "Ì"      '正解用
                    ms1 = "#" & Math.Abs(an).ToString & "/" & ad.ToString & "#×"               '正解用の頭　以外に使えたら使う
                End If
            End If

            Dim cn, cd As Integer
            cn = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                cn = -1 * cn
            End If
            cd = rnd.Next(1, 10)
            '約分の作業
            aa = cn
            ba = cd
            l = 1
            For i6 = 1 To 10
                If aa Mod i6 = 0 And ba Mod i6 = 0 Then
                    l = i6
                End If
            Next
            cn = (aa / l)
            cd = (ba / l)
            '・・・約分作業終わり
            If cd = 1 Then
                ' mset2 and ms4 are built the same way for c·y. A whole positive coefficient goes
                ' unbracketed, e.g. "2y" with ms4 = "2×".
                Select Case cn
                    Case Is < -1
                        mset2 = "(" & cn.ToString & hms3 & ")"        '正解用
                        ms4 = "(" & cn.ToString & ")×"
                    Case Is = -1
                        mset2 = "(-" & hms3 & ")"        '正解用
                        ms4 = "(-1)×"
                    Case Is = 1
                        mset2 = hms3        '正解用
                        ms4 = ""
                    Case Is > 1
                        mset2 = cn.ToString & hms3        '正解用
                        ms4 = cn.ToString & "×"
                End Select
            Else
                If cn < 0 Then
                    mset2 = "Í-#" & Math.Abs(cn).ToString & "/" & cd.ToString & "#" & hms3 & "Ì"        '正解用
                    ms4 = "Í-#" & Math.Abs(cn).ToString & "/" & cd.ToString & "#Ì×"
                Else
                    mset2 = "#" & Math.Abs(cn).ToString & "/" & cd.ToString & "#" & hms3        '正解用
                    ms4 = "#" & Math.Abs(cn).ToString & "/" & cd.ToString & "#×"
                End If
            End If

            If rnd.Next(0, 2) < 1 Then
                monst(x) = mset1 & "×" & mset2
            Else
                monst(x) = mset2 & "×" & mset1
            End If

            ' The product's parts are at most 81 in size, so the divisor search to 100 finds the
            ' full gcd. For example, −3/4 times 2/3 gives −6/12, l = 6 reduces it to −1/2, and
            ' mkota becomes "-#1/2#x^y".
            aa = an * cn
            ba = ad * cd
            l = 1
            For i6 = 1 To 100
                If aa Mod i6 = 0 And ba Mod i6 = 0 Then
                    l = i6
                End If
            Next
            aa = (aa / l)
            ba = (ba / l)
            If ba = 1 Then
                Select Case aa
                    Case Is < -1
                        mkota(x) = aa.ToString & hms2 & hms3
                    Case Is = -1
                        mkota(x) = "-" & hms2 & hms3
                    Case Is = 1
                        mkota(x) = hms2 & hms3
                    Case Is > 1
                        mkota(x) = aa.ToString & hms2 & hms3
                End Select

            Else
                If aa < 0 Then
                    mkota(x) = "-#" & Math.Abs(aa).ToString & "/" & ba.ToString & "#" & hms2 & hms3
                Else
                    mkota(x) = "#" & Math.Abs(aa).ToString & "/" & ba.ToString & "#" & hms2 & hms3
                End If
            End If

            ' stkota(x) lists both coefficient prefixes and then x² × y, e.g.
            ' "Í-#3/4#Ì×#2/3#×x^×y". A coefficient of 1 contributes nothing.
            stkota(x) = ms1 & ms4 & hms2 & "×" & hms3
            stkota(x + 10) = mkota(x)
            stkota(x + 20) = ""
            x += 1
        Loop Until x > 10
        ' The heading is drawn with width 15 and every row with width 30, whether or not the
        ' answer is shown.
        Gyou2(0, 0, monst(0), 15)
        For x = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x) & "=" & mkota(x), 30)
            Else
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' 10題作成
    ''' </summary>
    Sub Mon3()     'ｐ92に問9　代入　20180621 8題（ｐ91対応）
        ' Builds ten divisions a·x·y ÷ b·(one letter) whose quotient is a whole multiple of the
        ' other letter, and stores the reciprocal form and the expanded cancellation in stkota.
        syoki()
        miti(1) = 1
        miti(10) = 3

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim x As Integer = 1
        Do
            Dim mset1 As String = ""     '正解用
            Dim mset2 As String = ""     '正解用
            Dim ms1 As String = ""       '正解用　普通の文字
            Dim ms4 As String = ""       '正解用　普通の文字
            Dim ms2 As String = ""       '問題文用の指数
            Dim ms5 As String = ""       '問題文用の分数
            Dim ms3 As String = ""       '問題文用　普通の文字
            Dim hms1 As String = ""      '半角問題文用
            Dim hms2 As String = ""      '半角問題文用指数
            Dim hms3 As String = ""      '半角問題文用普通の文字
            Dim s1 As String = ""        'stkota用
            Dim s2 As String = ""        'stkota用
            ' rnd.Next(0, 9) returns 0 to 8, so the letter pair is x and y or a and b; ab with c
            ' never appears here.
            Dim i As Integer = rnd.Next(0, 9)
            If i >= 0 And i <= 7 Then
                hms1 = "x"
                hms3 = "y"
            Else
                If i = 8 Then
                    hms1 = "a"
                    hms3 = "b"
                End If
            End If

            Dim bn As Integer = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bn = -1 * bn
            End If
            Dim bd As Integer = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bd = -1 * bd
            End If
            ' Building the dividend as an = bn × bd makes the division exact, with bd as the
            ' quotient's coefficient. Both factors carry random signs, so the answer can be
            ' negative and an lies between −81 and 81, never 0.
            Dim an As Integer = bn * bd
            ' The coin decides whether the divisor carries y, leaving a multiple of x, or carries
            ' x, leaving a multiple of y.
            If rnd.Next(0, 2) < 1 Then
                Select Case an
                    Case Is < -1
                        mset1 = an.ToString & hms1 & hms3
                        ' ms4 spells the dividend as factors without its sign, e.g. an = −12 gives
                        ' "12× x× y". The sign of the whole step is attached later from an × bn.
                        ms4 = Math.Abs(an).ToString & "× " & hms1 & "× " & hms3
                    Case Is = -1
                        mset1 = "-" & hms1 & hms3
                        ms4 = hms1 & "× " & hms3
                    Case Is = 1
                        mset1 = hms1 & hms3
                        ms4 = hms1 & "× " & hms3
                    Case Is > 1
                        mset1 = an.ToString & hms1 & hms3
                        ms4 = Math.Abs(an).ToString & "× " & hms1 & "× " & hms3
                End Select
                Select Case bn 'もとの表示
                    Case Is < -1
                        mset2 = "(" & bn.ToString & hms3 & ")"        '正解用
                        ' ms5 is the divisor's reciprocal as a # fraction over 1, in Í … Ì with a
                        ' leading minus when negative, so stkota(x) shows the division rewritten
                        ' as multiplication. For example, bn = −3 gives "Í-#1/3y#Ì".
                        ms5 = "Í-#1/" & (-1 * bn).ToString & hms3 & "#Ì"  '問題文用の分数
                        ' s2 spells the divisor's size as factors and becomes the denominator of
                        ' the cancellation fraction.
                        s2 = Math.Abs(bn).ToString & "× " & hms3
                    Case Is = -1
                        mset2 = "(-" & hms3 & ")"        '正解用
                        ms5 = "Í-#1/" & hms3 & "#Ì"  '問題文用の分数
                        s2 = hms3
                    Case Is = 1
                        mset2 = hms3        '正解用
                        ms5 = "#1/" & hms3 & "#"  '問題文用の分数
                        s2 = hms3
                    Case Is > 1
                        mset2 = bn.ToString & hms3        '正解用
                        ms5 = "#1/" & bn.ToString & hms3 & "#"  '問題文用の分数
                        s2 = Math.Abs(bn).ToString & "× " & hms3
                End Select
                monst(x) = mset1 & "÷" & mset2

                ' The answer is bd times the remaining letter, with −1 written as a bare minus and
                ' 1 omitted.
                Select Case bd
                    Case Is < -1
                        mkota(x) = bd.ToString & hms1
                    Case Is = -1
                        mkota(x) = "-" & hms1
                    Case Is = 1
                        mkota(x) = hms1
                    Case Is > 1
                        mkota(x) = bd.ToString & hms1
                End Select

                stkota(x) = mset1 & "×" & ms5
                ' an × bn = bn² × bd has the sign of bd, which is also the answer's sign, so the
                ' cancellation fraction gets a leading minus exactly when the answer is negative.
                ' For example, bn = −3 and bd = 4 give "-12xy÷(-3y)", then "#12× x× y/3× y#", then
                ' "4x".
                If (an * bn) < 0 Then
                    stkota(x + 10) = "-#" & ms4 & "/" & s2 & "#"
                Else
                    stkota(x + 10) = "#" & ms4 & "/" & s2 & "#"
                End If
                ' Here the third slot holds the answer, because the second holds the cancellation
                ' step.
                stkota(x + 20) = mkota(x)
            Else
                Select Case an
                    Case Is < -1
                        mset1 = an.ToString & hms1 & hms3
                        ms4 = Math.Abs(an).ToString & "× " & hms1 & "× " & hms3
                    Case Is = -1
                        mset1 = "-" & hms1 & hms3
                        ms4 = hms1 & "× " & hms3
                    Case Is = 1
                        mset1 = hms1 & hms3
                        ms4 = hms1 & "× " & hms3
                    Case Is > 1
                        mset1 = an.ToString & hms1 & hms3
                        ms4 = Math.Abs(an).ToString & "× " & hms1 & "× " & hms3
                End Select

                ' The same pieces are built with x as the divisor's letter, so the answer below is
                ' bd times y.
                Select Case bn
                    Case Is < -1
                        mset2 = "(" & bn.ToString & hms1 & ")"        '正解用
                        ms5 = "Í-#1/" & (-1 * bn).ToString & hms1 & "#Ì"  '問題文用の分数
                        s2 = Math.Abs(bn).ToString & "× " & hms1
                    Case Is = -1
                        mset2 = "(-" & hms1 & ")"        '正解用
                        ms5 = "Í-#1/" & hms1 & "#Ì"  '問題文用の分数
                        s2 = hms1
                    Case Is = 1
                        mset2 = hms1        '正解用
                        ms5 = "#1/" & hms1 & "#"  '問題文用の分数
                        s2 = hms1
                    Case Is > 1
                        mset2 = bn.ToString & hms1        '正解用
                        ms5 = "#1/" & bn.ToString & hms1 & "#"  '問題文用の分数
                        s2 = Math.Abs(bn).ToString & "× " & hms1
                End Select

                monst(x) = mset1 & "÷" & mset2

                Select Case bd
                    Case Is < -1
                        mkota(x) = bd.ToString & hms3
                    Case Is = -1
                        mkota(x) = "-" & hms3
                    Case Is = 1
                        mkota(x) = hms3
                    Case Is > 1
                        mkota(x) = bd.ToString & hms3
                End Select
                stkota(x) = mset1 & "×" & ms5
                If (an * bn) < 0 Then
                    stkota(x + 10) = "-#" & ms4 & "/" & s2 & "#"
                Else
                    stkota(x + 10) = "#" & ms4 & "/" & s2 & "#"
                End If
                stkota(x + 20) = mkota(x)
            End If

            x += 1
        Loop Until x > 10
        Gyou2(0, 0, monst(0), 15)
        For x = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x) & "=" & mkota(x), 25)
            Else
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x), 25)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds ten divisions a·x² ÷ b·x with a = b × bd, so each quotient is bd·x, and stores the
    ''' cancellation steps in stkota. For example, bn = 2 and bd = −5 give "-10x^÷2x" with answer
    ''' "-5x".
    ''' </summary>
    Sub mon4()     'ｐ93に問10　分数　指数2xの2乗分の1
        syoki()    '20180704追加
        miti(1) = 1    '20180625追加
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim x As Integer = 1
        Do
            Dim mset1 As String = ""     '正解用
            Dim mset2 As String = ""     '正解用
            Dim ms1 As String = ""       '正解用　普通の文字
            Dim ms4 As String = ""       '正解用　普通の文字
            Dim ms2 As String = ""       '問題文用の指数
            Dim ms5 As String = ""       '問題文用の分数
            Dim ms3 As String = ""       '問題文用　普通の文字
            Dim ms6 As String = ""       '問題文用　普通の文字
            Dim hms1 As String = ""      '半角問題文用
            Dim hms2 As String = ""      '半角問題文用指数
            Dim hms3 As String = ""      '半角問題文用普通の文字
            Dim s1 As String = ""        'stkota用
            Dim s2 As String = ""        'stkota用
            ' l picks the letter: x for 0 to 7 and a for 8. rnd.Next(0, 9) never returns 9, so ab
            ' is not offered.
            Dim l As Integer = rnd.Next(0, 9)
            If l >= 0 And l <= 7 Then
                hms1 = "x"
                hms3 = "y"
            Else
                If l = 8 Then
                    hms1 = "a"
                    hms3 = "b"
                End If
            End If
            Dim bn As Integer = rnd.Next(1, 10)  '　bの分子部分を指定　-10から
            If rnd.Next(0, 2) < 1 Then
                bn = -1 * bn
            End If
            Dim bd As Integer = rnd.Next(1, 10)   'bの分母部分を指定　-10か
            If rnd.Next(0, 2) < 1 Then
                bd = -1 * bd
            End If
            Dim an As Integer = bn * bd
            Select Case an
                Case Is < -1
                    ' The ^ after the letter marks the square in the question. ms4 spells it as x×
                    ' x so the cancellation can show one x cancelling against the divisor's x.
                    mset1 = an.ToString & hms1 & "^"                            '20180702追加
                    ms4 = Math.Abs(an).ToString & "× " & hms1 & "× " & hms1    '20180705

                Case Is = -1
                    mset1 = "-" & hms1 & "^"
                    ms4 = hms1 & "× " & hms1    '20180705

                Case Is = 1
                    mset1 = hms1 & "^"
                    ms4 = hms1 & "× " & hms1    '20180705

                Case Is > 1
                    mset1 = an.ToString & hms1 & "^"
                    ms4 = Math.Abs(an).ToString & "× " & hms1 & "× " & hms1    '20180705
            End Select
            Select Case bn
                Case Is < -1
                    mset2 = "(" & bn.ToString & hms1 & ")"        '正解用
                    ms5 = "Í-#1/" & (-1 * bn).ToString & hms1 & "#Ì"  '問題文用の分数
                    s2 = Math.Abs(bn).ToString & "× " & hms1
                Case Is = -1
                    mset2 = "(-" & hms1 & ")"        '正解用
                    ms5 = "Í-#1/" & hms1 & "#Ì"  '問題文用の分数
                    s2 = hms1
                Case Is = 1
                    mset2 = hms1        '正解用
                    ms5 = "#1/" & hms1 & "#"  '問題文用の分数
                    s2 = hms1
                Case Is > 1
                    mset2 = bn.ToString & hms1        '正解用
                    ms5 = "#1/" & bn.ToString & hms1 & "#"  '問題文用の分数
                    s2 = Math.Abs(bn).ToString & "× " & hms1
            End Select
            monst(x) = mset1 & "÷" & mset2
            Select Case bd
                Case Is < -1
                    mkota(x) = bd.ToString & hms1
                Case Is = -1
                    mkota(x) = "-" & hms1
                Case Is = 1
                    mkota(x) = hms1
                Case Is > 1
                    mkota(x) = bd.ToString & hms1
            End Select
            stkota(x) = mset1 & "×" & ms5
            ' The sign test uses an × bn = bn² × bd. In the example, bd is negative, so the step
            ' becomes "-#10× x× x/2× x#".
            If (an * bn) < 0 Then
                stkota(x + 10) = "-#" & ms4 & "/" & s2 & "#"
            Else
                stkota(x + 10) = "#" & ms4 & "/" & s2 & "#"
            End If
            ' The third slot repeats the answer, after the reciprocal form and the cancellation.
            stkota(x + 20) = mkota(x)
            x += 1
        Loop Until x > 10
        Gyou2(0, 0, monst(0), 15)
        For x = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x) & "=" & mkota(x), 25)
            Else
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x), 25)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds ten products a·x × b·x of two signed whole coefficients, each with the answer ab·x².
    ''' For the ab letter set the answer is written with ^ after each letter: 3ab × (−2ab) gives
    ''' "-6a^b^".
    ''' </summary>
    Sub Mon5()     '乗分　11　指数2xの2乗分のx
        syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim x As Integer = 1
        Do
            Dim mset1 As String = ""        '正解用
            Dim mset2 As String = ""        '正解用
            Dim ms1 As String = ""          '正解用　普通の文字
            Dim ms2 As String = ""          '問題文用の指数
            Dim ms3 As String = ""          '問題文用の指数用mkotas
            Dim ms4 As String = ""          '問題文用　普通の文字
            Dim ms5 As String = ""          '問題文用　普通の文字
            Dim ms6 As String = ""          '問題文用　普通の文字
            Dim hms1 As String = ""         '半角問題文用
            Dim hms2 As String = ""         '半角問題文用指数
            Dim hms3 As String = ""         '半角問題文用普通の文字
            Dim s1 As String = ""           'stkota用
            Dim i As Integer = rnd.Next(0, 10)
            If i >= 0 And i <= 7 Then
                hms1 = "x"
                hms2 = "x^"
                hms3 = "y"
            Else
                If i = 8 Then
                    hms1 = "a"
                    hms2 = "a^"
                    hms3 = "b"
                Else
                    If i = 9 Then
                        hms1 = "ab"
                        hms2 = "a^b^"
                        hms3 = "c"
                    End If
                End If
            End If
            Dim an As Integer = rnd.Next(1, 10)   'aの分子部分を指定　-10から
            If rnd.Next(0, 2) < 1 Then
                an = -1 * an
            End If
            ' Both coefficients are 1 to 9 with random signs, and +1 is replaced by −1, so a
            ' factor never appears as a bare positive letter.
            If an = 1 Then
                an = -1
            End If

            Dim bn As Integer = rnd.Next(1, 10)   'aの分子部分を指定　-10から
            If rnd.Next(0, 2) < 1 Then
                bn = -1 * bn
            End If
            If bn = 1 Then
                bn = -1
            End If

            ' A negative coefficient is bracketed both in the question, "(-3x)", and in the prefix
            ' ms5, "(-3)×".
            Select Case an
                Case Is < -1
                    mset1 = "(" & an.ToString & hms1 & ")"      '正解用
                    ms5 = "(" & an.ToString & ")×"                 '正解用の頭　以外に使えたら使う
                Case Is = -1
                    mset1 = "(-" & hms1 & ")"      '正解用
                    ms5 = "(-1)×"                 '正解用の頭　以外に使えたら使う
                Case Is = 1
                    mset1 = hms1                '正解用
                    ms5 = ""
                Case Is > 1
                    mset1 = an.ToString & hms1      '正解用
                    ms5 = an.ToString & "×"               '正解用の頭　以外に使えたら使う
            End Select
            Select Case bn
                Case Is < -1
                    mset2 = "(" & bn.ToString & hms1 & ")"      '正解用
                    ms6 = "(" & bn.ToString & ")×"
                Case Is = -1
                    mset2 = "(-" & hms1 & ")"      '正解用
                    ms6 = "(-1)×"
                Case Is = 1
                    mset2 = hms1                '正解用
                    ms6 = ""
                Case Is > 1
                    mset2 = bn.ToString & hms1      '正解用
                    ms6 = bn.ToString & "×"               '正解用の頭　以外に使えたら使う
            End Select
            monst(x) = mset1 & "×" & mset2
            ' cn is the product of the two coefficients, between −81 and 81 and never 0; a product
            ' of ±1 drops the digit.
            Dim cn As Integer = an * bn
            Select Case cn
                Case Is < -1
                    mkota(x) = cn.ToString & hms2
                Case Is = -1
                    mkota(x) = "-" & hms2
                Case Is = 1
                    mkota(x) = hms2
                Case Is > 1
                    mkota(x) = cn.ToString & hms2
            End Select
            ' stkota(x) lists both coefficients and then the letters. For 3x × (−2x) it reads
            ' "3×(-2)×x×x", ahead of the answer in stkota(x + 10).
            stkota(x) = ms5 & ms6 & hms1 & "×" & hms1
            stkota(x + 10) = mkota(x)
            stkota(x + 20) = ""

            x += 1
        Loop Until x > 10
        Gyou2(0, 0, monst(0), 15)
        For x = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x) & "=" & mkota(x), 25)
            Else
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x), 25)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds ten squares (a·x)² of a signed whole coefficient, each with the answer a²·x², and
    ''' writes the square out as a product in stkota. For example, an = −4 gives "(-4x)^", the
    ''' answer "16x^" and "(-4x)×(-4x)".
    ''' </summary>
    Sub Mon6()     '乗分　11　指数2xの2乗分のx　前ページ
        syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim x As Integer = 1
        Do
            Dim mset1 As String = ""        '正解用
            Dim mset2 As String = ""        '正解用
            Dim ms1 As String = ""              '正解用　普通の文字
            Dim ms2 As String = ""              '問題文用の指数
            Dim ms3 As String = ""              '問題文用の指数用mkotas
            Dim ms4 As String = ""              '問題文用　普通の文字
            Dim ms5 As String = ""              '問題文用　普通の文字
            Dim hms1 As String = ""             '半角問題文用
            Dim hms2 As String = ""             '半角問題文用指数
            Dim hms3 As String = ""             '半角問題文用普通の文字
            Dim s1 As String = ""               'stkota用
            Dim i As Integer = rnd.Next(0, 10)
            If i >= 0 And i <= 7 Then
                hms1 = "x"
                hms2 = "x^"
                hms3 = "y"
            Else
                If i = 8 Then
                    hms1 = "a"
                    hms2 = "a^"
                    hms3 = "b"
                Else
                    If i = 9 Then
                        hms1 = "ab"
                        hms2 = "a^b^"
                        hms3 = "c"
                    End If
                End If
            End If
            Dim an As Integer = rnd.Next(1, 10)   'aの分子部分を指定　-10から
            If rnd.Next(0, 2) < 1 Then
                an = -1 * an
            End If
            If an = 1 Then
                an = -1
            End If

            Dim bn As Integer = rnd.Next(1, 10)   'aの分子部分を指定　-10から
            If rnd.Next(0, 2) < 1 Then
                bn = -1 * bn
            End If
            If bn = 1 Then
                bn = -1
            End If

            ' The question always brackets the factor so the ^ squares the coefficient too; ms5
            ' keeps the brackets only for a negative coefficient.
            Select Case an
                Case Is < -1
                    mset1 = "(" & an.ToString & hms1 & ")"      '正解用
                    ms5 = mset1
                Case Is = -1
                    mset1 = "(-" & hms1 & ")"      '正解用
                    ms5 = mset1

                Case Is = 1
                    mset1 = "(" & hms1 & ")"                '正解用
                    ms5 = hms1                  '正解用の頭　以外に使えたら使う
                Case Is > 1
                    mset1 = "(" & an.ToString & hms1 & ")"      '正解用
                    ms5 = an.ToString & hms1               '正解用の頭　以外に使えたら使う
            End Select

            monst(x) = mset1 & "^"

            mkota(x) = (an * an).ToString & hms2
            ' Because +1 was replaced by −1 above, an² = 1 happens only for an = −1, whose answer
            ' is the bare squared letters.
            If an * an = 1 Then
                mkota(x) = hms2
            End If

            stkota(x) = ms5 & "×" & ms5
            stkota(x + 10) = mkota(x)
            stkota(x + 20) = ""

            x += 1
        Loop Until x > 10
        Gyou2(0, 0, monst(0), 15)
        For x = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x) & "=" & mkota(x), 25)
            Else
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x), 25)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten products (a·x)² × c·y. a is a signed whole coefficient other than +1, and c is
    ''' any signed whole number from −9 to 9 except 0. The answer is a²·c·x²y; for example, an = −2
    ''' and cn = −3 give "(-2x)^×(-3y)" with answer "-12x^y".
    ''' </summary>
    Sub Mon7()     '乗分　11　指数2xの2乗分のx　3乗
        syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim x As Integer = 1
        Do
            Dim mset1 As String = ""        '正解用
            Dim mset2 As String = ""        '正解用
            Dim ms1 As String = ""              '正解用　普通の文字
            Dim ms2 As String = ""              '問題文用の指数
            Dim ms3 As String = ""              '問題文用の指数用mkotas
            Dim ms4 As String = ""              '問題文用　普通の文字
            Dim ms5 As String = ""              '問題文用　普通の文字
            Dim ms6 As String = ""              '問題文用　普通の文字
            Dim hms1 As String = ""             '半角問題文用
            Dim hms2 As String = ""             '半角問題文用指数
            Dim hms3 As String = ""             '半角問題文用普通の文字
            Dim s1 As String = ""               'stkota用
            Dim s2 As String = ""               'stkota用
            Dim i As Integer = rnd.Next(0, 10)
            If i >= 0 And i <= 7 Then
                hms1 = "x"
                hms2 = "x^"
                hms3 = "y"
            Else
                If i = 8 Then
                    hms1 = "a"
                    hms2 = "a^"
                    hms3 = "b"
                Else
                    If i = 9 Then
                        hms1 = "ab"
                        hms2 = "a^b^"
                        hms3 = "c"
                    End If
                End If
            End If
            Dim an As Integer = rnd.Next(1, 10)   'aの分子部分を指定　-10から
            If rnd.Next(0, 2) < 1 Then
                an = -1 * an
            End If
            If an = 1 Then
                an = -1
            End If

            Dim bn As Integer = rnd.Next(1, 10)   'aの分子部分を指定　-10から
            If rnd.Next(0, 2) < 1 Then
                bn = -1 * bn
            End If
            If bn = 1 Then
                bn = -1
            End If
            Dim cn As Integer = rnd.Next(1, 10)   'aの分子部分を指定　-10から
            If rnd.Next(0, 2) < 1 Then
                cn = -1 * cn
            End If
            ' ms5 is the c·y factor, bracketed only when negative.
            Select Case cn
                Case Is < -1
                    ms5 = "(" & cn.ToString & hms3 & ")"
                Case Is = -1
                    ms5 = "(-" & hms3 & ")"
                Case Is = 1
                    ms5 = hms3
                Case Is > 1
                    ms5 = cn.ToString & hms3
            End Select

            ' mset1 is always bracketed so the ^ placed after it squares the whole term; ms2 drops
            ' the brackets only for a positive coefficient.
            Select Case an
                Case Is < -1
                    mset1 = "(" & an.ToString & hms1 & ")"      '正解用
                    ms2 = mset1
                Case Is = -1
                    mset1 = "(-" & hms1 & ")"      '正解用
                    ms2 = mset1
                Case Is = 1
                    mset1 = "(" & hms1 & ")"            '正解用
                    ms2 = hms1
                Case Is > 1
                    mset1 = "(" & an.ToString & hms1 & ")"      '正解用
                    ms2 = an.ToString & hms1
            End Select
            ' The coin sets the order of the factors. In either order, the ^ sits right after the
            ' bracket it squares.
            If rnd.Next(0, 2) < 1 Then
                monst(x) = mset1 & "^×" & ms5
            Else
                monst(x) = ms5 & "×" & mset1 & "^"
            End If
            ' an² is positive, so the answer takes the sign of cn, and its size is at most 81 × 9
            ' = 729.
            Select Case (an * an * cn)
                Case Is < -1
                    mkota(x) = (an * an * cn).ToString & hms2 & hms3
                Case Is = -1
                    mkota(x) = "-" & hms2 & hms3
                Case Is = 1
                    mkota(x) = hms2 & hms3
                Case Is > 1
                    mkota(x) = (an * an * cn).ToString & hms2 & hms3
            End Select
            ' stkota(x) writes the square as two copies of the base times ms5, e.g.
            ' "(-2x)×(-2x)×(-3y)".
            stkota(x) = ms2 & "×" & ms2 & "×" & ms5
            stkota(x + 10) = mkota(x)
            stkota(x + 20) = ""

            x += 1
        Loop Until x > 10
        Gyou2(0, 0, monst(0), 15)
        For x = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x) & "=" & mkota(x), 25)
            Else
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x), 25)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds ten products a·x² × c·y of signed whole coefficients, with the answer a·c·x²y and the
    ''' coefficients listed first in stkota. For example, an = −3 and cn = 4 give "(-3x^)×4y" or the
    ''' reverse, with answer "-12x^y".
    ''' </summary>
    Sub Mon8()     '乗分　11　指数2xの2乗分のx　3乗
        syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim x As Integer = 1
        Do
            Dim mset1 As String = ""        '正解用
            Dim mset2 As String = ""        '正解用
            Dim ms1 As String = ""              '正解用　普通の文字
            Dim ms2 As String = ""              '問題文用の指数
            Dim ms3 As String = ""              '問題文用の指数用mkotas
            Dim ms4 As String = ""              '問題文用　普通の文字
            Dim ms5 As String = ""              '問題文用　普通の文字
            Dim ms6 As String = ""              '問題文用　普通の文字
            Dim hms1 As String = ""             '半角問題文用
            Dim hms2 As String = ""             '半角問題文用指数
            Dim hms3 As String = ""             '半角問題文用普通の文字
            Dim s1 As String = ""               'stkota用
            Dim s2 As String = ""               'stkota用
            Dim i As Integer = rnd.Next(0, 10)
            If i >= 0 And i <= 7 Then
                hms1 = "x"
                hms2 = "x^"
                hms3 = "y"
            Else
                If i = 8 Then
                    hms1 = "a"
                    hms2 = "a^"
                    hms3 = "b"
                Else
                    If i = 9 Then
                        hms1 = "ab"
                        hms2 = "a^b^"
                        hms3 = "c"
                    End If
                End If
            End If
            Dim an As Integer = rnd.Next(1, 10)   'aの分子部分を指定　-10から
            If rnd.Next(0, 2) < 1 Then
                an = -1 * an
            End If
            If an = 1 Then
                an = -1
            End If

            Dim bn As Integer = rnd.Next(1, 10)   'aの分子部分を指定　-10から
            If rnd.Next(0, 2) < 1 Then
                bn = -1 * bn
            End If
            If bn = 1 Then
                bn = -1
            End If
            ' A negative coefficient brackets the whole term including the square, as in "(-3x^)",
            ' and its prefix ms5 is "(-3)×".
            Select Case an
                Case Is < -1
                    mset1 = "(" & an.ToString & hms2 & ")"      '正解用
                    ms5 = "(" & an.ToString & ")×"
                Case Is = -1
                    mset1 = "(-" & hms2 & ")"      '正解用
                    ms5 = "(-1)×"
                Case Is = 1
                    mset1 = hms2                '正解用
                    ms5 = ""
                Case Is > 1
                    mset1 = an.ToString & hms2      '正解用
                    ms5 = an.ToString & "×"               '正解用の頭　以外に使えたら使う
            End Select
            Dim cn As Integer = rnd.Next(1, 10)   'aの分子部分を指定　-10から
            If rnd.Next(0, 2) < 1 Then
                cn = -1 * cn
            End If

            ' cn may be +1, which leaves the letter bare and ms6 empty.
            Select Case cn
                Case Is < -1
                    mset2 = "(" & cn.ToString & hms3 & ")"      '正解用
                    ms6 = "(" & cn.ToString & ")×"
                Case Is = -1
                    mset2 = "(-" & hms3 & ")"      '正解用
                    ms6 = "(-1)×"
                Case Is = 1
                    mset2 = hms3                '正解用
                    ms6 = ""
                Case Is > 1
                    mset2 = cn.ToString & hms3      '正解用
                    ms6 = cn.ToString & "×"               '正解用の頭　以外に使えたら使う
            End Select
            If rnd.Next(0, 2) < 1 Then
                monst(x) = mset1 & "×" & mset2
            Else
                monst(x) = mset2 & "×" & mset1
            End If
            ' The product lies between −81 and 81; ±1 leaves only the sign in front of the
            ' letters.
            Select Case (an * cn)
                Case Is < -1
                    mkota(x) = (an * cn).ToString & hms2 & hms3
                Case Is = -1
                    mkota(x) = "-" & hms2 & hms3
                Case Is = 1
                    mkota(x) = hms2 & hms3
                Case Is > 1
                    mkota(x) = (an * cn).ToString & hms2 & hms3
            End Select
            ' For the example, stkota(x) becomes "(-3)×4×x^×y".
            stkota(x) = ms5 & ms6 & hms2 & "×" & hms3
            stkota(x + 10) = mkota(x)
            stkota(x + 20) = ""

            x += 1
        Loop Until x > 10
        Gyou2(0, 0, monst(0), 15)
        For x = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x) & "=" & mkota(x), 25)
            Else
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x), 25)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds ten products a·x × b·x of two signed fractional coefficients, each with the answer in
    ''' lowest terms times x². The first factor may reduce to a whole number, but the second always
    ''' stays a true fraction.
    ''' </summary>
    Sub Mon9()     '乗分　14　除の乗　指数2xの2乗分の2x　分数を入れる
        syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        Dim x As Integer = 1
        Do
            Dim mset1 As String = ""     '正解用
            Dim mset2 As String = ""     '正解用
            Dim ms1 As String = ""       '正解用の頭
            Dim ms6 As String = ""       '正解用の頭
            Dim hms1 As String = ""      '半角問題文用
            Dim hms2 As String = ""      '半角問題文用指数
            Dim hms3 As String = ""      '半角問題文用普通の文字
            Dim s1 As String = ""        'stkota用
            Dim l As Integer = rnd.Next(0, 10)
            If l >= 0 And l <= 7 Then
                hms1 = "x"
                hms2 = "x^"
                hms3 = "y"
            Else
                If l = 8 Then
                    hms1 = "a"  '20180709追加で変数lの見取り
                    hms2 = "a^"
                    hms3 = "b"
                Else '20180709追加
                    If l = 9 Then
                        hms1 = "ab"
                        hms2 = "a^b^"
                        hms3 = "c"  '20180709追加で変数lの見取り
                    End If
                End If
            End If
            Dim an As Integer = rnd.Next(1, 10)   'aの分子部分を指定　-10から
            If rnd.Next(0, 2) < 1 Then
                an = -1 * an
            End If
            If an = 1 Then
                an = -1
            End If
            Dim bn, bd As Integer
            ' ad is the first coefficient's denominator. If reduction leaves it at 1, the first
            ' factor is drawn without a fraction.
            Dim ad As Integer = rnd.Next(1, 10)   'aの分母部分を指定　-10から
            '約分の作業
            Dim aa As Integer = an
            Dim ba As Integer = ad
            Dim k As Integer = 1
            ' The gcd search to 10 covers both parts, which are at most 9 in size, so k divides an
            ' and ad exactly.
            For i6 = 1 To 10
                If aa Mod i6 = 0 And ba Mod i6 = 0 Then
                    k = i6
                End If
            Next
            an = (aa / k)
            ad = (ba / k)
            '・・・約分作業終わり'
            'bの分母分子部分を決定'
            Do
                ' The second coefficient is redrawn until its reduced denominator exceeds 1. For
                ' example, bn = 4 and bd = 2 reduce to 2/1 and are discarded, while 4/6 reduces to
                ' 2/3 and stays.
                bn = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    bn = -1 * bn
                End If
                bd = rnd.Next(1, 10)
                '約分の作業
                aa = bn
                ba = bd
                l = 1
                For i6 = 1 To 10
                    If aa Mod i6 = 0 And ba Mod i6 = 0 Then
                        l = i6
                    End If
                Next
                bn = (aa / l)
                bd = (ba / l)
                '・・・約分作業終わり
            Loop Until bd > 1

            ' mset1 and ms1 follow the Mon2 pattern with the plain letter; a positive fraction
            ' stays unbracketed here, as in "#3/2#x".
            If ad = 1 Then
                Select Case an 'もとの表示　分母が1のとき
                    Case Is < -1
                        mset1 = "(" & an.ToString & hms1 & ")"        '正解用
                        ms1 = "(" & an.ToString & ")×"
                    Case Is = -1
                        mset1 = "(-" & hms1 & ")"        '正解用
                        ms1 = "(-1)×"
                    Case Is = 1
                        mset1 = hms1        '正解用
                        ms1 = ""
                    Case Is > 1
                        mset1 = an.ToString & hms1        '正解用
                        ms1 = an.ToString & "×"
                End Select
            Else
                If an < 0 Then
                    mset1 = "Í-#" & Math.Abs(an).ToString & "/" & ad.ToString & "#" & hms1 & "Ì"        '正解用
                    ms1 = "Í-#" & Math.Abs(an).ToString & "/" & ad.ToString & "#Ì×"
                Else
                    mset1 = "#" & Math.Abs(an).ToString & "/" & ad.ToString & "#" & hms1        '正解用
                    ms1 = "#" & Math.Abs(an).ToString & "/" & ad.ToString & "#×"
                End If
            End If
            If bd = 1 Then
                Select Case bn 'もとの表示
                    Case Is < -1
                        mset2 = "(" & bn.ToString & hms1 & ")"        '正解用
                        ms6 = "(" & bn.ToString & ")×"
                    Case Is = -1
                        mset2 = "(-" & hms1 & ")"        '正解用
                        ms6 = "(-1)×"
                    Case Is = 1
                        mset2 = hms1        '正解用
                        ms6 = ""
                    Case Is > 1
                        mset2 = bn.ToString & hms1        '正解用
                        ms6 = bn.ToString & "×"
                End Select
            Else
                If bn < 0 Then
                    mset2 = "Í-#" & Math.Abs(bn).ToString & "/" & bd.ToString & "#" & hms1 & "Ì"        '正解用
                    ms6 = "Í-#" & Math.Abs(bn).ToString & "/" & bd.ToString & "#Ì×"
                Else
                    mset2 = "#" & Math.Abs(bn).ToString & "/" & bd.ToString & "#" & hms1        '正解用
                    ms6 = "#" & Math.Abs(bn).ToString & "/" & bd.ToString & "#×"
                End If
            End If
            monst(x) = mset1 & "×" & mset2

            ' The product's parts are at most 81, so a search to 100 finds the gcd. For example,
            ' −3/2 times 2/3 gives −6/6, k = 6 leaves −1/1, and the ba = 1 branch writes the
            ' answer as "-x^".
            aa = an * bn '約分の作業
            ba = ad * bd
            k = 1
            For i6 = 1 To 100
                If aa Mod i6 = 0 And ba Mod i6 = 0 Then
                    k = i6
                End If
            Next
            aa = (aa / k)
            ba = (ba / k)
            If ba = 1 Then
                Select Case aa
                    Case Is < -1
                        mkota(x) = aa.ToString & hms2
                    Case Is = -1
                        mkota(x) = "-" & hms2
                    Case Is = 1
                        mkota(x) = hms2
                    Case Is > 1
                        mkota(x) = aa.ToString & hms2
                End Select

            Else
                If aa < 0 Then
                    mkota(x) = "-#" & Math.Abs(aa).ToString & "/" & ba.ToString & "#" & hms2
                Else
                    mkota(x) = "#" & Math.Abs(aa).ToString & "/" & ba.ToString & "#" & hms2
                End If
            End If
            ' stkota(x) lists both coefficient prefixes and then x × x. For the example above it
            ' reads "Í-#3/2#Ì×#2/3#×x×x".
            stkota(x) = ms1 & ms6 & hms1 & "×" & hms1

            stkota(x + 10) = mkota(x)
            stkota(x + 20) = ""

            x += 1
        Loop Until x > 10
        Gyou2(0, 0, monst(0), 15)
        For x = 1 To 10

            If RadioButton5.Checked = True Then
                ' Mon9 draws every row with width 15, with or without the answer.
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x) & "=" & mkota(x), 15)
            Else
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x), 15)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds ten squares (b/d · x)² of a signed fraction whose denominator is at least 2, each
    ''' with the answer b²/d² · x². For example, bn = −2 and bd = 3 give "Í-#2/3#xÌÒ" with answer
    ''' "#4/9#x^".
    ''' </summary>
    Sub Mon10()     '除法
        syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim x As Integer = 1
        Do
            Dim mset1 As String = ""     '正解用
            Dim hms1 As String = ""      '半角問題文用
            Dim hms2 As String = ""      '半角問題文用指数
            Dim hms3 As String = ""      '半角問題文用普通の文字
            Dim s1 As String = ""        'stkota用
            Dim l As Integer = rnd.Next(0, 10)
            If l >= 0 And l <= 7 Then
                hms1 = "x"
                hms2 = "x^"
                hms3 = "y"
            Else
                If l = 8 Then
                    hms1 = "a"  '20180709追加で変数lの見取り
                    hms2 = "a^"
                    hms3 = "b"
                Else '20180709追加
                    If l = 9 Then
                        hms1 = "ab"
                        hms2 = "a^b^"
                        hms3 = "c"  '20180709追加で変数lの見取り
                    End If
                End If
            End If
            Dim an As Integer = rnd.Next(1, 10)   'aの分子部分を指定　-10から
            If rnd.Next(0, 2) < 1 Then
                an = -1 * an
            End If
            If an = 1 Then
                an = -1
            End If
            Dim bn, bd As Integer
            Dim ad As Integer = rnd.Next(1, 10)   'aの分母部分を指定　-10から
            '約分の作業
            Dim aa As Integer = an
            Dim ba As Integer = ad
            Dim k As Integer = 1
            For i6 = 1 To 10
                If aa Mod i6 = 0 And ba Mod i6 = 0 Then
                    k = i6
                End If
            Next
            an = (aa / k)
            ad = (ba / k)
            '・・・約分作業終わり'
            'bの分母分子部分を決定'
            Do
                ' The loop repeats until the reduced denominator is at least 2, so every question
                ' squares a true fraction.
                bn = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    bn = -1 * bn
                End If
                bd = rnd.Next(1, 10)
                '約分の作業
                aa = bn
                ba = bd
                l = 1
                For i6 = 1 To 10
                    If aa Mod i6 = 0 And ba Mod i6 = 0 Then
                        l = i6
                    End If
                Next
                bn = (aa / l)
                bd = (ba / l)
                '・・・約分作業終わり
            Loop Until bd > 1

            If bd = 1 Then
                Select Case bn 'もとの表示　分母が1のとき
                    Case Is < -1
                        mset1 = "(" & bn.ToString & hms1 & ")"        '正解用
                        s1 = mset1                '正解用
                    Case Is = -1
                        mset1 = "(-" & hms1 & ")"        '正解用
                        s1 = mset1                '正解用
                    Case Is = 1
                        mset1 = hms1        '正解用
                        s1 = mset1               '正解用
                    Case Is > 1
                        mset1 = bn.ToString & hms1        '正解用
                        s1 = mset1                 '正解用
                End Select
            Else
                ' The question always brackets the fraction with Í … Ì before the raised Ò, so the
                ' square covers sign, fraction and letter. s1, used in stkota, keeps the brackets
                ' only when the fraction is negative.
                If bn < 0 Then
                    mset1 = "Í-#" & Math.Abs(bn).ToString & "/" & bd.ToString & "#" & hms1 & "Ì"        '正解用
                    s1 = mset1
                Else
                    mset1 = "Í#" & Math.Abs(bn).ToString & "/" & bd.ToString & "#" & hms1 & "Ì"        '正解用
                    s1 = "#" & Math.Abs(bn).ToString & "/" & bd.ToString & "#" & hms1
                End If
            End If

            monst(x) = mset1 & "Ò"

            ' bn/bd is already reduced, and squares of coprime numbers stay coprime, so bn²/bd²
            ' needs no second reduction. A square is never negative, so the answer has no minus;
            ' −2/3 gives "#4/9#x^".
            mkota(x) = "#" & Math.Abs(bn * bn).ToString & "/" & (bd * bd).ToString & "#" & hms2 '答え

            ' stkota(x) writes the square as the factor times itself, e.g. "Í-#2/3#xÌ×Í-#2/3#xÌ".
            stkota(x) = s1 & "×" & s1
            stkota(x + 10) = mkota(x)
            stkota(x + 20) = ""

            x += 1
        Loop Until x > 10
        Gyou2(0, 0, monst(0), 15)
        For x = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x) & "=" & mkota(x), 15)
            Else
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x), 15)
            End If
        Next
        PictureBox1.Image = img
    End Sub


    ''' <summary>
    ''' Builds ten divisions a·x³ ÷ b·x with a = b × bd, so each quotient is bd·x², following the
    ''' mon4 pattern with a cube. For example, bn = 3 and bd = −2 give "-6x~÷3x" with answer "-2x^".
    ''' </summary>
    Sub Mon11()
        'ｐ94に10問目　乗分　15　乗　指数2xの3乗分のx 指数毎に異なる
        syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        Dim x As Integer = 1
        Do
            Dim mset1 As String = ""          '正解用
            Dim mset2 As String = ""          '正解用
            Dim ms1 As String = ""            '正解用　普通の文字
            Dim ms2 As String = ""            '正解用　普通の文字
            Dim ms3 As String = ""            '問題文用の指数
            Dim ms4 As String = ""            '問題文用の指数用mkotas
            Dim ms6 As String = ""            '問題文用の分数
            Dim ms5 As String = ""            '問題文用　普通の文字
            Dim ms9 As String = ""            '問題文用　普通の文字
            Dim hms1 As String = ""           '半角問題文用
            Dim hms2 As String = ""           '半角問題文用指数
            Dim hms3 As String = ""           '半角問題文用普通の文字
            Dim s1 As String = ""             'stkota用
            Dim s2 As String = ""             'stkota用
            Dim i As Integer = rnd.Next(0, 9)
            If i >= 0 And i <= 7 Then
                hms1 = "x"
                hms3 = "y"
            Else
                If i = 8 Then
                    hms1 = "a"
                    hms3 = "b"
                End If
            End If
            Dim bn As Integer = rnd.Next(1, 10)     'bの分子部分を指定　-10から
            If rnd.Next(0, 2) < 1 Then
                bn = -1 * bn
            End If
            Dim bd As Integer = rnd.Next(1, 10)     'bの分母部分を指定　-10かfrom
            If rnd.Next(0, 2) < 1 Then
                bd = -1 * bd
            End If
            Dim an As Integer = bn * bd
            Select Case an
                Case Is < -1
                    ' The ~ after the letter is Gyou2's small 3, the cube, and ms5 spells the cube
                    ' as three factors for the cancellation.
                    mset1 = an.ToString & hms1 & "~"
                    ms5 = Math.Abs(an).ToString & "× " & hms1 & "× " & hms1 & "× " & hms1
                Case Is = -1
                    mset1 = "-" & hms1 & "~"
                    ms5 = hms1 & "× " & hms1 & "× " & hms1
                Case Is = 1
                    mset1 = hms1 & "~"
                    ms5 = hms1 & "× " & hms1 & "× " & hms1
                Case Is > 1
                    mset1 = an.ToString & hms1 & "~"
                    ms5 = Math.Abs(an).ToString & "× " & hms1 & "× " & hms1 & "× " & hms1
            End Select
            Select Case bn 'もとの表示
                Case Is < -1
                    mset2 = "(" & bn.ToString & hms1 & ")"        '正解用
                    ms6 = "Í-#1/" & (-1 * bn).ToString & hms1 & "#Ì"  '問題文用の分数
                    ms9 = Math.Abs(bn).ToString & "× " & hms1
                Case Is = -1
                    mset2 = "(-" & hms1 & ")"        '正解用
                    ms6 = "Í-#1/" & hms1 & "#Ì"  '問題文用の分数
                    ms9 = hms1
                Case Is = 1
                    mset2 = hms1        '正解用
                    ms6 = "#1/" & hms1 & "#"  '問題文用の分数
                    ms9 = hms1
                Case Is > 1
                    mset2 = bn.ToString & hms1        '正解用
                    ms6 = "#1/" & bn.ToString & hms1 & "#"  '問題文用の分数
                    ms9 = Math.Abs(bn).ToString & "× " & hms1
            End Select
            monst(x) = mset1 & "÷" & mset2

            Select Case bd
                Case Is < -1
                    ' The answer uses ^ for the square left after one factor cancels.
                    mkota(x) = bd.ToString & hms1 & "^"
                Case Is = -1
                    mkota(x) = "-" & hms1 & "^"
                Case Is = 1
                    mkota(x) = hms1 & "^"
                Case Is > 1
                    mkota(x) = bd.ToString & hms1 & "^"
            End Select
            stkota(x) = mset1 & "×" & ms6
            ' As in mon4, an × bn has the sign of bd. The example gives −18, so the step is "-#6×
            ' x× x× x/3× x#".
            If (an * bn) < 0 Then
                stkota(x + 10) = "-#" & ms5 & "/" & ms9 & "#"
            Else
                stkota(x + 10) = "#" & ms5 & "/" & ms9 & "#"
            End If
            stkota(x + 20) = mkota(x)
            x += 1
        Loop Until x > 10
        Gyou2(0, 0, monst(0), 15)
        For x = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x) & "=" & mkota(x), 25)
            Else
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x), 25)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds ten divisions a·x·y ÷ b·x·y with a = b × bd, so every quotient is the bare number bd,
    ''' positive or negative. For example, bn = −4 and bd = −3 give "12xy÷(-4xy)" with answer "-3".
    ''' </summary>
    Sub Mon12()     'ｐ94に11問目　指数毎に異なる分数
        syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim x As Integer = 1
        Do
            Dim mset1 As String = ""     '正解用
            Dim mset2 As String = ""     '正解用
            Dim ms1 As String = ""       '正解用　普通の文字
            Dim ms2 As String = ""       '正解用　普通の文字
            Dim ms3 As String = ""       '問題文用の指数
            Dim ms4 As String = ""       '問題文用の指数用mkotas
            Dim ms6 As String = ""       '問題文用の分数
            Dim ms5 As String = ""       '問題文用　普通の文字
            Dim ms9 As String = ""       '問題文用　普通の文字
            Dim hms1 As String = ""      '半角問題文用
            Dim hms2 As String = ""      '半角問題文用指数
            Dim hms3 As String = ""      '半角問題文用普通の文字
            Dim s1 As String = ""        'stkota用
            Dim s2 As String = ""        'stkota用
            Dim i As Integer = rnd.Next(0, 9)
            If i >= 0 And i <= 7 Then
                hms1 = "x"
                hms3 = "y"
            Else
                If i = 8 Then
                    hms1 = "a"
                    hms3 = "b"
                End If
            End If
            Dim bn As Integer = rnd.Next(1, 10)     'bの分子部分を指定　-10から
            If rnd.Next(0, 2) < 1 Then
                bn = -1 * bn
            End If
            Dim bd As Integer = rnd.Next(1, 10)     'bの分母部分を指定　-10かfrom
            If rnd.Next(0, 2) < 1 Then
                bd = -1 * bd
            End If
            Dim an As Integer = bn * bd
            Select Case an
                Case Is < -1
                    mset1 = an.ToString & hms1 & hms3
                    ms5 = Math.Abs(an).ToString & "× " & hms1 & "× " & hms3
                Case Is = -1
                    mset1 = "-" & hms1 & hms3
                    ms5 = hms1 & "× " & hms3
                Case Is = 1
                    mset1 = hms1 & hms3
                    ms5 = hms1 & "× " & hms3
                Case Is > 1
                    mset1 = an.ToString & hms1 & hms3
                    ms5 = Math.Abs(an).ToString & "× " & hms1 & "× " & hms3
            End Select
            ' The divisor carries both letters, so the reciprocal ms6 and the factor list ms9
            ' include both, e.g. "Í-#1/4xy#Ì" and "4× x× y".
            Select Case bn
                Case Is < -1
                    mset2 = "(" & bn.ToString & hms1 & hms3 & ")"        '正解用
                    ms6 = "Í-#1/" & (-1 * bn).ToString & hms1 & hms3 & "#Ì"  '問題文用の分数
                    ms9 = Math.Abs(bn).ToString & "× " & hms1 & "× " & hms3
                Case Is = -1
                    mset2 = "(-" & hms1 & hms3 & ")"        '正解用
                    ms6 = "Í-#1/" & hms1 & hms3 & "#Ì"  '問題文用の分数
                    ms9 = hms1 & "× " & hms3
                Case Is = 1
                    mset2 = hms1 & hms3        '正解用
                    ms6 = "#1/" & hms1 & hms3 & "#"  '問題文用の分数
                    ms9 = hms1 & "× " & hms3
                Case Is > 1
                    mset2 = bn.ToString & hms1 & hms3        '正解用
                    ms6 = "#1/" & bn.ToString & hms1 & hms3 & "#"  '問題文用の分数
                    ms9 = Math.Abs(bn).ToString & "× " & hms1 & "× " & hms3
            End Select
            monst(x) = mset1 & "÷" & mset2
            ' bd.ToString already includes the minus for negative values, so the answer needs no
            ' separate sign handling.
            mkota(x) = bd.ToString
            stkota(x) = mset1 & "×" & ms6
            ' an × bn = bn² × bd, so the cancellation fraction is negative exactly when bd is,
            ' matching the answer.
            If (an * bn) < 0 Then
                stkota(x + 10) = "-#" & ms5 & "/" & ms9 & "#"
            Else
                stkota(x + 10) = "#" & ms5 & "/" & ms9 & "#"
            End If
            stkota(x + 20) = mkota(x)
            x += 1
        Loop Until x > 10
        Gyou2(0, 0, monst(0), 15)
        For x = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x) & "=" & mkota(x), 25)
            Else
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x), 25)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Copies the current set into the public mon arrays and reopens Form32. Indices 0 to 10 of
    ''' monst, mkota and miti and all 101 entries of stkota are copied. Slots the last generator did
    ''' not write therefore carry their earlier values.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click  '印刷

        For x = 0 To 10
            mondai(x) = monst(x)
            monkotas(x) = mkota(x)
            moniti(x) = miti(x)
        Next
        For x = 0 To 100
            monstkota(x) = stkota(x)
        Next
        ' Closing the default instance disposes it, and the next reference to Form32 makes a fresh
        ' instance. Show therefore always opens a new form, after the copies above are in place.
        Form32.Close()
        Form32.Show()
    End Sub

    ''' <summary>
    ''' Makes the same copy as Button10, then reopens Form33 the same way.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        For x = 0 To 10
            mondai(x) = monst(x)
            monkotas(x) = mkota(x)
            moniti(x) = miti(x)
        Next
        For x = 0 To 100
            monstkota(x) = stkota(x)
        Next
        Form33.Close()
        Form33.Show()
    End Sub

    ''' <summary>
    ''' Makes the same copy again, then reopens Form34.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        For x = 0 To 10
            mondai(x) = monst(x)
            monkotas(x) = mkota(x)
            moniti(x) = miti(x)
        Next
        For x = 0 To 100
            monstkota(x) = stkota(x)
        Next
        Form34.Close()
        Form34.Show()
    End Sub


    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' The image is copied only after the user answers Yes.
        If MessageBox.Show("クリックボードにコピーしますか？", "",
       MessageBoxButtons.YesNo,
       MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then

            With PictureBox1
                If Not (.Image Is Nothing) Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With

            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
    ''' <summary>
    ''' Each generator button replaces the whole current set: monst, mkota and stkota are
    ''' overwritten and img is cleared. Copies already taken by the copy buttons are then the only
    ''' record of the earlier set.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Mon1()
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Mon2()
    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Mon3()
    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Mon6()
    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Mon5()
    End Sub
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Mon7()
    End Sub
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Mon8()
    End Sub
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Mon9()
    End Sub
    ''' <summary>
    ''' Button11 runs Mon10; Button10 is the copy-and-open handler.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Mon10()
    End Sub
    ''' <summary>
    ''' Unlike the other form buttons, this one reopens Form35 without copying any arrays first.
    ''' </summary>
    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        Form35.Close()
        Form35.Show()
    End Sub

    ''' <summary>
    ''' Redraws the current set with answers without drawing new numbers, so the answers belong to
    ''' the questions already on screen. Every row uses the width 25 most generators draw with, so
    ''' a long row stays on its line.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click  '答表示
        ' Only stkota is copied to monstkota here; mondai, monkotas and moniti keep whatever the
        ' last copy button stored.
        For x = 0 To 100
            monstkota(x) = stkota(x)
        Next
        ' syoki is not called, so only the 600 × 610 area is whitened before the redraw.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        Gyou2(0, 0, monst(0), 15)
        For x = 1 To 10
            Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x) & "=" & mkota(x), 25)
        Next

        PictureBox1.Image = img
        ' The button hides itself and the radio buttons switch to RadioButton5. The next generator
        ' run then draws answers, and syoki keeps Button12 hidden.
        Button12.Hide()     '20211007追加
        RadioButton6.Checked = False
        RadioButton5.Checked = True
    End Sub

    ''' <summary>
    ''' Checks the six question-number boxes (TextBox3–8). Each box must hold 1 to 10, and an
    ''' empty box gets the same message. At the first bad value the box is cleared and focused, and
    ''' nothing is copied or opened.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click '選択6問印刷
        ' A blank box gets the same message, since the sheet reads every box as a number.
        If TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or
                TextBox7.Text = "" Or TextBox8.Text = "" Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            Exit Sub
        End If
        If TextBox3.Text <> "" Then
            ' A number beyond the Integer range, such as eleven or more digits, or text that is
            ' not a number, fails the check like any other value outside 1 to 10.
            If OutOfRange(TextBox3.Text) Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox3.Text = ""
                TextBox3.Focus()
                Exit Sub
            End If
        End If
        If TextBox4.Text <> "" Then
            If OutOfRange(TextBox4.Text) Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox4.Text = ""
                TextBox4.Focus()
                Exit Sub
            End If
        End If

        If TextBox5.Text <> "" Then
            If OutOfRange(TextBox5.Text) Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox5.Text = ""
                TextBox5.Focus()
                Exit Sub
            End If
        End If
        If TextBox6.Text <> "" Then
            If OutOfRange(TextBox6.Text) Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox6.Text = ""
                TextBox6.Focus()
                Exit Sub
            End If
        End If
        If TextBox7.Text <> "" Then
            If OutOfRange(TextBox7.Text) Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox7.Text = ""
                TextBox7.Focus()
                Exit Sub
            End If
        End If
        If TextBox8.Text <> "" Then
            If OutOfRange(TextBox8.Text) Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox8.Text = ""
                TextBox8.Focus()
                Exit Sub
            End If
        End If
        ' Same copy as the other print buttons, taken only after every box has passed the check.
        For x = 0 To 10
            mondai(x) = monst(x)
            monkotas(x) = mkota(x)
            moniti(x) = miti(x)
        Next
        For x = 0 To 100
            monstkota(x) = stkota(x)
        Next

        ' Form36 is reopened fresh, as the other forms are, once the copies above are in place.
        Form36.Close()
        Form36.Show()
    End Sub
    ''' <summary>
    ''' For example, "7" and "10" give False, while "0", "11" and "" give True, and "007" parses to
    ''' 7 and passes. OrElse stops at a failed parse, so n, which TryParse then leaves at 0, is
    ''' never compared.
    ''' </summary>
    Private Function OutOfRange(s As String) As Boolean
        Dim n As Integer
        Return Not Integer.TryParse(s, n) OrElse n < 1 OrElse n > 10
    End Function

    '0502追加
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) _
    Handles TextBox8.KeyPress, TextBox7.KeyPress, TextBox6.KeyPress, TextBox5.KeyPress, _
            TextBox4.KeyPress, TextBox3.KeyPress

        ' Setting Handled keeps the character out of the box, so typing is limited to digits and
        ' Backspace. Text pasted through the context menu does not raise KeyPress, so the click
        ' handlers' range test still sees whatever the box holds.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            '0から9までの数字とバックスペース以外の時は、イベントをキャンセルする
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same check as the six-question button, on the four boxes TextBox3–6. A new Form37 opens only
    ''' when all four boxes hold 1 to 10.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click     '選択4問選択印刷
        ' A blank box gets the same message, since the sheet reads every box as a number.
        If TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            Exit Sub
        End If
        If TextBox3.Text <> "" Then
            If OutOfRange(TextBox3.Text) Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox3.Text = ""
                TextBox3.Focus()
                Exit Sub
            End If
        End If
        If TextBox4.Text <> "" Then
            If OutOfRange(TextBox4.Text) Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox4.Text = ""
                TextBox4.Focus()
                Exit Sub
            End If
        End If

        If TextBox5.Text <> "" Then
            If OutOfRange(TextBox5.Text) Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox5.Text = ""
                TextBox5.Focus()
                Exit Sub
            End If
        End If
        If TextBox6.Text <> "" Then
            If OutOfRange(TextBox6.Text) Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox6.Text = ""
                TextBox6.Focus()
                Exit Sub
            End If
        End If


        ' The copy matches the one for the six-question button; only the four boxes checked above
        ' need valid numbers.
        For x = 0 To 10
            mondai(x) = monst(x)
            monkotas(x) = mkota(x)
            moniti(x) = miti(x)
        Next
        For x = 0 To 100
            monstkota(x) = stkota(x)
        Next

        ' Form37 is reopened fresh, as with the other forms.
        Form37.Close()
        Form37.Show()
    End Sub

    ''' <summary>
    ''' Button15 runs Mon11 and Button16 runs Mon12; both draw a new set, like the other generator
    ''' buttons.
    ''' </summary>
    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Mon11()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Mon12()
    End Sub

End Class
