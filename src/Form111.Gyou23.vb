Partial Public Class Form111
    Inherits System.Windows.Forms.Form


    '2行書き

    Public Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        ' sa is the x offset in pixels from xx for the next glyph. s is the line width used so
        ' far, counted in half-width units. so, simax, s2max, an, ans, yy2 and bun are scratch
        ' values for radicals and fractions.
        Dim i, sa, col, s, si, a, an, simax, bun, so, s2max, yy2, ans As Integer
        ' Þ and Ý set flag, and so does a root inside a fraction denominator. It stays set across
        ' tokens until a Ý clears it.
        Dim flag As Boolean
        Dim bar, zyo, bun1, bun2 As String

        ' Scratch 50 by 100 bitmap that holds one bracket glyph, which is then stretched to double
        ' height on g3. It is painted white before each use.
        Dim bmp1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(bmp1)

        ' Line pitch: each wrap moves yy down 40 pixels.
        col = 40
        ' The text row sits 12 pixels below the requested y, because superscripts and fraction
        ' numerators are drawn at yy - 12.
        yy = 12 + yy

        sa = 0 : s = 0

        ' The bound is fixed at the starting length. Each pass removes at least one character, and
        ' delimited tokens remove several, so those tokens pad st with spaces. This keeps
        ' Remove(0, 1), which throws on an empty string, from running out on later passes. The
        ' padding spaces are then drawn as ordinary characters.
        For i = 1 To st.Length
            '点滅開始
            If Strings.Left(st, 1) = "Þ" Then
                ' Þ and Ý only switch flag; they draw nothing and advance nothing.
                flag = True

                '点滅終了
            ElseIf Strings.Left(st, 1) = "Ý" Then
                flag = False
                'A～バの半角文字
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then

                ' Drawn at yy - 4 with fntcc. m and w advance 22 pixels and other letters 15, each
                ' counting one unit.
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + sa, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    sa = sa + 22
                Else
                    sa = sa + 15
                End If
                s = s + 1

                'ルビ$ ' see前にＯＮ。$see$ 最後の$はＯＦＦ　あとに設定した文字分の距離を加える

            ElseIf Strings.Left(st, 1) = "$" Then

                ' For "$text$", the opening marker is dropped and 3 spaces are appended. si is
                ' then the position of the closing marker, which must exist: IndexOf would give
                ' -1, and Left rejects a negative length. Trace: "$ab$c" becomes "ab$c   ", si = 2
                ' and bar = "ab".
                st = st.Remove(0, 1) & "   "

                si = st.IndexOf("$")
                bar = Strings.Left(st, si)
                zyo = ""

                For a = 1 To bar.Length + 2
                    zyo = zyo & " "
                Next

                ' st now starts at the closing marker, which the removal at the end of the pass
                ' takes. bar.Length + 2 spaces are appended to keep enough characters for the
                ' remaining passes; for "ab", st becomes "$c" followed by 7 spaces.
                st = st.Remove(0, si) & zyo

                ' Text between $ markers uses fnti, shifted 3 pixels right, and advances 32 pixels
                ' and one unit per character.
                g3.DrawString(bar, fnti, Brushes.Black, xx + sa + 3, yy)
                sa = sa + bar.Length * 32
                s = s + bar.Length
                'x2　 setubunsu×２の文字前にＯＮ
            ElseIf Strings.Left(st, 1) = "Ò" Then

                ' Ò and Ó give a small 2 or 3 raised 12 pixels. ~ and ¡ below give 3 and 4 on the
                ' text row itself. Each advances 12 pixels.
                g3.DrawString("2", fntt, Brushes.Black, xx + sa + 3, yy - 12)

                sa = sa + 12
                s = s + 1
                'x3　 setubunsu×３の文字前にＯＮ
            ElseIf Strings.Left(st, 1) = "Ó" Then

                g3.DrawString("3", fntt, Brushes.Black, xx + sa + 3, yy - 12)

                sa = sa + 12
                s = s + 1
                'x3s　 setubunsu×３の文字前にＯＮ
            ElseIf Strings.Left(st, 1) = "~" Then

                g3.DrawString("3", fntt, Brushes.Black, xx + sa + 3, yy)

                sa = sa + 12
                s = s + 1
                'x4s　 setubunsu×3の文字前にＯＮ
            ElseIf Strings.Left(st, 1) = "¡" Then

                g3.DrawString("4", fntt, Brushes.Black, xx + sa + 3, yy)

                sa = sa + 12
                s = s + 1
                'あみかけ(　前にＯＮそしの)の前にＯＦＦ
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' The glyph is drawn into the cleared scratch bitmap, and DrawImage maps its 50 by
                ' 100 pixels onto 50 by 200. The bracket is therefore stretched to twice its
                ' height, starting 12 pixels above the row. Opening brackets advance 11 pixels and
                ' closing ones 12.
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("(", fnt, Brushes.Black, -7, 0)

                g3.DrawImage(bmp1, xx + sa + 5, yy - 12, 50, 200)
                sa = sa + 11
                s = s + 1

            ElseIf Strings.Left(st, 1) = "Ì" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bmp1, xx + sa + 3, yy - 12, 50, 200)

                sa = sa + 14 - 5 + 3
                s = s + 1

                'あみかけ{　前にＯＮそしの}の前にＯＦＦ
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("{", fnt, Brushes.Black, -7, 0)

                g3.DrawImage(bmp1, xx + sa + 5, yy - 12, 50, 200)
                sa = sa + 11
                s = s + 1

            ElseIf Strings.Left(st, 1) = "Ù" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("}", fnt, Brushes.Black, -4, 0)

                g3.DrawImage(bmp1, xx + sa + 3, yy - 12, 50, 200)
                sa = sa + 14 - 5 + 3
                s = s + 1
                '√前の..............その次の&の前にＯＦＦ
            ElseIf Strings.Left(st, 1) = "&" Then

                ' "&text&" is stripped and padded like the $ token, then drawn as a √ followed by
                ' the text under a bar.
                st = st.Remove(0, 1) & "   "

                si = st.IndexOf("&")
                bar = Strings.Left(st, si)
                zyo = ""

                For a = 1 To bar.Length + 2
                    zyo = zyo & " "
                Next

                st = st.Remove(0, si) & zyo

                g3.DrawString("√", fnt, Brushes.Black, xx + sa + 3, yy)
                sa = sa + 22

                ' so records where the bar starts, just past the 22-pixel radical sign.
                so = sa

                ' Each character of bar is measured as in the main loop: letters 15 or 22 pixels,
                ' ^ as a small 2 of 12, narrow characters 14 and others 28. bar is consumed from
                ' its front.
                For a = 1 To bar.Length


                    If Strings.Left(bar, 1) >= "a" And Strings.Left(bar, i) < "{" Then

                        g3.DrawString(Strings.Left(bar, 1), fntcc, Brushes.Black, xx + sa, yy - 6 + 2)
                        If Strings.Left(bar, 1) = "m" Or Strings.Left(bar, 1) = "w" Then
                            sa = sa + 22
                        Else
                            sa = sa + 15
                        End If
                        s = s + 1

                    ElseIf Strings.Left(bar, 1) = "^" Then

                        g3.DrawString("2", fntt, Brushes.Black, xx + sa + 3, yy)
                        sa = sa + 12
                        s = s + 1

                    Else
                        g3.DrawString(Strings.Left(bar, 1), fnt, Brushes.Black, xx + sa, yy)

                        If Strings.Left(bar, 1) >= "(" And Strings.Left(bar, i) < ":" Then
                            sa = sa + 14
                            s = s + 1

                        Else
                            sa = sa + 28
                            s = s + 1
                        End If
                    End If

                    bar = bar.Remove(0, 1)

                Next
                ' The bar runs at yy + 1 from so to the final sa, so its length equals the widths
                ' the loop added.
                g3.DrawLine(pen1b, xx + so, yy + 1, xx + sa, yy + 1)


            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "

                si = st.IndexOf("@")
                bar = Strings.Left(st, si)
                zyo = ""

                For a = 1 To bar.Length + 2
                    zyo = zyo & " "
                Next

                st = st.Remove(0, si) & zyo

                ' "@text@" draws plain fnt text and advances 16 pixels per character.
                g3.DrawString(bar, fnt, Brushes.Black, xx + sa + 3, yy)
                sa = sa + bar.Length * 16
                s = s + bar.Length


            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "

                si = st.IndexOf("¢")
                bar = Strings.Left(st, si)
                zyo = ""

                For a = 1 To bar.Length + 2
                    zyo = zyo & " "
                Next

                st = st.Remove(0, si) & zyo

                g3.DrawString(bar, fnt, Brushes.Black, xx + sa + 3, yy)

                If bar.Length = 2 Then
                    ' "¢text¢" draws an arc over the text. GDI+ measures angles clockwise from the
                    ' x axis, so a 170 degree sweep from 185 traces the upper edge of a
                    ' 10-pixel-high ellipse. The ellipse is 24 pixels wide for two characters and
                    ' 36 otherwise.
                    g3.DrawArc(pen1b, xx + sa + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + sa + 8, yy - 2, 36, 10, 185, 170)

                End If
                sa = sa + bar.Length * 16
                s = s + bar.Length

                ' cos 8 前にＯＮ
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks + over - 10 pixels apart, 17 pixels wide in total.
                g3.DrawString("+", fnt, Brushes.Black, xx + sa + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + sa + 3, yy + 8)

                sa = sa + 17
                s = s + 1

            ElseIf Strings.Left(st, 1) = "^" Then

                g3.DrawString("2", fntt, Brushes.Black, xx + sa + 3, yy)
                sa = sa + 12
                s = s + 1

                '指数　前にＯＮ
            ElseIf Strings.Left(st, 1) = "Ò" Then

                g3.DrawString("2", fntt, Brushes.Black, xx + sa + 3, yy - 12)

                sa = sa + 12
                s = s + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then

                g3.DrawString("3", fntt, Brushes.Black, xx + sa + 3, yy - 12)

                sa = sa + 12
                s = s + 1
                '√前の........../の後ろの文字列＃の分数の前にON
            ElseIf Strings.Left(st, 1) = "#" Then
                ' For "#numerator/denominator#", the slash splits the two parts and the closing #
                ' ends the denominator; both must be present. The long padding keeps st from
                ' running out on the remaining passes.
                st = st.Remove(0, 1) & "  "

                si = st.IndexOf("/")
                bun1 = Strings.Left(st, si)
                st = st.Remove(0, si + 1) & "                                       　  "

                si = st.IndexOf("#")
                bun2 = Strings.Left(st, si)
                st = st.Remove(0, si) & "                                    　 "


                sa = sa + 2

                ' A numerator of "0" draws a single 0. A denominator of "1" draws the numerator
                ' inline at 15 pixels per character, with no fraction line.
                If bun1 = "0" Then

                    g3.DrawString("0", fnt, Brushes.Black, xx + sa, yy)
                    sa = sa + 15
                    s = s + 1

                ElseIf bun2 = "1" Then
                    g3.DrawString(bun1, fnt, Brushes.Black, xx + sa, yy)

                    sa = sa + bun1.Length * 15
                    s = s + bun1.ToString.Length

                ElseIf bun1.ToString.Length < bun2.ToString.Length Then
                    ' When the numerator is shorter, every numerator x is shifted right by 7
                    ' pixels per character of difference; "#1/23#" gives ans = 7.
                    ans = (bun2.ToString.Length - bun1.ToString.Length) * 7
                    simax = xx + sa + 5
                    yy2 = 0 : so = 0 : s2max = 0
                    a = 0 : bun = 0

                    For a = 0 To bun1.Length - 1

                        ' Numerator glyphs sit 12 pixels above the row, with simax as the running
                        ' x. A √ sets so, the start of its bar, 20 pixels past the sign. It also
                        ' sets yy2 = 6 and bun = 2 for later offsets.
                        If bun1.Substring(a, 1) = "√" Then

                            g3.DrawString("√", fnt, Brushes.Black, simax + ans, yy - 12)
                            so = simax + 15 + 5
                            simax = simax + 15 + 2
                            yy2 = 6
                            bun = 2

                        ElseIf bun1.Substring(a, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, simax + ans, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, simax + ans, yy - 4)

                            simax = simax + 14
                        ElseIf bun1.Substring(a, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, simax + ans + 4, yy - 12 + 2)
                            simax = simax + 10

                        Else

                            If bun1.Substring(a, 1) >= "a" And bun1.Substring(a, 1) <= "z" Then
                                g3.DrawString(bun1.Substring(a, 1), fntcc, Brushes.Black, simax + ans, yy - 12 - 5 + 2)

                            Else
                                g3.DrawString(bun1.Substring(a, 1), fnt, Brushes.Black, simax + ans, yy - 12)

                            End If

                            simax = simax + 14

                        End If

                        If yy2 = 6 Then

                            ' After a root, each + or - moves s2max to 9 pixels before simax, so
                            ' the bar can stop at the last sign. Trace "√3+1" from x: so = x + 20,
                            ' after the + simax = x + 45 and s2max = x + 36, and an = x + 64, so
                            ' the bar spans x + 20 to x + 36.
                            If bun1.Substring(a, 1) = "+" Or bun1.Substring(a, 1) = "-" Then s2max = simax + 5 - 14
                        End If

                    Next

                    If yy2 = 6 Then

                        an = simax + 5

                        If an > s2max And s2max > 0 Then
                            g3.DrawLine(pen1b, so + ans, yy - 11, s2max + ans, yy - 11)

                        Else
                            g3.DrawLine(pen1b, so + ans, yy - 11, an + ans, yy - 11)

                        End If

                    End If
                    ' 子



                    For a = 0 To bun2.Length - 1

                        If bun2.Substring(a, 1) >= "a" And bun2.Substring(a, 1) <= "z" Then
                            ' Denominator characters are spaced 15 pixels apart from sa + 5, on a
                            ' row 23 pixels below the numerator.
                            g3.DrawString(bun2.Substring(a, 1), fntcc, Brushes.Black, xx + sa + 5 + (15 * a), 23 + yy - 12 - 5 + 2)

                        ElseIf bun2.Substring(a, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + sa + 5 + (15 * a), 23 + yy - 12 + 2)

                        ElseIf bun2.Substring(a, 1) = "ß" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + sa + 5 + (15 * a), 23 + yy - 8)
                            ' ß and á draw a root with a bar of 10 or 25 pixels and set flag. flag
                            ' then lowers each following plain denominator character by 4 pixels,
                            ' here and in later fractions.
                            flag = True

                            g3.DrawLine(pen1b, xx + sa + 15 + (15 * (a + 1)), 25 + yy - 9, xx + sa + 15 + (15 * (a + 1)) + 10, 25 + yy - 9)

                        ElseIf bun2.Substring(a, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + sa + 5 + (15 * a), 23 + yy - 8)
                            flag = True

                            g3.DrawLine(pen1b, xx + sa + 15 + (15 * (a + 1)), 25 + yy - 9, xx + sa + 15 + (15 * (a + 1)) + 25, 25 + yy - 9)

                        Else
                            If flag = False Then
                                g3.DrawString(bun2.Substring(a, 1), fnt, Brushes.Black, xx + sa + 5 + (15 * a), 23 + yy - 12)

                            Else
                                g3.DrawString(bun2.Substring(a, 1), fnt, Brushes.Black, xx + sa + 5 + (15 * a), 23 + yy - 8)

                            End If

                        End If
                    Next
                    ' 分数線
                    ans = bun2.ToString.Length * 13 + 5

                    ' The fraction line sits at yy + 13 and spans the denominator. For "12", ans =
                    ' 31, so the line runs from sa + 5 to sa + 44 and sa advances 43. s grows by
                    ' the denominator length plus one.
                    g3.DrawLine(pen1b, xx + sa + 5, 25 + yy - 12, xx + sa + ans + 13, 25 + yy - 12)
                    sa = sa + ans + 7 + 5

                    s = s + bun2.ToString.Length + 1

                Else
                    ' When the numerator is at least as long, it starts at sa + 5 unshifted. The
                    ' denominator is shifted right by ans plus bun, which adds 2 pixels when the
                    ' numerator holds a root.
                    ans = (bun1.ToString.Length - bun2.ToString.Length) * 7
                    simax = xx + sa + 5
                    yy2 = 0 : so = 0 : s2max = 0
                    a = 0 : bun = 0

                    'bunsi
                    For a = 0 To bun1.Length - 1


                        If bun1.Substring(a, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, simax, yy - 12)
                            so = simax + 15 + 5
                            simax = simax + 15 + 2
                            yy2 = 6
                            bun = 2

                        ElseIf bun1.Substring(a, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, simax, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, simax, yy - 4)
                            simax = simax + 14
                        ElseIf bun1.Substring(a, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, simax + 4, yy - 12)
                            simax = simax + 10

                        Else
                            If bun1.Substring(a, 1) >= "a" And bun1.Substring(a, 1) <= "z" Then
                                g3.DrawString(bun1.Substring(a, 1), fntcc, Brushes.Black, simax, yy - 12 - 5 + 2)

                            Else
                                g3.DrawString(bun1.Substring(a, 1), fnt, Brushes.Black, simax, yy - 12)

                            End If
                            simax = simax + 14

                        End If

                        If yy2 = 6 Then

                            If bun1.Substring(a, 1) = "+" Or bun1.Substring(a, 1) = "-" Then s2max = simax + 5 - 14
                        End If

                    Next


                    If yy2 = 6 Then

                        an = simax + 5

                        If an > s2max And s2max > 0 Then
                            g3.DrawLine(pen1b, so, (yy - 11), s2max, yy - 11)

                        Else
                            g3.DrawLine(pen1b, so, yy - 11, an, yy - 11)

                        End If

                    End If


                    For a = 0 To bun2.Length - 1

                        If bun2.Substring(a, 1) >= "a" And bun2.Substring(a, 1) <= "z" Then
                            g3.DrawString(bun2.Substring(a, 1), fntcc, Brushes.Black, xx + sa + 5 + ans + bun + (15 * a), 23 + yy - 12 - 5 + 2)

                        ElseIf bun2.Substring(a, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + sa + 5 + ans + bun + (15 * a), 23 + yy - 12 + 2)

                        ElseIf bun2.Substring(a, 1) = "ß" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + sa + 5 + ans + bun + (15 * a), 23 + yy - 8)
                            flag = True
                            g3.DrawLine(pen1b, xx + sa + 15 + ans + bun + (15 * (a + 1)), 25 + yy - 9, xx + sa + 15 + ans + bun + (15 * (a + 1)) + 10, 25 + yy - 9)

                        ElseIf bun2.Substring(a, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + sa + 5 + ans + bun + (15 * a), 23 + yy - 8)
                            flag = True
                            g3.DrawLine(pen1b, xx + sa + 15 + ans + bun + (15 * (a + 1)), 25 + yy - 9, xx + sa + 15 + ans + bun + (15 * (a + 1)) + 25, 25 + yy - 9)
                        Else
                            If flag = False Then
                                g3.DrawString(bun2.Substring(a, 1), fnt, Brushes.Black, xx + sa + 5 + ans + bun + (15 * a), 23 + yy - 12)
                            Else
                                g3.DrawString(bun2.Substring(a, 1), fnt, Brushes.Black, xx + sa + 5 + ans + bun + (15 * a), 23 + yy - 8)

                            End If
                        End If
                    Next
                    ' 分数線
                    ans = bun1.ToString.Length * 14 + 5
                    ' The line length follows the numerator at 14 pixels per character, widened by
                    ' yy2 when it holds a root. "#12/3#" gives ans = 33, a line from sa + 5 to sa
                    ' + 40, and an advance of 40.
                    g3.DrawLine(pen1b, xx + sa + 5, 25 + yy - 12, xx + sa + ans + 7 + yy2, 25 + yy - 12)
                    sa = sa + ans + 7 + 5 + yy2 - 5
                    s = s + bun1.ToString.Length + 1

                End If

            Else
                ' Any other character uses fnt. If its Length equals LenB of it, it advances 14
                ' pixels and one unit. Otherwise it takes 28 pixels and two units, except ° at 12
                ' pixels.
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + sa, yy)

                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    sa = sa + 14
                    s = s + 1
                Else
                    If Strings.Left(st, 1) = "°" Then

                        sa = sa + 12
                    Else
                        sa = sa + 28
                    End If
                    s = s + 2
                End If

            End If

            ' su is the line width in two-unit characters, so su = 10 wraps after 20 units or once
            ' sa passes 270 pixels. The check runs only after a whole token, so a token can end
            ' past the limit.
            If s >= su * 2 Or sa > 27 * su Then
                ' and 記号。が２文字目に来たら
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then

                    ' The current character is still first, so Mid(st, 2, 1) is the next one. A
                    ' following period or comma is drawn at the end of this line. Appending a
                    ' space and removing the first character lets the removal below take the
                    ' punctuation, so it does not start the next line.
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + sa, yy)
                    st = st + " "
                    st = st.Remove(0, 1)

                End If

                ' sa returns to 0 and yy drops by col for the next line.
                so = sa
                s = 0
                yy = yy + col
                sa = 0
            End If

            ' Consumes the current character, or the closing marker left at the front by a
            ' delimited token.
            st = st.Remove(0, 1)

        Next i

        ' Only the scratch bitmap and its Graphics are released; g3 stays open.
        g1.Dispose()
        bmp1.Dispose()

    End Sub

    ''' <summary>
    ''' This returns the least common multiple as aa * bb / pp, where pp is the greatest common
    ''' divisor. Since 1 always divides, pp is never zero.
    ''' </summary>
    Public Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer

        '最小公倍数

        Dim i, pp As Integer

        ' The scan keeps the last i that divides both, which is their greatest common divisor. The
        ' bound is at least the larger absolute value, so that divisor is always reached. For 4
        ' and 6, pp = 2. With 0 and 6, pp = 6. With both zero every i divides, so pp = 200.
        For i = 1 To Math.Max(200, Math.Max(Math.Abs(aa), Math.Abs(bb)))
            If aa Mod i = 0 And bb Mod i = 0 Then pp = i
        Next i

        ' pp divides both exactly, so the floating division converts back to Integer without loss;
        ' 4 and 6 become 2 and 3.
        aa = aa / pp
        bb = bb / pp

        ' 2 * 3 * 2 = 12. The sign of the result follows the product of the inputs, and a zero
        ' input gives 0. A product beyond Integer range raises OverflowException under Visual
        ' Basic's default overflow checking.
        Smallbai = aa * bb * pp


    End Function

End Class
