Partial Public Class Form101
    Inherits System.Windows.Forms.Form

    '(4)改行あり数式付き文字列表示++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' sx is the pixel offset along the current line and x a width count used for wrapping,
        ' both reset on each wrap; yo is the line spacing, and the rest are scratch values reused
        ' across branches.
        Dim sx, x, yo, i, bai, nn, n, kk, sxx, h, n2, s3, s4 As Integer
        Dim k, c, dd, cc As String
        Dim HH As Boolean
        ' Scratch bitmap for bracket glyphs: each bracket is drawn here at normal size and then
        ' copied onto g3 stretched to twice its height, so it spans a stacked fraction; it is
        ' cleared before each use and disposed at the end.
        Dim bbb As New Bitmap(50, 100)
        Dim g2 = Graphics.FromImage(bbb)

        yo = 40
        ' The drawing baseline is 12 pixels below the caller's y, and each wrap adds yo (40).
        yy = 12 + yy
        sx = 0
        x = 0
        ' The bound is read once, so every branch that consumes more than one character pads st
        ' with spaces; otherwise the Remove at the loop end would throw on an empty string.
        For i = 1 To st.Length
            ' Þ and Ý only switch HH, which lowers plain denominator characters by 4 pixels; they
            ' draw nothing and advance neither counter.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then '以下の数式あり
                HH = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                HH = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, i) < "{" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + sx, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    sx = sx + 22 'Mのとき
                Else
                    sx = sx + 15 ' 1文字用幅
                End If
                x = x + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                ' $text$ group: the opening mark is removed, and nn is the closing mark's index.
                ' The text is cut out and cc.Length+2 spaces are appended, which leaves the
                ' closing mark at the front for the loop-end Remove to drop. With no closing mark,
                ' IndexOf gives -1, which Left rejects with an exception.
                st = st.Remove(0, 1) + "   "
                nn = st.IndexOf("$")
                cc = Microsoft.VisualBasic.Left(st, nn)
                k = ""
                For ii = 1 To cc.Length + 2
                    k = k + " "
                Next
                st = st.Remove(0, nn) + k
                g3.DrawString(cc, fnti, Brushes.Black, xx + sx + 3, yy)
                ' The "$" group is drawn on g3 with fnti, at 32 px per character.
                sx = sx + cc.Length * 32
                x = x + cc.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then  '^2乗
                ' Ò and Ó draw a small 2 or 3 raised 12 pixels; ~ and ¡ draw 3 or 4 at the
                ' baseline instead, each 12 pixels wide.
                g3.DrawString("2", fntt, Brushes.Black, xx + sx + 3, yy - 12)
                sx = sx + 12
                x = x + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then  '^3乗
                g3.DrawString("3", fntt, Brushes.Black, xx + sx + 3, yy - 12)
                sx = sx + 12
                x = x + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then  '^3乗ルート
                g3.DrawString("3", fntt, Brushes.Black, xx + sx + 3, yy)
                sx = sx + 12
                x = x + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then  '^4乗ルート
                g3.DrawString("4", fntt, Brushes.Black, xx + sx + 3, yy)
                sx = sx + 12
                x = x + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then  '(
                ' Opening brackets are drawn at -7 in the scratch bitmap, placed 5 pixels right,
                ' and advance 11. Closing ones use -4, are placed 3 right, and advance 12
                ' (14-5+3).
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("(", fnt, Brushes.Black, -7, 0)
                ' The 50x100 bitmap is stretched into a 50x200 rectangle whose top is 12 pixels
                ' above the baseline.
                g3.DrawImage(bbb, xx + sx + 5, yy - 12, 50, 200)
                sx = sx + 11
                x = x + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then  ')
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bbb, xx + sx + 3, yy - 12, 50, 200)
                sx = sx + 14 - 5 + 3
                x = x + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then  '{
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bbb, xx + sx + 5, yy - 12, 50, 200)
                sx = sx + 11
                x = x + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then  '}
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bbb, xx + sx + 3, yy - 12, 50, 200)
                sx = sx + 14 - 5 + 3
                x = x + 1
                '    '-----------------ルート++++++++++++++++++++++++++++++++++++++++++
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                ' &text& draws a radical 22 pixels wide, then the group text one character at a
                ' time; sxx remembers where the text starts for the line drawn after it.
                st = st.Remove(0, 1) + "   "
                nn = st.IndexOf("&")
                cc = Microsoft.VisualBasic.Left(st, nn)
                k = ""
                For ii = 1 To cc.Length + 2
                    k = k + " "
                Next
                st = st.Remove(0, nn) + k
                g3.DrawString("√", fnt, Brushes.Black, xx + sx + 3, yy)
                sx = sx + 22
                sxx = sx
                ' Inside the radical, lower-case letters take 15 or 22 pixels, ^ a small 2 of 12,
                ' characters from ( up to 9 take 14 and others 28. cc loses its first character
                ' each pass, so Left always sees the next one.
                For ii = 1 To cc.Length   '1からL分
                    If Microsoft.VisualBasic.Left(cc, 1) >= "a" And Microsoft.VisualBasic.Left(cc, i) < "{" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(cc, 1), fntcc, Brushes.Black, xx + sx, yy - 6 + 2)
                        If Microsoft.VisualBasic.Left(cc, 1) = "m" Or Microsoft.VisualBasic.Left(cc, 1) = "w" Then
                            sx = sx + 22 'Mのとき
                        Else
                            sx = sx + 15 ' 1文字用幅
                        End If
                        x = x + 1
                    ElseIf Microsoft.VisualBasic.Left(cc, 1) = "^" Then  '^2乗
                        g3.DrawString("2", fntt, Brushes.Black, xx + sx + 3, yy)
                        sx = sx + 12
                        x = x + 1
                    Else
                        g3.DrawString(Microsoft.VisualBasic.Left(cc, 1), fnt, Brushes.Black, xx + sx, yy)
                        If Microsoft.VisualBasic.Left(cc, 1) >= "(" And Microsoft.VisualBasic.Left(cc, i) < ":" Then  '("<=I<":")
                            sx = sx + 14
                            x = x + 1
                        Else
                            sx = sx + 28
                            x = x + 1
                        End If
                    End If
                    cc = cc.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + sxx, yy + 1, xx + sx, yy + 1)   '下部に線
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                ' @text@ draws the group in fnt at 16 pixels per character, half the spacing of a
                ' $ group.
                st = st.Remove(0, 1) + "   "
                nn = st.IndexOf("@")
                cc = Microsoft.VisualBasic.Left(st, nn)
                k = ""
                For ii = 1 To cc.Length + 2
                    k = k + " "
                Next
                st = st.Remove(0, nn) + k
                g3.DrawString(cc, fnt, Brushes.Black, xx + sx + 3, yy)
                sx = sx + cc.Length * 16
                x = x + cc.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                ' ¢text¢ draws the group with an arc over it: 24 pixels wide for two characters
                ' and 36 otherwise, sweeping 170 degrees from 185 so it bows upward.
                st = st.Remove(0, 1) + "   "
                nn = st.IndexOf("¢")
                cc = Microsoft.VisualBasic.Left(st, nn)
                k = ""
                For ii = 1 To cc.Length + 2
                    k = k + " "
                Next
                st = st.Remove(0, nn) + k
                g3.DrawString(cc, fnt, Brushes.Black, xx + sx + 3, yy)
                If cc.Length = 2 Then
                    g3.DrawArc(pen1b, xx + sx + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + sx + 8, yy - 2, 36, 10, 185, 170)
                End If
                sx = sx + cc.Length * 16
                x = x + cc.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                ' Æ stacks + over - to form a plus-minus sign 17 pixels wide.
                g3.DrawString("+", fnt, Brushes.Black, xx + sx + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + sx + 3, yy + 8)
                sx = sx + 17
                x = x + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then  '^2乗
                g3.DrawString("2", fntt, Brushes.Black, xx + sx + 3, yy)
                sx = sx + 12
                x = x + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then  '^2乗
                g3.DrawString("2", fntt, Brushes.Black, xx + sx + 3, yy - 12)
                sx = sx + 12
                x = x + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then  '^3乗
                g3.DrawString("3", fntt, Brushes.Black, xx + sx + 3, yy - 12)
                sx = sx + 12
                x = x + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                ' #num/den# fraction: c takes the text before /, dd the text up to the closing #,
                ' and st is padded with many more spaces than were consumed.
                st = st.Remove(0, 1) + "  "
                nn = st.IndexOf("/")
                c = Microsoft.VisualBasic.Left(st, nn)
                st = st.Remove(0, nn + 1) + "                                       　  "
                nn = st.IndexOf("#")
                dd = Microsoft.VisualBasic.Left(st, nn)
                st = st.Remove(0, nn) + "                                    　 "
                sx = sx + 2   'フラクション前
                ' Order matters: a numerator of 0 is tested first, so 0/1 prints 0. A denominator
                ' of 1 prints only the numerator, inline at 15 pixels per character.
                If c = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + sx, yy)
                    sx = sx + 15
                    x = x + 1
                ElseIf dd = "1" Then
                    g3.DrawString(c, fnt, Brushes.Black, xx + sx, yy)
                    sx = sx + c.Length * 15
                    x = x + c.ToString.Length
                ElseIf c.ToString.Length < dd.ToString.Length Then

                    '分母大きい時+++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                    '-------------6.6---------------------
                    '     | 分母lよりp長い場合の補正   l
                    '-----++++++++++-------------------

                    n = (dd.ToString.Length - c.ToString.Length) * 7
                    ' n centres the numerator over a longer denominator by half a 14-pixel glyph
                    ' per extra character; for 1 over 12, n = (2-1)*7 = 7. sxx walks the
                    ' numerator, which is drawn 12 pixels above the baseline.
                    sxx = xx + sx + 5
                    kk = 0
                    s3 = 0
                    s4 = 0
                    n2 = 0
                    bai = 0
                    For bb = 0 To c.Length - 1
                        ' √ in the numerator starts an overline at s3 and sets kk to 6 and n2 to
                        ' 2. After that, each + or - stores in bai the sign's x plus 5, so the
                        ' overline can stop at the last such sign instead of the numerator's end.
                        If c.Substring(bb, 1) = "√" Then  'ルート
                            g3.DrawString("√", fnt, Brushes.Black, sxx + n, yy - 12)
                            s3 = sxx + n + 15 + 5
                            sxx = sxx + 15 + 2
                            kk = 6
                            n2 = 2
                        ElseIf c.Substring(bb, 1) = "Æ" Then  '複正負号
                            g3.DrawString("+", fnt, Brushes.Black, sxx + n, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, sxx + n, yy - 4)
                            sxx = sxx + 14
                        ElseIf c.Substring(bb, 1) = "^" Then  '^2乗;
                            g3.DrawString("2", fntt, Brushes.Black, sxx + n + 4, yy - 12 + 2)
                            sxx = sxx + 10
                        ElseIf c.Substring(bb, 1) >= "a" And c.Substring(bb, 1) <= "z" Then '通常
                            g3.DrawString(c.Substring(bb, 1), fntcc, Brushes.Black, sxx + n, yy - 12 - 5 + 2)
                            sxx = sxx + 14
                        Else  '通常
                            g3.DrawString(c.Substring(bb, 1), fnt, Brushes.Black, sxx + n, yy - 12)
                            sxx = sxx + 14
                        End If
                        If kk = 6 Then '正負号補正
                            If c.Substring(bb, 1) = "+" Or c.Substring(bb, 1) = "-" Then bai = sxx + n + 5 - 14
                        End If
                    Next
                    ' s4 is just past the numerator. The overline runs 11 pixels above the
                    ' baseline and ends at bai when a sign followed the root.
                    If kk = 6 Then
                        s4 = sxx + n + 5
                        If s4 > bai And bai > 0 Then
                            g3.DrawLine(pen1b, s3, yy - 11, bai, yy - 11)  '上部に線
                        Else
                            g3.DrawLine(pen1b, s3, yy - 11, s4, yy - 11)  '上部に線
                        End If
                    End If
                    ' Denominator characters sit 15 pixels apart, starting 5 pixels into the
                    ' fraction, 11 pixels below the baseline (15 when HH is set). ß and á draw a
                    ' radical with an overline 10 or 25 pixels long and set HH, lowering the rest
                    ' of the denominator.
                    For bb = 0 To dd.Length - 1  '分母
                        If dd.Substring(bb, 1) >= "a" And dd.Substring(bb, 1) <= "z" Then '通常
                            g3.DrawString(dd.Substring(bb, 1), fntcc, Brushes.Black, xx + sx + 5 + 15 * bb, yy + 23 - 12 - 5 + 2)
                        ElseIf dd.Substring(bb, 1) = "^" Then  '^2乗
                            g3.DrawString("2", fntt, Brushes.Black, xx + sx + 5 + 15 * bb, yy + 23 - 12 + 2)
                        ElseIf dd.Substring(bb, 1) = "ß" Then  'ルート
                            g3.DrawString("√", fnt, Brushes.Black, xx + sx + 5 + 15 * bb, yy + 23 - 8)
                            HH = True
                            g3.DrawLine(pen1b, xx + sx + 15 + 15 * (bb + 1), yy + 25 - 9, xx + sx + 15 + 15 * (bb + 1) + 10, yy + 25 - 9)
                        ElseIf dd.Substring(bb, 1) = "á" Then  'ルート２乗
                            g3.DrawString("√", fnt, Brushes.Black, xx + sx + 5 + 15 * bb, yy + 23 - 8)
                            HH = True
                            g3.DrawLine(pen1b, xx + sx + 15 + 15 * (bb + 1), yy + 25 - 9, xx + sx + 15 + 15 * (bb + 1) + 25, yy + 25 - 9)
                        Else
                            If HH = False Then
                                g3.DrawString(dd.Substring(bb, 1), fnt, Brushes.Black, xx + sx + 5 + 15 * bb, yy + 23 - 12)
                            Else
                                g3.DrawString(dd.Substring(bb, 1), fnt, Brushes.Black, xx + sx + 5 + 15 * bb, yy + 23 - 8)
                            End If
                        End If
                    Next
                    ' Bar and advance follow the denominator: h = 13 per character + 5, the bar
                    ' runs from 5 to h+13, and sx advances h+12. A 3-character denominator gives h
                    ' = 44, a bar from 5 to 57 and a 56-pixel advance.
                    h = dd.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + sx + 5, yy + 25 - 12, xx + sx + h + 13, yy + 25 - 12)
                    sx = sx + h + 7 + 5
                    x = x + dd.ToString.Length + 1

                Else
                    '-------------6.6---------------------
                    '  |    分子lへq長い場合の補正  l
                    '-----++++++++++------------------

                    n = (c.ToString.Length - dd.ToString.Length) * 7
                    ' Numerator at least as long: it starts at the fraction's left edge, and the
                    ' denominator is shifted right by n, plus n2 (2) when the numerator has a
                    ' radical. For 123 over 4, n = 14.
                    sxx = xx + sx + 5
                    kk = 0
                    s3 = 0
                    s4 = 0
                    n2 = 0
                    bai = 0
                    For bb = 0 To c.Length - 1
                        If c.Substring(bb, 1) = "√" Then  'ルート
                            g3.DrawString("√", fnt, Brushes.Black, sxx, yy - 12)
                            s3 = sxx + 15 + 5
                            sxx = sxx + 15 + 2
                            kk = 6
                            n2 = 2
                        ElseIf c.Substring(bb, 1) = "Æ" Then  '複正負号
                            g3.DrawString("+", fnt, Brushes.Black, sxx, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, sxx, yy - 4)
                            sxx = sxx + 14
                        ElseIf c.Substring(bb, 1) = "^" Then  '^2乗;
                            g3.DrawString("2", fntt, Brushes.Black, sxx + 4, yy - 12)
                            sxx = sxx + 10
                        ElseIf c.Substring(bb, 1) >= "a" And c.Substring(bb, 1) <= "z" Then '通常
                            g3.DrawString(c.Substring(bb, 1), fntcc, Brushes.Black, sxx, yy - 12 - 5 + 2)
                            sxx = sxx + 14
                        Else  '通常
                            g3.DrawString(c.Substring(bb, 1), fnt, Brushes.Black, sxx, yy - 12)
                            sxx = sxx + 14
                        End If

                        If kk = 6 Then '正負号補正
                            If c.Substring(bb, 1) = "+" Or c.Substring(bb, 1) = "-" Then bai = sxx + 5 - 14
                        End If
                    Next
                    If kk = 6 Then
                        s4 = sxx + 5
                        If s4 > bai And bai > 0 Then
                            g3.DrawLine(pen1b, s3, yy - 11, bai, yy - 11)  '上部に線
                        Else
                            g3.DrawLine(pen1b, s3, yy - 11, s4, yy - 11)  '上部に線
                        End If
                    End If
                    For bb = 0 To dd.Length - 1  '分母
                        If dd.Substring(bb, 1) >= "a" And dd.Substring(bb, 1) <= "z" Then '通常
                            g3.DrawString(dd.Substring(bb, 1), fntcc, Brushes.Black, xx + sx + 5 + n + n2 + 15 * bb, yy + 23 - 12 - 5 + 2)
                        ElseIf dd.Substring(bb, 1) = "^" Then  '^2乗
                            g3.DrawString("2", fntt, Brushes.Black, xx + sx + 5 + n + n2 + 15 * bb, yy + 23 - 12 + 2)
                        ElseIf dd.Substring(bb, 1) = "ß" Then  'ルート
                            g3.DrawString("√", fnt, Brushes.Black, xx + sx + 5 + n + n2 + 15 * bb, yy + 23 - 8)
                            HH = True
                            g3.DrawLine(pen1b, xx + sx + 15 + n + n2 + 15 * (bb + 1), yy + 25 - 9, xx + sx + 15 + n + n2 + 15 * (bb + 1) + 10, yy + 25 - 9)
                        ElseIf dd.Substring(bb, 1) = "á" Then  'ルート２乗
                            g3.DrawString("√", fnt, Brushes.Black, xx + sx + 5 + n + n2 + 15 * bb, yy + 23 - 8)
                            HH = True
                            g3.DrawLine(pen1b, xx + sx + 15 + n + n2 + 15 * (bb + 1), yy + 25 - 9, xx + sx + 15 + n + n2 + 15 * (bb + 1) + 25, yy + 25 - 9)

                        Else
                            If HH = False Then
                                g3.DrawString(dd.Substring(bb, 1), fnt, Brushes.Black, xx + sx + 5 + n + n2 + 15 * bb, yy + 23 - 12)
                            Else
                                g3.DrawString(dd.Substring(bb, 1), fnt, Brushes.Black, xx + sx + 5 + n + n2 + 15 * bb, yy + 23 - 8)
                            End If
                        End If
                    Next
                    ' h = 14 per numerator character + 5, and kk widens both the bar and the
                    ' advance by 6 when a radical is present. Four characters with no radical give
                    ' h = 61, a bar from 5 to 68 and a 68-pixel advance (61+7+5-5).
                    h = c.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + sx + 5, yy + 25 - 12, xx + sx + h + 7 + kk, yy + 25 - 12)
                    sx = sx + h + 7 + 5 + kk - 5
                    x = x + c.ToString.Length + 1
                End If


                '=================================================================
            Else
                ' Any other character is drawn in fnt. When its length equals its LenB it advances
                ' 14 pixels and counts 1; otherwise it advances 28 (12 for °) and counts 2.
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + sx, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    sx = sx + 14 'AAA
                    x = x + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        sx = sx + 12
                    Else
                        sx = sx + 28 'AAA
                    End If
                    x = x + 2
                End If
            End If


            ' Wrap when x reaches twice su or sx passes 27 pixels per su; with su = 10, the line
            ' breaks at x = 20 or sx > 270.
            If x >= su * 2 Or sx > 27 * su Then
                ' A following period or comma is drawn at the end of this line rather than
                ' starting the next. The current character is removed here with a space appended
                ' to keep the length, and the loop-end Remove then drops the punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + sx, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                sxx = sx
                x = 0
                yy = yy + yo
                sx = 0
            End If
            st = st.Remove(0, 1)
        Next
        ' Only the scratch bitmap and its Graphics are disposed; g3 is not created here and is
        ' left open.
        g2.Dispose()
        bbb.Dispose()
    End Sub
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer
        'aa,bb最大公約数
        Dim Syou As Integer
        Dim i As Integer
        ' Keeps the largest i that divides both, their greatest common divisor. The range reaches
        ' at least 200 and covers both magnitudes. i = 1 always divides, so Syou is never 0; if
        ' both inputs are 0, every i divides and Syou ends at 200.
        For i = 1 To Math.Max(200, Math.Max(Math.Abs(aa), Math.Abs(bb)))
            If aa Mod i = 0 And bb Mod i = 0 Then Syou = i
        Next
        ' Returns (aa/g)*(bb/g)*g, the least common multiple, and the divisions are exact because
        ' g divides both. For 4 and 6, g = 2, giving 2*3*2 = 12.
        aa = aa / Syou
        bb = bb / Syou
        Smallbai = aa * bb * Syou
    End Function
End Class
