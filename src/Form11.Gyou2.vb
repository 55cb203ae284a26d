Partial Public Class Form11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gyou2 compares this byte count with the character count, so a one-character string of 1 byte
    ''' is treated as half-width and one of 2 bytes as full-width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    '入力ページ　二行
    Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' Gyou2 draws st from pixel (xx, yy). su is the line width in full-width characters, so a
        ' line holds su*2 half-width units or about 27*su pixels. WW is the x advance within the
        ' current line and linelen the width used so far in half-width units.
        Dim kankaku As Integer, WW As Integer, wSpace As Integer
        Dim j As Integer, linelen As Integer, yp As String, xp As String
        Dim ans1 As String
        Dim l As Integer
        Dim k As Integer, pp As Integer, e As Integer, ww11 As Integer, hh11 As Integer
        Dim ww2 As Integer, hh2 As Integer, hh As Integer, zk1 As Integer
        Dim sep As Boolean
        Dim xx1 As String
        Dim zk11 As Integer, ww3 As Integer
        Dim hh12 As Integer, bb11 As Integer
        ' Empty input draws nothing and returns before the scratch bitmap is created.
        If st = "" Then Exit Sub
        ' Scratch bitmap for the bracket markers: each bracket is drawn here on a white background
        ' and then stretched onto g. It is released once the loop ends.
        Dim img1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        '1行目
        sep = False
        kankaku = 40   '行間隔
        ' Moves the baseline down 12 pixels, so fraction numerators drawn at yy - 12 start at the
        ' caller's y.
        yy = 12 + yy
        WW = 0
        linelen = 0
        '次の行にいけるかどうかの確認
        '改行処理の検査（かなり考えた）
        '[。あまり心配の必要なし]　発生するのは、「指定字数より１行に表示される文字数が多い場合」に限定される。
        For j = 1 To st.Length
            ' The loop bound is fixed at the starting length, and each pass removes exactly one
            ' character at the bottom. Every branch that consumes a whole delimited group
            ' therefore appends spaces, and that padding is later drawn as invisible trailing
            ' spaces. The current character is always Strings.Left(st, 1).
            If Strings.Left(st, 1) = "Þ" Then
                ' sep is read only by fraction denominators, where True draws ordinary characters
                ' 4 pixels lower. It stays set across characters and fractions until a Ý clears
                ' it.
                sep = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                sep = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, j) < "{" Then
                'ミスを見つけた。　い　の後に。（ピリオド）がおかしくなった。
                'Ｈ25.9.20
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + WW, yy - 6 + 2)
                ' Lowercase letters use fntcc, drawn 4 pixels above the baseline. m and w take 22
                ' pixels and the rest take 15, each counting as one unit.
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    WW = WW + 22
                Else
                    WW = WW + 15
                End If
                linelen = linelen + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                'フリガナの処理をする。
                st = st.Remove(0, 1) + "   "
                ' $text$ draws the enclosed text with fnti at 32 pixels per character. After the
                ' opening $ is dropped, e is the closing $ position. The text before it is
                ' replaced by Length + 2 spaces, which leaves the closing $ first so that the
                ' removal at the bottom of the loop takes it. A closing $ must exist, since
                ' IndexOf gives -1 and Strings.Left rejects a negative length.
                e = st.IndexOf("$")
                xx1 = Strings.Left(st, e)
                ans1 = ""
                For l = 1 To xx1.Length + 2
                    ans1 = ans1 + " "
                Next l
                st = st.Remove(0, e) + ans1
                g.DrawString(xx1, fnti, Brushes.Black, xx + WW + 3, yy)
                WW = WW + xx1.Length * 32
                linelen = linelen + xx1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 raised 12 pixels, each taking 12 pixels and one
                ' unit.
                g.DrawString("2", fntt, Brushes.Black, xx + WW + 3, yy - 12)
                WW = WW + 12   'フリガナ4
                linelen = linelen + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + WW + 3, yy - 12)
                WW = WW + 12   'フリガナ4
                linelen = linelen + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ' ~ and ¡ draw a small 3 or 4 on the baseline rather than raised.
                g.DrawString("3", fntt, Brushes.Black, xx + WW + 3, yy)
                WW = WW + 12   'フリガナ4
                linelen = linelen + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, Brushes.Black, xx + WW + 3, yy)
                WW = WW + 12   'フリガナ5
                linelen = linelen + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                'Ｈ23．６．２０　新規追加
                '半角('の処理         =処理は( )は図形の操作

                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ' The glyph is drawn into the cleared 50x100 bitmap with a small negative x
                ' offset. The image is then drawn into a 50x200 rectangle, so the bracket appears
                ' twice as tall, starting 12 pixels above the baseline. Opening brackets advance
                ' 11 pixels.
                g1.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(img1, xx + WW + 5, yy - 12, 50, 200)

                WW = WW + 11
                linelen = linelen + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                'Ｈ23．６．２０　新規追加
                '半角)の処理         =処理は( )は図形の操作
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(img1, xx + WW + 3, yy - 12, 50, 200)
                ' 14 - 5 + 3 gives a 12-pixel advance for the closing bracket.
                WW = WW + 14 - 5 + 3
                linelen = linelen + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                'Ｈ23．６．２０　新規追加
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(img1, xx + WW + 5, yy - 12, 50, 200)
                'Ｈ23．６．２０　新規追加
                WW = WW + 11
                linelen = linelen + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                'Ｈ23．６．２０　新規追加
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(img1, xx + WW + 3, yy - 12, 50, 200)
                'Ｈ23．６．２０　新規追加
                WW = WW + 14 - 5 + 3
                linelen = linelen + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                '&～&を√記号の処理
                'Ｈ23．５．２３　誤った処理
                st = st.Remove(0, 1) + "   "
                ' &text& draws a square root. The group is cut out and padded like $text$, a √ is
                ' drawn and WW advances 22. hh11 keeps the x where the radicand starts, so the
                ' overbar can be drawn from there once the radicand's width is known.
                e = st.IndexOf("&")
                xx1 = Strings.Left(st, e)
                ans1 = ""
                For l = 1 To xx1.Length + 2
                    ans1 = ans1 + " "
                Next l
                st = st.Remove(0, e) + ans1
                'ミスを見つけた。省くyy - 12  → yy -
                g.DrawString("√", fnt, Brushes.Black, xx + WW + 3, yy)
                WW = WW + 22  'フリガナ4
                hh11 = WW
                ' Radicand characters are drawn one at a time with the same width rules as the
                ' main text. ^ is a small 2 taking 12 pixels.
                For zk11 = 1 To xx1.Length
                    If Strings.Left(xx1, 1) >= "a" And Strings.Left(xx1, j) < "{" Then
                        'かなりの修正を行った。空白が「とるあんどびゅうとる」が空白になったので
                        'ミスを見つけた。　い　の後に。（ピリオド）がおかしくなった。
                        'Ｈ25.9.20
                        g.DrawString(Strings.Left(xx1, 1), fntcc, Brushes.Black, xx + WW, yy - 6 + 2)
                        If Strings.Left(xx1, 1) = "m" Or Strings.Left(xx1, 1) = "w" Then
                            WW = WW + 22
                        Else
                            WW = WW + 15
                        End If
                        linelen = linelen + 1
                    ElseIf Strings.Left(xx1, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + WW + 3, yy)
                        WW = WW + 12   'フリガナ4
                        linelen = linelen + 1
                    Else
                        'ミスを見つけた。省くyy - 12  → yy -
                        g.DrawString(Strings.Left(xx1, 1), fnt, Brushes.Black, xx + WW, yy)
                        ' Characters passing this "(" to ":" range test take 14 pixels, and all
                        ' others take 28.
                        If Strings.Left(xx1, 1) >= "(" And Strings.Left(xx1, j) < ":" Then
                            WW = WW + 14   'フリガナ3
                            linelen = linelen + 1
                        Else
                            WW = WW + 28   'フリガナ3
                            linelen = linelen + 1
                        End If
                    End If
                    ' Dropping the first character lets each pass read the next one through
                    ' Strings.Left(xx1, 1). After the loop, the overbar runs from hh11 to the
                    ' final WW, 1 pixel below the baseline.
                    xx1 = xx1.Remove(0, 1)
                Next
                'ミスを見つけた。　 yy  → yy -12　Ｈ25.12.6
                g.DrawLine(pen1b, xx + hh11, yy + 1, xx + WW, yy + 1)
                'Ｈ23．５．２３　誤った処理ここまで
            ElseIf Strings.Left(st, 1) = "@" Then
                'ただの亜記　@〜@を直角の処理（これは困らない）
                st = st.Remove(0, 1) + "   "
                ' @text@ is cut out and padded in the same way, then drawn as one string advancing
                ' 16 pixels per character.
                e = st.IndexOf("@")
                xx1 = Strings.Left(st, e)
                ans1 = ""
                For l = 1 To xx1.Length + 2
                    ans1 = ans1 + " "
                Next l
                st = st.Remove(0, e) + ans1
                g.DrawString(xx1, fnt, Brushes.Black, xx + WW + 3, yy)
                WW = WW + xx1.Length * 16
                linelen = linelen + xx1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                '¢¢の三角記号の処理（これは良く確認すべき）
                st = st.Remove(0, 1) + "   "
                ' ¢text¢ is cut out the same way. After the text is drawn, an arc sweeps 170
                ' degrees from 185, passing the top of a 10-pixel-high ellipse, so it bows over
                ' the text. Two-character text gets a 24-pixel-wide ellipse, and any other length
                ' gets 36.
                e = st.IndexOf("¢")
                xx1 = Strings.Left(st, e)
                ans1 = ""
                For l = 1 To xx1.Length + 2
                    ans1 = ans1 + " "
                Next l
                st = st.Remove(0, e) + ans1
                g.DrawString(xx1, fnt, Brushes.Black, xx + WW + 3, yy)
                'ミスを見つけた。　 yy  → yy -12　Ｈ25.12.6
                If xx1.Length = 2 Then
                    g.DrawArc(pen1b, xx + WW + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + WW + 8, yy - 2, 36, 10, 185, 170)
                End If
                WW = WW + xx1.Length * 16
                linelen = linelen + xx1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                'Ｈ23．５．１１
                g.DrawString("+", fnt, Brushes.Black, xx + WW + 3, yy - 2)  'フリガナ4
                ' The + and - are drawn 10 pixels apart vertically to form a plus-minus sign 17
                ' pixels wide.
                g.DrawString("-", fnt, Brushes.Black, xx + WW + 3, yy + 8)  'フリガナ4
                WW = WW + 17
                linelen = linelen + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ' ^ is a small 2 on the baseline.
                g.DrawString("2", fntt, Brushes.Black, xx + WW + 3, yy)
                WW = WW + 12   'フリガナ4
                linelen = linelen + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then                       'Ò-Ýフリガナ上付き文字
                g.DrawString("2", fntt, Brushes.Black, xx + WW + 3, yy - 12)
                WW = WW + 12   'フリガナ4
                linelen = linelen + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + WW + 3, yy - 12)
                WW = WW + 12   'フリガナ4
                linelen = linelen + 1
                'Ｈ24.10.13　以下新規に追加
                'Ｈ23．５．２３　誤った処理復活
            ElseIf Strings.Left(st, 1) = "#" Then
                ' #numerator/denominator# draws a stacked fraction. yp is the text up to the /,
                ' and xp is the text up to the closing #. The consumed text is replaced by ample
                ' spaces, and the closing # is left first to be removed at the bottom of the loop.
                ' Both / and # must be present.
                st = st.Remove(0, 1) + "  "
                e = st.IndexOf("/")
                yp = Strings.Left(st, e)
                st = st.Remove(0, e + 1) + "                   　  "
                e = st.IndexOf("#")    '仮に付け足し
                xp = Strings.Left(st, e)
                st = st.Remove(0, e) + "                    　 "
                WW = WW + 2
                ' A zero numerator is drawn as a lone 0, and a denominator of 1 as the numerator
                ' inline. Neither case draws a bar.
                If yp = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + WW, yy)
                    WW = WW + 15
                    linelen = linelen + 1
                ElseIf xp = "1" Then   '分母が1のとき
                    g.DrawString(yp, fnt, Brushes.Black, xx + WW, yy)
                    WW = WW + yp.Length * 15
                    linelen = linelen + yp.ToString.Length
                Else
                    ' Numerator shorter than the denominator: the numerator is shifted right by
                    ' ww2, 7 pixels per character of difference, e.g. "1" over "12" gives ww2 = 7.
                    ' The numerator sits at yy - 12, the denominator at yy + 11 and the bar at yy
                    ' + 13.
                    If yp.ToString.Length < xp.ToString.Length Then    '分子より分母の文字数が多いときの処理
                        ww2 = (xp.ToString.Length - yp.ToString.Length) * 7
                        WW11 = xx + WW + 5         '√記号より前ではない
                        hh = 0
                        zk1 = 0
                        hh12 = 0
                        hh2 = 0
                        bb11 = 0

                        ' WW11 advances 17 for √, 14 for plus-minus and ordinary characters, and
                        ' 10 for the small 2. At a √, ww3 keeps the x after it and zk11 counts the
                        ' characters from the √ to the end, which sizes the overbar.
                        For pp = 0 To yp.Length - 1
                            If yp.Substring(pp, 1) = "√" Then
                                g.DrawString("√", fnt, Brushes.Black, WW11 + ww2, yy - 12)
                                zk1 = WW11 + 15 + 5
                                WW11 = WW11 + 15 + 2
                                hh = 6
                                hh2 = 2
                                ww3 = WW11
                                zk11 = yp.Length - yp.IndexOf("√")
                            ElseIf yp.Substring(pp, 1) = "Æ" Then
                                'Ｈ23．５．１１
                                g.DrawString("+", fnt, Brushes.Black, WW11 + ww2, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, WW11 + ww2, yy - 4)
                                WW11 = WW11 + 14
                            ElseIf yp.Substring(pp, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, WW11 + ww2 + 4, yy - 12)
                                WW11 = WW11 + 10
                            ElseIf (yp.Substring(pp, 1) >= "a") And (yp.Substring(pp, 1) <= "z") Then
                                'かなりの修正を行った。空白が「とるあんどびゅうとる」が空白になったので
                                'ミスを見つけた。　い　の後に。（ピリオド）がおかしくなった。
                                'Ｈ25.9.20
                                g.DrawString(yp.Substring(pp, 1), fntcc, Brushes.Black, WW11 + ww2, yy - 12 - 5 + 2)
                                WW11 = WW11 + 14
                            Else
                                'ミスを見つけた。 　 → yy -
                                g.DrawString(yp.Substring(pp, 1), fnt, Brushes.Black, WW11 + ww2, yy - 12)
                                WW11 = WW11 + 14
                            End If
                            If hh = 6 Then
                                If yp.Substring(pp, 1) = "+" Or yp.Substring(pp, 1) = "-" Then
                                    bb11 = WW11 + 5 - 14
                                End If
                            End If
                        Next
                        If yp.IndexOf("√") >= 0 Then
                            ' The overbar is 15 pixels per character in zk11, less 7. For "√3",
                            ' zk11 is 2, giving 23 pixels starting at ww3 + ww2.
                            g.DrawLine(pen1b, ww3 + ww2, yy - 11, ww3 + ww2 + 15 * zk11 - 7, yy - 11)
                        End If
                        Dim sabun4 As Integer
                        ' Denominator characters sit on a fixed 15-pixel pitch from xx + WW + 5. ß
                        ' and á draw a √, set sep, and draw an overbar of 10 or 25 pixels starting
                        ' 25 pixels right of that √.
                        For k = 0 To xp.Length - 1        'xpの文字数分繰り返す
                            If xp.Substring(k, 1) >= "a" And xp.Substring(k, 1) <= "z" Then
                                g.DrawString(xp.Substring(k, 1), fntcc, Brushes.Black, xx + WW + 5 + 15 * k, 23 + yy - 12 - 5 + 2)
                            ElseIf xp.Substring(k, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, xx + WW + 5 + 15 * k, 23 + yy - 12 + 2)   'Ｈ24.2.3訂正
                            ElseIf xp.Substring(k, 1) = "ß" Then
                                g.DrawString("√", fnt, Brushes.Black, xx + WW + 5 + 15 * k, 23 + yy - 8)  'フリガナ4
                                sep = True
                                'ミスを見つけた。　 　 → yy -
                                g.DrawLine(pen1b, xx + WW + 15 + 15 * (k + 1), 25 + yy - 9, xx + WW + 15 + 15 * (k + 1) + 10, 25 + yy - 9)
                            ElseIf xp.Substring(k, 1) = "á" Then
                                g.DrawString("√", fnt, Brushes.Black, xx + WW + 5 + 15 * k, 23 + yy - 8)  'フリガナ4
                                sep = True
                                'ミスを見つけた。　　　 →25 +
                                g.DrawLine(pen1b, xx + WW + 15 + 15 * (k + 1), 25 + yy - 9, xx + WW + 15 + 15 * (k + 1) + 25, 25 + yy - 9)
                            Else
                                If sep = False Then
                                    g.DrawString(xp.Substring(k, 1), fnt, Brushes.Black, xx + WW + 5 + 15 * k, 23 + yy - 12)
                                Else
                                    g.DrawString(xp.Substring(k, 1), fnt, Brushes.Black, xx + WW + 5 + 15 * k, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' The bar and advance scale with the denominator. For "12", sabun4 = 31,
                        ' so the bar runs from xx + WW + 5 to xx + WW + 44 and WW grows by 43.
                        ' linelen adds the denominator length plus one.
                        sabun4 = xp.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + WW + 5, 25 + yy - 12, xx + WW + sabun4 + 13, 25 + yy - 12)
                        WW = WW + sabun4 + 7 + 5
                        linelen = linelen + xp.ToString.Length + 1

                    Else    '分子の方が分母より文字数が多い場合
                        '․・Ｈ21.6.26The Third Attempt☆

                        ww2 = (yp.ToString.Length - xp.ToString.Length) * 7
                        WW11 = xx + WW + 5         '√記号より前ではない
                        hh = 0
                        zk1 = 0
                        hh12 = 0
                        hh2 = 0
                        bb11 = 0

                        ' At a √, zk1 marks the overbar start 20 pixels right of the radical, and
                        ' hh becomes 6, which widens the bar and the advance. After the √, each +
                        ' or - sets bb11 to 5 pixels right of that sign's x, so bb11 ends at the
                        ' last such sign.
                        For pp = 0 To yp.Length - 1
                            If yp.Substring(pp, 1) = "√" Then
                                g.DrawString("√", fnt, Brushes.Black, WW11, yy - 12)
                                zk1 = WW11 + 15 + 5
                                WW11 = WW11 + 15 + 2
                                hh = 6
                                hh2 = 2
                            ElseIf yp.Substring(pp, 1) = "Æ" Then
                                'Ｈ23．５．１１
                                g.DrawString("+", fnt, Brushes.Black, WW11, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, WW11, yy - 4)
                                WW11 = WW11 + 14
                            ElseIf yp.Substring(pp, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, WW11 + 4, yy - 12)    'Ｈ24.2.3　.訂正
                                WW11 = WW11 + 10
                            ElseIf (yp.Substring(pp, 1) >= "a") And (yp.Substring(pp, 1) <= "z") Then
                                g.DrawString(yp.Substring(pp, 1), fntcc, Brushes.Black, WW11, yy - 12 - 5)
                                WW11 = WW11 + 14
                            Else
                                g.DrawString(yp.Substring(pp, 1), fnt, Brushes.Black, WW11, yy - 12)
                                WW11 = WW11 + 14
                            End If
                            If hh = 6 Then
                                If yp.Substring(pp, 1) = "+" Or yp.Substring(pp, 1) = "-" Then
                                    bb11 = WW11 + 5 - 14
                                End If
                            End If
                        Next
                        ' The radical overbar runs from zk1 to bb11, stopping at the last + or -
                        ' after the √. If there is no such sign, it runs to 5 pixels past the
                        ' numerator's end. For "√2+1", the bar ends at the +.
                        If hh = 6 Then
                            hh12 = WW11 + 5
                            If hh12 > bb11 And bb11 > 0 Then
                                g.DrawLine(pen1b, zk1, yy - 11, bb11, yy - 11)
                            Else
                                g.DrawLine(pen1b, zk1, yy - 11, hh12, yy - 11)
                            End If
                        End If

                        'Ｈ21．６．２５
                        Dim sabun3 As Integer
                        ' The denominator glyph rules match the other branch, plus the ww2 + hh2
                        ' shift.
                        For k = 0 To xp.Length - 1        'xpの文字数分繰り返す
                            If xp.Substring(k, 1) >= "a" And xp.Substring(k, 1) <= "z" Then
                                g.DrawString(xp.Substring(k, 1), fntcc, Brushes.Black, xx + WW + 5 + ww2 + hh2 + 15 * k, 23 + yy - 12 - 5 + 2)
                            ElseIf xp.Substring(k, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, xx + WW + 5 + ww2 + hh2 + 15 * k, 23 + yy - 12 + 2)   'Ｈ24.2.3訂正
                            ElseIf xp.Substring(k, 1) = "ß" Then
                                g.DrawString("√", fnt, Brushes.Black, xx + WW + 5 + ww2 + hh2 + 15 * k, 23 + yy - 8)  'フリガナ4
                                sep = True
                                'ミスを見つけた。　　　　　　→ 25 + yy +
                                g.DrawLine(pen1b, xx + WW + 15 + ww2 + hh2 + 15 * (k + 1), 25 + yy - 9, xx + WW + 15 + ww2 + hh2 + 15 * (k + 1) + 10, 25 + yy - 9)
                            ElseIf xp.Substring(k, 1) = "á" Then
                                g.DrawString("√", fnt, Brushes.Black, xx + WW + 5 + ww2 + hh2 + 15 * k, 23 + yy - 8)  'フリガナ4
                                sep = True
                                'Ｈ25．10.21 ひの字にした。→ 25 + yy -
                                g.DrawLine(pen1b, xx + WW + 15 + ww2 + hh2 + 15 * (k + 1), 25 + yy - 9, xx + WW + 15 + ww2 + hh2 + 15 * (k + 1) + 25, 25 + yy - 9)
                            Else
                                If sep = False Then
                                    g.DrawString(xp.Substring(k, 1), fnt, Brushes.Black, xx + WW + 5 + ww2 + hh2 + 15 * k, 23 + yy - 12)
                                Else
                                    g.DrawString(xp.Substring(k, 1), fnt, Brushes.Black, xx + WW + 5 + ww2 + hh2 + 15 * k, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' The width comes from the numerator. For "√2+1", sabun3 = 61 and hh = 6,
                        ' so the bar runs from xx + WW + 5 to xx + WW + 74 and WW grows by 74.
                        sabun3 = yp.ToString.Length * 14 + 5

                        'ミスを見つけた。　　 → yy -
                        g.DrawLine(pen1b, xx + WW + 5, 25 + yy - 12, xx + WW + sabun3 + 7 + hh, 25 + yy - 12)
                        WW = WW + sabun3 + 7 + 5 + hh - 5
                        linelen = linelen + yp.ToString.Length + 1
                    End If
                End If
            Else
                ' Any other character is drawn on the baseline. A half-width character (one
                ' Shift_JIS byte) takes 14 pixels and one unit, and a full-width one takes 28
                ' pixels and two units. ° is the exception at 12 pixels.
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + WW, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then    '半角の場合
                    WW = WW + 14
                    linelen = linelen + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        WW = WW + 12
                    Else
                        WW = WW + 28
                    End If
                    linelen = linelen + 2
                End If
            End If

            ' Wraps once the line reaches su*2 units or exceeds 27*su pixels; for su = 10, that is
            ' 20 units or over 270 pixels. The check runs after drawing, so a line can overrun by
            ' one glyph or group.
            If linelen >= su * 2 Or WW > 27 * su Then
                '読点と句点が行頭にこないことを担保する
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' A period or comma that comes next is drawn at the end of this line instead
                    ' of starting the next. Appending a space before dropping the current
                    ' character keeps the remaining length in step with the remaining passes, and
                    ' the removal below then takes the punctuation.
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + WW, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                wSpace = WW
                linelen = 0
                ' The next line starts kankaku (40) pixels lower at x offset 0.
                yy = yy + kankaku
                WW = 0
            End If
            st = st.Remove(0, 1)
        Next
        ' The scratch graphics object is disposed before the bitmap it draws on.
        g1.Dispose()
        img1.Dispose()
    End Sub

End Class
