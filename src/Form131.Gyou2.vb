' Draws one marked-up string of text and math onto g, starting at (xx, yy), and moves down 40 px
' to a new line whenever the running width or character count passes the limit set by su. Gyou2
' reads the string from its front one step at a time. Each step draws the token found there,
' advances the x offset p and the count r, and then removes that character, so the loop runs once
' per original character. Delimited tokens ($…$, &…&, @…@, ¢…¢ and #num/den#) are cut out whole
' and replaced by trailing spaces; later steps use up that padding as blanks. A scratch bitmap
' draws the stretched brackets, and the tate flag carries a vertical shift for denominators from
' one token to the next.
Partial Public Class Form131
    Inherits Form

    ''' <summary>
    ''' xx and yy are the pixel origin, st is the marked-up text and su is the line length: a line
    ''' breaks once r reaches 2 * su or p exceeds 27 * su pixels.
    ''' </summary>
    Sub Gyou2(xx As Integer, yy As Integer, st As String, su As Integer)

        ' p is the x offset in pixels from xx on the current line and r is the count tested
        ' against su; k holds a delimiter index, and m, n, l, o, w, ft, kara1, kara2 and kara1mozi
        ' hold fraction and radical layout positions.
        Dim i, j, k, l, m, n, p, q, r, t, u, w, kara1, kara1mozi, kara2, o As Integer
        Dim moji, moji2, sp, sp2 As String
        Dim tate As Boolean
        ' Scratch canvas used only for bracket glyphs; it and c are disposed on both return paths.
        Dim b As New Bitmap(50, 100)
        Dim c As Graphics = Graphics.FromImage(b)

        ' An empty string draws nothing, but the scratch bitmap is still released before leaving.
        If st = "" Then c.Dispose() : b.Dispose() : Exit Sub
        ' tate starts off for each call; Þ and Ý switch it, and a root marker in a denominator
        ' turns it on, which lowers later plain denominator characters by 4 px.
        tate = False
        q = 40   '行の間隔
        ' The first baseline sits 12 px below the given yy, and each wrap adds q.
        yy = 12 + yy

        'カウント
        p = 0
        r = 0
        Dim ft, fsta As Integer
        Dim sta = st.Length
        ' sta is fixed at the starting length, so the loop runs that many times even though st is
        ' cut and padded inside; each pass handles the first character of st, and the Remove after
        ' the branches drops it.
        For i = 1 To sta

            If Strings.Left(st, 1) = "Þ" Then
                tate = True

            ElseIf Strings.Left(st, 1) = "Ý" Then
                tate = False

            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + p, yy - 6 + 2)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    p = p + 22
                Else
                    p = p + 15
                End If
                r = r + 1

            ElseIf Strings.Left(st, 1) = "$" Then
                ' $…$ run: the text between the markers becomes moji, and st is padded with
                ' moji.Length + 2 spaces so the later one-character removals still find
                ' characters. The closing $ stays at the front for the Remove below, so "$ab$c"
                ' leaves "$c" plus 7 spaces. The run is drawn in fnti at 32 px per character.
                st = st.Remove(0, 1) & "   "
                k = st.IndexOf("$")
                moji = Strings.Left(st, k)
                sp = ""
                For j = 1 To moji.Length + 2
                    sp = sp & " "
                Next
                st = st.Remove(0, k) & sp
                g.DrawString(moji, fnti, Brushes.Black, xx + p + 3, yy)
                p = p + moji.Length * 32
                r = r + moji.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then '2乗
                ' Ò and Ó are raised exponents, drawn in fntt 12 px above the baseline.
                g.DrawString("2", fntt, Brushes.Black, xx + p + 3, yy - 12)
                p = p + 12
                r = r + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then '3乗
                g.DrawString("3", fntt, Brushes.Black, xx + p + 3, yy - 12)
                p = p + 12
                r = r + 1

            ElseIf Strings.Left(st, 1) = "~" Then '2乗（後で書いてあ：通常）
                ' ~ and ¡ draw their digit on the baseline rather than raised.
                g.DrawString("3", fntt, Brushes.Black, xx + p + 3, yy)
                p = p + 12
                r = r + 1

            ElseIf Strings.Left(st, 1) = "¡" Then '3乗（後で書いてあ：通常）
                g.DrawString("4", fntt, Brushes.Black, xx + p + 3, yy)
                p = p + 12
                r = r + 1

            ElseIf Strings.Left(st, 1) = "Í" Then '(
                ' Brackets: clear the top 35 rows of the scratch bitmap, draw the glyph into it,
                ' then draw the 50×100 bitmap into a 50×200 box so the glyph comes out twice as
                ' tall, starting 12 px above the baseline.
                c.FillRectangle(Brushes.White, 0, 0, 50, 35)
                c.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(b, xx + p + 5, yy - 12, 50, 200)
                p = p + 11
                r = r + 1

            ElseIf Strings.Left(st, 1) = "Ì" Then ')
                c.FillRectangle(Brushes.White, 0, 0, 50, 35)
                c.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(b, xx + p + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 px (14 - 5 + 3), one more than opening ones.
                p = p + 14 - 5 + 3
                r = r + 1

            ElseIf Strings.Left(st, 1) = "Ú" Then '{
                c.FillRectangle(Brushes.White, 0, 0, 50, 35)
                c.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(b, xx + p + 5, yy - 12, 50, 200)
                p = p + 11
                r = r + 1

            ElseIf Strings.Left(st, 1) = "Ù" Then '}
                c.FillRectangle(Brushes.White, 0, 0, 50, 35)
                c.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(b, xx + p + 3, yy - 12, 50, 200)
                p = p + 14 - 5 + 3
                r = r + 1

            ElseIf Strings.Left(st, 1) = "&" Then
                ' &…& is a square root: the body is cut and padded as for $, √ is drawn, and u
                ' marks where the body starts so the overbar drawn after the loop spans exactly
                ' the body.
                st = st.Remove(0, 1) & "   "
                k = st.IndexOf("&")
                moji = Strings.Left(st, k)
                sp = ""
                For j = 1 To moji.Length + 2
                    sp = sp & " "
                Next
                st = st.Remove(0, k) & sp
                g.DrawString("√", fnt, Brushes.Black, xx + p + 3, yy)
                p = p + 22
                u = p
                ' Body characters are taken from the front of moji: letters as in the main text, ^
                ' as a 2, characters from ( up to 9 in code order at 14 px, anything else at 28
                ' px.
                For j = 1 To moji.Length
                    If Strings.Left(moji, 1) >= "a" And Strings.Left(moji, i) < "{" Then
                        g.DrawString(Strings.Left(moji, 1), fntcc, Brushes.Black, xx + p, yy - 6 + 2)


                        If Strings.Left(moji, 1) = "m" Or Strings.Left(moji, 1) = "w" Then
                            p = p + 22
                        Else
                            p = p + 15
                        End If

                        r = r + 1
                    ElseIf Strings.Left(moji, 1) = "^" Then '2,3乗（通常）
                        g.DrawString("2", fntt, Brushes.Black, xx + p + 3, yy)
                        p = p + 12
                        r = r + 1
                    Else

                        g.DrawString(Strings.Left(moji, 1), fnt, Brushes.Black, xx + p, yy)

                        If Strings.Left(moji, 1) >= "(" And Strings.Left(moji, i) < ":" Then
                            p = p + 14
                            r = r + 1

                        Else
                            p = p + 28
                            r = r + 1
                        End If
                    End If

                    moji = moji.Remove(0, 1)
                Next j
                ' The overbar sits at yy + 1 from u to the final p; for a body "x^" it starts
                ' after the 22 px of √ and runs 27 px (15 + 12).
                g.DrawLine(pen1b, xx + u, yy + 1, xx + p, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                ' @…@ is a plain run in fnt at 16 px per character.
                st = st.Remove(0, 1) & "   "
                k = st.IndexOf("@")
                moji = Strings.Left(st, k)
                sp = ""
                For j = 1 To moji.Length + 2
                    sp = sp & " "
                Next
                st = st.Remove(0, k) & sp
                g.DrawString(moji, fnt, Brushes.Black, xx + p + 3, yy)
                p = p + moji.Length * 16
                r = r + moji.Length

            ElseIf Strings.Left(st, 1) = "¢" Then 'f(x) のf
                ' ¢…¢ run: an arc is drawn over it starting 8 px in, 24 px wide for a
                ' two-character run and 36 px otherwise.
                st = st.Remove(0, 1) & "   "
                k = st.IndexOf("¢")
                moji = Strings.Left(st, k)
                sp = ""
                For j = 1 To moji.Length + 2
                    sp = sp & " "
                Next
                st = st.Remove(0, k) & sp
                g.DrawString(moji, fnt, Brushes.Black, xx + p + 3, yy)
                If moji.Length = 2 Then
                    g.DrawArc(pen1b, xx + p + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + p + 8, yy - 2, 36, 10, 185, 170)
                End If

                p = p + moji.Length * 16
                r = r + moji.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then '記号「±」（通常）
                ' Æ stacks + over -, 10 px apart, and advances 17 px.
                g.DrawString("+", fnt, Brushes.Black, xx + p + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + p + 3, yy + 8)
                p = p + 17
                r = r + 1

            ElseIf Strings.Left(st, 1) = "^" Then  '2乗
                g.DrawString("2", fntt, Brushes.Black, xx + p + 3, yy)
                p = p + 12
                r = r + 1

            ElseIf Strings.Left(st, 1) = "Ò" Then '2乗
                g.DrawString("2", fntt, Brushes.Black, xx + p + 3, yy - 12)
                p = p + 12
                r = r + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then '3乗
                g.DrawString("3", fntt, Brushes.Black, xx + p + 3, yy - 12)
                p = p + 12
                r = r + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                ' #num/den#: the numerator runs up to /, and the denominator runs up to the
                ' closing #, which stays at the front for the Remove below. Both cuts pad st with
                ' spaces. "#1/23#x" gives moji "1" and moji2 "23".
                st = st.Remove(0, 1) & "  "
                k = st.IndexOf("/")
                moji = Strings.Left(st, k)
                st = st.Remove(0, k + 1) & "                   　  "
                k = st.IndexOf("#")
                moji2 = Strings.Left(st, k)
                st = st.Remove(0, k) & "                    　 "
                p = p + 2

                ' A numerator of 0 is drawn as a lone 0 with no bar, and a denominator of 1 draws
                ' the numerator inline; only the other cases build a stacked fraction.
                If moji = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + p, yy)
                    p = p + 15
                    r = r + 1
                Else
                    If moji2 = "1" Then
                        g.DrawString(moji, fnt, Brushes.Black, xx + p, yy)
                        p = p + moji.Length * 15
                        r = r + moji.ToString.Length
                    Else
                        ' Denominator longer: the numerator shifts right by m = 7 px per extra
                        ' denominator character, so moji "1" with moji2 "23" gives m = 7.
                        If moji.ToString.Length < moji2.ToString.Length Then
                            m = (moji2.ToString.Length - moji.ToString.Length) * 7
                            n = xx + p + 5
                            l = 0
                            kara1 = 0
                            kara2 = 0
                            kara1mozi = 0
                            o = 0
                            For t = 0 To moji.Length - 1
                                ' √ in the numerator: ft records where the radical bar begins, and
                                ' l = 6 enables the sign check after each later character.
                                If moji.Substring(t, 1) = "√" Then

                                    g.DrawString("√", fnt, Brushes.Black, n + m, yy - 12)
                                    kara1 = n + 15 + 5
                                    n = n + 15 + 2
                                    l = 6
                                    kara1mozi = 2

                                    ft = n
                                    ' fsta counts the characters from √ to the end of the
                                    ' numerator. The radical bar below is 15 px per such
                                    ' character, less 7, unless a sign after the root (o) ends it.
                                    fsta = moji.Length - moji.IndexOf("√")
                                ElseIf moji.Substring(t, 1) = "Æ" Then '記号「±」（通常）
                                    g.DrawString("+", fnt, Brushes.Black, n + m, yy - 14)
                                    g.DrawString("-", fnt, Brushes.Black, n + m, yy - 4)
                                    n = n + 14
                                ElseIf moji.Substring(t, 1) = "^" Then '２乗
                                    g.DrawString("2", fntt, Brushes.Black, n + m + 4, yy - 12)
                                    n = n + 10
                                ElseIf moji.Substring(t, 1) >= "a" And moji.Substring(t, 1) <= "z" Then
                                    g.DrawString(moji.Substring(t, 1), fntcc, Brushes.Black, n + m, yy - 12 - 5 + 2)
                                    n = n + 14
                                Else
                                    g.DrawString(moji.Substring(t, 1), fnt, Brushes.Black, n + m, yy - 12)
                                    n = n + 14
                                End If
                                ' After a root, a + or - sets o to that sign's x plus 5 (n has
                                ' already moved on 14), and each later sign moves o again, so the
                                ' last one wins.
                                If l = 6 Then
                                    If moji.Substring(t, 1) = "+" Or moji.Substring(t, 1) = "-" Then o = n + 5 - 14
                                End If
                            Next t

                            If moji.IndexOf("√") >= 0 Then
                                ' The radical bar ends at o when a sign followed the root; both of
                                ' its ends move with the numerator by m.
                                g.DrawLine(pen1b, ft + m, yy - 11, If(o > 0, o + m, ft + m + 15 * fsta - 7), yy - 11)
                            End If

                            ' Denominator: one 15 px slot per character, top at yy + 11 (23 + yy -
                            ' 12), starting at xx + p + 5.
                            For t = 0 To moji2.Length - 1
                                If moji2.Substring(t, 1) >= "a" And moji2.Substring(t, 1) <= "z" Then
                                    g.DrawString(moji2.Substring(t, 1), fntcc, Brushes.Black, xx + p + 5 + 15 * t, 23 + yy - 12 - 5 + 2)
                                ElseIf moji2.Substring(t, 1) = "^" Then '２乗
                                    g.DrawString("2", fntt, Brushes.Black, xx + p + 5 + 15 * t, 23 + yy - 12 + 2)
                                ElseIf moji2.Substring(t, 1) = "ß" Then
                                    g.DrawString("√", fnt, Brushes.Black, xx + p + 5 + 15 * t, 23 + yy - 8)
                                    tate = True
                                    g.DrawLine(pen1b, xx + p + 15 + 15 * (t + 1), 25 + yy - 9, xx + p + 15 + 15 * (t + 1) + 10, 25 + yy - 9)
                                ElseIf moji2.Substring(t, 1) = "á" Then
                                    g.DrawString("√", fnt, Brushes.Black, xx + p + 5 + 15 * t, 23 + yy - 8)
                                    tate = True
                                    g.DrawLine(pen1b, xx + p + 15 + 15 * (t + 1), 25 + yy - 9, xx + p + 15 + 15 * (t + 1) + 25, 25 + yy - 9)
                                Else
                                    If tate = False Then    '分母が2行の時　＃×{a+b/b-c} {｜」　＃{a+b\b-c　＃｛a＋ｂ／ｂ－ｃ｝係数が２桁なら＃
                                        g.DrawString(moji2.Substring(t, 1), fnt, Brushes.Black, xx + p + 5 + 15 * t, 23 + yy - 12)
                                    Else
                                        g.DrawString(moji2.Substring(t, 1), fnt, Brushes.Black, xx + p + 5 + 15 * t, 23 + yy - 8)
                                    End If
                                End If
                            Next t
                            ' Bar width follows the denominator (13 px per character + 5) and is
                            ' drawn at yy + 13; for moji2 "23", w is 31, the bar runs from xx + p
                            ' + 5 to xx + p + 44, and p advances 43.
                            w = moji2.ToString.Length * 13 + 5
                            g.DrawLine(pen1b, xx + p + 5, 25 + yy - 12, xx + p + w + 13, 25 + yy - 12)
                            p = p + w + 7 + 5
                            r = r + moji2.ToString.Length + 1
                        Else
                            ' Numerator at least as long: the numerator starts at the left, and
                            ' the denominator shifts right by m plus kara1mozi to centre it.
                            m = (moji.ToString.Length - moji2.ToString.Length) * 7
                            n = xx + p + 5
                            l = 0
                            kara1 = 0
                            kara2 = 0
                            kara1mozi = 0
                            o = 0
                            For t = 0 To moji.Length - 1
                                ' kara1 is where the radical bar begins, 20 px right of the √; l =
                                ' 6 enables the sign check and also adds 6 px to the fraction bar
                                ' and to the advance, and kara1mozi = 2 nudges the denominator 2
                                ' px right.
                                If moji.Substring(t, 1) = "√" Then
                                    g.DrawString("√", fnt, Brushes.Black, n, yy - 12)
                                    kara1 = n + 15 + 5
                                    n = n + 15 + 2
                                    l = 6
                                    kara1mozi = 2
                                ElseIf moji.Substring(t, 1) = "Æ" Then '記号「±」（通常）
                                    g.DrawString("+", fnt, Brushes.Black, n, yy - 14)
                                    g.DrawString("-", fnt, Brushes.Black, n, yy - 4)
                                    n = n + 14
                                ElseIf moji.Substring(t, 1) = "^" Then '２乗
                                    g.DrawString("2", fntt, Brushes.Black, n + 4, yy - 12)
                                    n = n + 10
                                ElseIf moji.Substring(t, 1) >= "a" And moji.Substring(t, 1) <= "z" Then
                                    g.DrawString(moji.Substring(t, 1), fntcc, Brushes.Black, n, yy - 12 - 5)
                                    n = n + 14
                                Else
                                    g.DrawString(moji.Substring(t, 1), fnt, Brushes.Black, n, yy - 12)
                                    n = n + 14
                                End If
                                If l = 6 Then
                                    If moji.Substring(t, 1) = "+" Or moji.Substring(t, 1) = "-" Then o = n + 5 - 14
                                End If
                            Next t

                            ' Radical bar: it runs from kara1 to o when a sign was found and lies
                            ' before kara2 (numerator end + 5), and otherwise to kara2.
                            If l = 6 Then
                                kara2 = n + 5
                                If kara2 > o And o > 0 Then
                                    g.DrawLine(pen1b, kara1, yy - 11, o, yy - 11)  '　+-を使って分母の長さを定義
                                Else
                                    g.DrawLine(pen1b, kara1, yy - 11, kara2, yy - 11)
                                End If
                            End If

                            For t = 0 To moji2.Length - 1
                                If moji2.Substring(t, 1) >= "a" And moji2.Substring(t, 1) <= "z" Then
                                    g.DrawString(moji2.Substring(t, 1), fntcc, Brushes.Black, xx + p + 5 + m + kara1mozi + 15 * t, 23 + yy - 12 - 5 + 2)
                                ElseIf moji2.Substring(t, 1) = "^" Then '２乗
                                    g.DrawString("2", fntt, Brushes.Black, xx + p + 5 + m + kara1mozi + 15 * t, 23 + yy - 12 + 2)
                                ElseIf moji2.Substring(t, 1) = "ß" Then
                                    g.DrawString("√", fnt, Brushes.Black, xx + p + 5 + m + kara1mozi + 15 * t, 23 + yy - 8)
                                    tate = True
                                    g.DrawLine(pen1b, xx + p + 15 + m + kara1mozi + 15 * (t + 1), 25 + yy - 9, xx + p + 15 + m + kara1mozi + 15 * (t + 1) + 10, 25 + yy - 9)
                                ElseIf moji2.Substring(t, 1) = "á" Then
                                    g.DrawString("√", fnt, Brushes.Black, xx + p + 5 + m + kara1mozi + 15 * t, 23 + yy - 8)
                                    tate = True
                                    g.DrawLine(pen1b, xx + p + 15 + m + kara1mozi + 15 * (t + 1), 25 + yy - 9, xx + p + 15 + m + kara1mozi + 15 * (t + 1) + 25, 25 + yy - 9)
                                Else
                                    If tate = False Then    '分母が2行の時　＃×{a+b/b-c} {｜」　＃{a+b\b-c　＃｛a＋ｂ／ｂ－ｃ｝係数が２桁なら＃
                                        g.DrawString(moji2.Substring(t, 1), fnt, Brushes.Black, xx + p + 5 + m + kara1mozi + 15 * t, 23 + yy - 12)
                                    Else
                                        g.DrawString(moji2.Substring(t, 1), fnt, Brushes.Black, xx + p + 5 + m + kara1mozi + 15 * t, 23 + yy - 8)
                                    End If
                                End If
                            Next t
                            ' w is 14 px per numerator character + 5; moji "12" over "3" with no
                            ' root gives m = 7, a bar from xx + p + 5 to xx + p + 40, and an
                            ' advance of 40 (33 + 7 + 5 + 0 - 5).
                            w = moji.ToString.Length * 14 + 5
                            g.DrawLine(pen1b, xx + p + 5, 25 + yy - 12, xx + p + w + 7 + l, 25 + yy - 12)
                            p = p + w + 7 + 5 + l - 5
                            r = r + moji.ToString.Length + 1
                        End If
                    End If
                End If
            Else
                ' Any other character is drawn in fnt. Where Length equals LenB it advances 14 px
                ' and counts 1; otherwise it counts 2 and advances 28 px, except ° at 12 px.
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + p, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    p = p + 14
                    r = r + 1
                Else

                    If Strings.Left(st, 1) = "°" Then
                        p = p + 12
                    Else
                        p = p + 28
                    End If

                    r = r + 2
                End If
            End If

            ' Wrap test: with su = 10 the line breaks once r reaches 20 or p passes 270 px.
            If r >= su * 2 Or p > 27 * su Then
                ' If the next character is 。，,｡ it is drawn at the end of this line and removed
                ' with the current one, with a space appended to keep the length, so the next line
                ' does not start with that mark.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + p, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                u = p
                r = 0
                ' Move down by q (40 px) and restart at the left margin with a zero count.
                yy = yy + q
                p = 0
            End If

            ' Drop the character just handled; for delimited tokens this is the closing marker
            ' left at the front.
            st = st.Remove(0, 1)

        Next i

        ' Release the scratch bitmap and its Graphics once the whole string is drawn.
        c.Dispose()
        b.Dispose()

    End Sub
End Class
