' Draws a line of marked-up text onto g3 one character at a time and wraps it into rows, and also
' supplies a least-common-multiple helper. Gyou23 keeps a pixel cursor (ax) and a width counter
' (bx), and starts a new row 40 px lower when either passes the limit set by su. Ordinary
' characters are drawn in fnt and the letters a–z in fntcc. Marker characters produce small
' digits, a stacked ±, tall brackets rendered through a scratch bitmap, or delimited groups ($…$,
' &…&, @…@, ¢…¢, #num/den#). Each group is consumed in one pass and drawn as a run, a root with an
' overline, an arc-capped number or a stacked fraction. Smallbai finds a common divisor by trial
' division and derives the least common multiple from it.
Partial Public Class Form61
    Inherits Form

    ''' <summary>
    ''' xx and yy give the start position, st is the marked-up text, and su sets the row limit. The
    ''' loop handles the character at the front of st and removes it at the end of each pass, so the
    ''' front of st is always the current character. Wrapped rows restart at xx, because xx is never
    ''' changed. Nothing is returned, and all output goes through drawing calls on g3 except the
    ''' scratch bitmap work.
    ''' </summary>
    Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) '通常テキスト印刷----------------------------------------------------------------------------
        Dim ax As Integer, bx As Integer, a As Integer, b As Integer, c As Integer, d As Integer, e As Integer, i As Integer, j As Integer
        Dim g1a As String, g2a As String, g3a As String, g4a As String, g5a As String, g6a As String, g7a As String, k As Integer, l As Integer
        Dim n As Integer, m As Integer, p As Integer, mojilen As Integer, f As Integer, h As Integer, dousi As Boolean
        Dim mem As Integer
        Dim n1, m1 As Integer
        Dim cc As Color
        ' The scratch bitmap is reused by all four bracket markers. Each use paints it white first
        ' so the previous glyph is gone, then draws it onto g3 stretched to 50x200, which is twice
        ' the bitmap's height. Both g4 and bmp are disposed after the loop.
        Dim bmp = New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(bmp)
        ' c is the row pitch. Each wrap adds it to yy.
        c = 40


        ' Raised digits, fraction numerators and numerator overlines are drawn 11–12 px above yy.
        ' Shifting yy down 12 puts them at the caller's y, while the ordinary row sits lower. For
        ' example, a caller's yy of 100 gives a text row at 112, a numerator at 100, a fraction
        ' bar at 125 and a denominator at 123.
        yy = 12 + yy
        ' ax is the pixel offset from xx. bx counts 1 for most characters and 2 for the wide
        ' characters of the final branch, and the wrap test compares it with su*2.
        ax = 0 '文字数
        bx = 0 'バイト数
        ' st.Length is read once at loop entry, so the number of passes equals the original length
        ' even though the group branches shorten and pad st inside the loop.
        For n1 = 1 To st.Length
            '-------------- 文頭のコード ---------------
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                dousi = True
            Else
            If Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                dousi = False
            Else
                ' A letter from a to z is drawn in fntcc 4 px above the row. The letters m and w
                ' advance 22 px, and every other letter advances 15 px.
                If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, n1) < "{" Then
                    g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + ax, yy - 6 + 2)
                    If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                        ax = ax + 22
                    Else
                        ax = ax + 15
                    End If
                    bx = bx + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "$" Then         'しばぶり表示
                        ' For a $ group, the opening $ is stripped and e finds the closing $, so
                        ' g1a is the text between them. Removing g1a leaves the closing $ at the
                        ' front, where the loop-end Remove takes it. The appended spaces supply
                        ' characters for the passes this one-step group no longer needs, and they
                        ' are later handled as ordinary characters. A closing $ must exist, or
                        ' else e is -1 and Left raises an ArgumentException.
                        st = st.Remove(0, 1) + "   "
                        e = st.IndexOf("$") : g1a = Microsoft.VisualBasic.Left(st, e) : g2a = ""
                        For i = 1 To g1a.Length + 2
                            g2a = g2a + " "
                        Next
                        st = st.Remove(0, e) + g2a
                        ' This group is drawn with fnti on g3, at 32 px per
                        ' character.
                        g3.DrawString(g1a, fnti, Brushes.Black, xx + ax + 3, yy) : ax = ax + g1a.Length * 32 : bx = bx + g1a.Length
                    Else
                        If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                            ' Ò and Ó draw a raised 2 or 3, 12 px above the baseline, on g3. The
                            ' later Ò and Ó branches on g3 are never reached, because these tests
                            ' come first.
                            g3.DrawString("2", fntt, Brushes.Black, xx + ax + 3, yy - 12) : ax = ax + 12 : bx = bx + 1
                        Else
                            If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                g3.DrawString("3", fntt, Brushes.Black, xx + ax + 3, yy - 12) : ax = ax + 12 : bx = bx + 1
                            Else
                                ' ~ and ¡ draw a small 3 or 4 on the row baseline rather than
                                ' raised. Each advances 12 px and counts 1.
                                If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                                    g3.DrawString("3", fntt, Brushes.Black, xx + ax + 3, yy) : ax = ax + 12 : bx = bx + 1
                                Else
                                    If Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                                        g3.DrawString("4", fntt, Brushes.Black, xx + ax + 3, yy) : ax = ax + 12 : bx = bx + 1
                                    Else
                                        ' Í draws ( into the cleared bitmap at x = -7 and places
                                        ' the stretched image 5 px right of the cursor and 12 px
                                        ' above the row. It advances 11 px.
                                        If Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                                            g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            g4.DrawString("(", fnt, Brushes.Black, -7, 0)
                                            g3.DrawImage(bmp, xx + ax + 5, yy - 12, 50, 200)
                                            ax = ax + 11
                                            bx = bx + 1
                                        Else
                                            ' Ì works like Í for ), drawing at x = -4 and placing
                                            ' the image 3 px in. The advance 14-5+3 is 12 px.
                                            If Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                                                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g4.DrawString(")", fnt, Brushes.Black, -4, 0)
                                                g3.DrawImage(bmp, xx + ax + 3, yy - 12, 50, 200)
                                                ax = ax + 14 - 5 + 3
                                                bx = bx + 1
                                            Else
                                                ' Ú and Ù repeat the Í and Ì layout with { and },
                                                ' using the same offsets and the same advances of 11
                                                ' and 12 px.
                                                If Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                                                    g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g4.DrawString("{", fnt, Brushes.Black, -7, 0)
                                                    g3.DrawImage(bmp, xx + ax + 5, yy - 12, 50, 200)
                                                    ax = ax + 11
                                                    bx = bx + 1
                                                Else
                                                    If Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                                                        g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                        g4.DrawString("}", fnt, Brushes.Black, -4, 0)
                                                        g3.DrawImage(bmp, xx + ax + 3, yy - 12, 50, 200)
                                                        ax = ax + 14 - 5 + 3
                                                        bx = bx + 1
                                                    Else
                                                        If Microsoft.VisualBasic.Left(st, 1) = "&" Then         'ルート計算式（"#"と"/"のみ使用可能）
                                                            ' An & group is extracted and padded the same way as
                                                            ' a $ group and needs a closing &. The √ takes 22
                                                            ' px, and mem records where the content starts, so
                                                            ' the overline can later run from mem to the final
                                                            ' ax at yy+1. For example, "&12&" starting at ax0
                                                            ' draws the √, then each digit takes 14 px, and the
                                                            ' overline spans xx+ax0+22 to xx+ax0+50. bx grows by
                                                            ' 2, because the √ itself adds nothing to bx.
                                                            st = st.Remove(0, 1) + "   "
                                                            e = st.IndexOf("&") : g1a = Microsoft.VisualBasic.Left(st, e) : g2a = ""
                                                            For i = 1 To g1a.Length + 2
                                                                g2a = g2a + " "
                                                            Next
                                                            st = st.Remove(0, e) + g2a
                                                            g3.DrawString("√", fnt, Brushes.Black, xx + ax + 3, yy) : ax = ax + 22 : mem = ax
                                                            ' The loop count comes from g1a's length before the
                                                            ' loop starts. Each pass draws g1a's first character
                                                            ' and then removes it, so the characters are handled
                                                            ' left to right.
                                                            For i = 1 To g1a.Length
                                                                If Microsoft.VisualBasic.Left(g1a, 1) >= "a" And Microsoft.VisualBasic.Left(g1a, n1) < "{" Then
                                                                    g3.DrawString(Microsoft.VisualBasic.Left(g1a, 1), fntcc, Brushes.Black, xx + ax, yy - 6 + 2)
                                                                    If Microsoft.VisualBasic.Left(g1a, 1) = "m" Or Microsoft.VisualBasic.Left(g1a, 1) = "w" Then
                                                                        ax = ax + 22
                                                                    Else
                                                                        ax = ax + 15
                                                                    End If
                                                                    bx = bx + 1
                                                                Else
                                                                    ' Inside a root, ^ draws a small 2 on the baseline
                                                                    ' and advances 12 px.
                                                                    If Microsoft.VisualBasic.Left(g1a, 1) = "^" Then
                                                                        g3.DrawString("2", fntt, Brushes.Black, xx + ax + 3, yy) : ax = ax + 12 : bx = bx + 1
                                                                    Else
                                                                        g3.DrawString(Microsoft.VisualBasic.Left(g1a, 1), fnt, Brushes.Black, xx + ax, yy)
                                                                        ' Characters from ( up to 9 (everything below :),
                                                                        ' which covers digits and the operators + - * / . ,
                                                                        ' ( ), take 14 px. Any other character takes 28 px.
                                                                        If Microsoft.VisualBasic.Left(g1a, 1) >= "(" And Microsoft.VisualBasic.Left(g1a, n1) < ":" Then
                                                                            ax = ax + 14 : bx = bx + 1
                                                                        Else
                                                                            ax = ax + 28 : bx = bx + 1
                                                                        End If
                                                                    End If
                                                                End If
                                                                g1a = g1a.Remove(0, 1)
                                                            Next i
                                                            g3.DrawLine(pen1b, xx + mem, yy + 1, xx + ax, yy + 1)
                                                        Else
                                                            ' An @ group is extracted and padded like a $ group.
                                                            ' The whole text is drawn in one call in fnt, and
                                                            ' the cursor advances 16 px per character.
                                                            If Microsoft.VisualBasic.Left(st, 1) = "@" Then         'くりかえしかいすう
                                                                st = st.Remove(0, 1) + "   "
                                                                e = st.IndexOf("@") : g1a = Microsoft.VisualBasic.Left(st, e) : g2a = ""
                                                                For i = 1 To g1a.Length + 2
                                                                    g2a = g2a + " "
                                                                Next
                                                                st = st.Remove(0, e) + g2a
                                                                g3.DrawString(g1a, fnt, Brushes.Black, xx + ax + 3, yy) : ax = ax + (g1a.Length * 16) : bx = bx + g1a.Length
                                                            Else
                                                                ' A ¢ group is drawn like an @ group with an arc
                                                                ' above it. The arc starts at 185° and sweeps 170°,
                                                                ' and since GDI+ measures angles clockwise from the
                                                                ' x-axis, it bows upward over the number. It is 10
                                                                ' px tall and begins 2 px above the row. The arc is
                                                                ' 24 px wide for two-character text and 36 px
                                                                ' otherwise. For example, "12" gives an arc from
                                                                ' xx+ax+8 to xx+ax+32 and advances ax by 32.
                                                                If Microsoft.VisualBasic.Left(st, 1) = "¢" Then         'くりかえし回数（"目"を上に貼り付け）
                                                                    st = st.Remove(0, 1) + "   "
                                                                    e = st.IndexOf("¢") : g1a = Microsoft.VisualBasic.Left(st, e) : g2a = ""
                                                                    For i = 1 To g1a.Length + 2
                                                                        g2a = g2a + " "
                                                                    Next
                                                                    st = st.Remove(0, e) + g2a
                                                                    g3.DrawString(g1a, fnt, Brushes.Black, xx + ax + 3, yy)
                                                                    If g1a.Length = 2 Then
                                                                        g3.DrawArc(pen1b, xx + ax + 8, yy - 2, 24, 10, 185, 170)
                                                                    Else
                                                                        g3.DrawArc(pen1b, xx + ax + 8, yy - 2, 36, 10, 185, 170)
                                                                    End If
                                                                    ax = ax + (g1a.Length * 16) : bx = bx + g1a.Length
                                                                Else
                                                                    ' ± is built from a + drawn 2 px above the row and a
                                                                    ' - drawn 8 px below it, sharing one 17 px slot.
                                                                    If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then         'プラスマイナス
                                                                        g3.DrawString("+", fnt, Brushes.Black, xx + ax + 3, yy - 2)
                                                                        g3.DrawString("-", fnt, Brushes.Black, xx + ax + 3, yy + 8)
                                                                        ax = ax + 17 : bx = bx + 1
                                                                    Else
                                                                        ' ^ outside a group draws a small 2 on the baseline,
                                                                        ' not raised.
                                                                        If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                                                            g3.DrawString("2", fntt, Brushes.Black, xx + ax + 3, yy) : ax = ax + 12 : bx = bx + 1
                                                                        Else
                                                                            If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                                                                                g3.DrawString("2", fntt, Brushes.Black, xx + ax + 3, yy - 12) : ax = ax + 12 : bx = bx + 1
                                                                            Else
                                                                                If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                                                                    g3.DrawString("3", fntt, Brushes.Black, xx + ax + 3, yy - 12) : ax = ax + 12 : bx = bx + 1
                                                                                Else
                                                                                    If Microsoft.VisualBasic.Left(st, 1) = "#" Then         'ぶんすう
                                                                                        ' For a fraction, the leading # is stripped and e
                                                                                        ' finds the /, so g1a becomes the numerator. The
                                                                                        ' text through the / is then cut away and e finds
                                                                                        ' the closing #, so g2a becomes the denominator. The
                                                                                        ' closing # stays at the front for the loop-end
                                                                                        ' Remove. The input must contain a / and then a #,
                                                                                        ' or else Left gets -1 and raises an
                                                                                        ' ArgumentException.
                                                                                        st = st.Remove(0, 1) + "  " : e = st.IndexOf("/") : g1a = Microsoft.VisualBasic.Left(st, e)
                                                                                        st = st.Remove(0, e + 1) + "                                       　  " : e = st.IndexOf("#")
                                                                                        g2a = Microsoft.VisualBasic.Left(st, e) : st = st.Remove(0, e) + "                                    　 "
                                                                                        ax = ax + 2
                                                                                        ' A numerator of exactly "0" is drawn alone as 0 and
                                                                                        ' advances 15 px, with no bar and no denominator.
                                                                                        If g1a = "0" Then
                                                                                            g3.DrawString("0", fnt, Brushes.Black, xx + ax, yy) : ax = ax + 15 : bx = bx + 1
                                                                                        Else
                                                                                            ' A denominator of "1" draws only the numerator
                                                                                            ' inline, at 15 px per character.
                                                                                            If g2a = "1" Then
                                                                                                g3.DrawString(g1a, fnt, Brushes.Black, xx + ax, yy) : ax = ax + g1a.Length * 15 : bx = bx + g1a.ToString.Length
                                                                                            Else
                                                                                                If g1a.ToString.Length < g2a.ToString.Length Then
                                                                                                    ' When the denominator is longer, the numerator is
                                                                                                    ' centred by n, which is 7 px per extra character,
                                                                                                    ' half its 14 px step. i tracks the numerator's x
                                                                                                    ' without n, and n is added at each draw. For
                                                                                                    ' example, numerator "1" over denominator "12" gives
                                                                                                    ' n = 7.
                                                                                                    n = (g2a.ToString.Length - g1a.ToString.Length) * 7 : i = xx + ax + 5
                                                                                                    j = 0 : k = 0 : l = 0 : m = 0 : p = 0
                                                                                                    For d = 0 To g1a.Length - 1
                                                                                                        If g1a.Substring(d, 1) = "√" Then
                                                                                                            ' A √ in the numerator is raised with the numerator.
                                                                                                            ' Its overline starts at k, 20 px past the glyph,
                                                                                                            ' and i advances 17 px. j = 6 marks that a root was
                                                                                                            ' seen, and m = 2 shifts the denominator only in the
                                                                                                            ' other layout branch.
                                                                                                            g3.DrawString("√", fnt, Brushes.Black, i + n, yy - 12) : k = i + n + 15 + 5 : i = i + 15 + 2
                                                                                                            j = 6 : m = 2
                                                                                                        Else

                                                                                                            If g1a.Substring(d, 1) = "Æ" Then
                                                                                                                ' A ± in the numerator is stacked at -14 and -4
                                                                                                                ' around the numerator row and uses a 14 px step.
                                                                                                                g3.DrawString("+", fnt, Brushes.Black, i + n, yy - 14)
                                                                                                                g3.DrawString("-", fnt, Brushes.Black, i + n, yy - 4)
                                                                                                                i = i + 14
                                                                                                            Else
                                                                                                                If g1a.Substring(d, 1) = "^" Then
                                                                                                                    g3.DrawString("2", fntt, Brushes.Black, i + n + 4, yy - 12 + 2) : i = i + 10
                                                                                                                Else
                                                                                                                    ' Letters a–z in the numerator are drawn in fntcc 3
                                                                                                                    ' px higher than other characters. Every plain
                                                                                                                    ' character steps 14 px.
                                                                                                                    If g1a.Substring(d, 1) >= "a" And g1a.Substring(d, 1) <= "z" Then g3.DrawString(g1a.Substring(d, 1), fntcc, Brushes.Black, i + n, yy - 12 - 5 + 2) Else g3.DrawString(g1a.Substring(d, 1), fnt, Brushes.Black, i + n, yy - 12)
                                                                                                                    i = i + 14
                                                                                                                End If

                                                                                                            End If
                                                                                                        End If
                                                                                                        ' After a root, each + or - sets p to that sign's
                                                                                                        ' left edge plus 5 px, since i has already moved 14
                                                                                                        ' px past it. A later sign overwrites an earlier
                                                                                                        ' one, so the last sign wins.
                                                                                                        If j = 6 Then
                                                                                                            If g1a.Substring(d, 1) = "+" Or g1a.Substring(d, 1) = "-" Then p = i + 5 - 14
                                                                                                        End If
                                                                                                    Next d
                                                                                                    ' The root overline is drawn at yy-11 starting from
                                                                                                    ' k. Once p > 0, l is always at least 14 px beyond
                                                                                                    ' p+n, so the line ends inside the last sign after
                                                                                                    ' the root. With no such sign, it ends at l, 5 px
                                                                                                    ' past the numerator's end.
                                                                                                    If j = 6 Then
                                                                                                        l = i + n + 5
                                                                                                        If l > p + n And p > 0 Then
                                                                                                            g3.DrawLine(pen1b, k, yy - 11, p + n, yy - 11)
                                                                                                        Else
                                                                                                            g3.DrawLine(pen1b, k, yy - 11, l, yy - 11)
                                                                                                        End If
                                                                                                    End If
                                                                                                    ' The denominator is the longer part here, so it
                                                                                                    ' starts at xx+ax+5 with no centring offset and
                                                                                                    ' steps 15 px per character. Plain letters a–z are
                                                                                                    ' drawn at yy+8 in fntcc, and ^ draws a small 2 at
                                                                                                    ' yy+13.
                                                                                                    For h = 0 To g2a.Length - 1
                                                                                                        If g2a.Substring(h, 1) >= "a" And g2a.Substring(h, 1) <= "z" Then
                                                                                                            g3.DrawString(g2a.Substring(h, 1), fntcc, Brushes.Black, xx + ax + 5 + (15 * h), 23 + yy - 12 - 5 + 2)
                                                                                                        Else
                                                                                                            If g2a.Substring(h, 1) = "^" Then
                                                                                                                g3.DrawString("2", fntt, Brushes.Black, xx + ax + 5 + (15 * h), 23 + yy - 12 + 2)
                                                                                                            Else
                                                                                                                ' ß and á draw a root 4 px lower and an overline at
                                                                                                                ' yy+16. The line starts 25 px past the root's x and
                                                                                                                ' is 10 px long for ß and 25 px long for á. Setting
                                                                                                                ' dousi here lowers every later plain denominator
                                                                                                                ' character in this call to yy+15.
                                                                                                                If g2a.Substring(h, 1) = "ß" Then
                                                                                                                    g3.DrawString("√", fnt, Brushes.Black, xx + ax + 5 + (15 * h), 23 + yy - 8)
                                                                                                                    dousi = True : g3.DrawLine(pen1b, xx + ax + 15 + (15 * (h + 1)), 25 + yy - 9, xx + ax + 15 + (15 * (h + 1)) + 10, 25 + yy - 9)
                                                                                                                Else
                                                                                                                    If g2a.Substring(h, 1) = "á" Then
                                                                                                                        g3.DrawString("√", fnt, Brushes.Black, xx + ax + 5 + (15 * h), 23 + yy - 8)
                                                                                                                        dousi = True : g3.DrawLine(pen1b, xx + ax + 15 + (15 * (h + 1)), 25 + yy - 9, xx + ax + 15 + (15 * (h + 1)) + 25, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If dousi = False Then
                                                                                                                            g3.DrawString(g2a.Substring(h, 1), fnt, Brushes.Black, xx + ax + 5 + (15 * h), 23 + yy - 12)
                                                                                                                        Else
                                                                                                                            g3.DrawString(g2a.Substring(h, 1), fnt, Brushes.Black, xx + ax + 5 + (15 * h), 23 + yy - 8)
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        End If
                                                                                                    Next h
                                                                                                    ' The fraction bar is 13 px per denominator
                                                                                                    ' character plus 5, drawn at yy+13 from xx+ax+5 to
                                                                                                    ' xx+ax+f+13. For example, denominator "12" gives f
                                                                                                    ' = 31, a bar from +5 to +44, ax advancing by 43 and
                                                                                                    ' bx by 3.
                                                                                                    f = (g2a.ToString.Length * 13) + 5
                                                                                                    g3.DrawLine(pen1b, xx + ax + 5, (25 + yy - 12), xx + ax + f + 13, 25 + yy - 12)
                                                                                                    ax = ax + f + 7 + 5 : bx = bx + g2a.ToString.Length + 1
                                                                                                Else
                                                                                                    ' When the numerator is at least as long, including
                                                                                                    ' equal lengths, the denominator is the part that is
                                                                                                    ' centred, shifted by n plus m (m is 2 if the
                                                                                                    ' numerator holds a root). The numerator itself is
                                                                                                    ' drawn from i with no offset.
                                                                                                    n = (g1a.ToString.Length - g2a.ToString.Length) * 7 : i = xx + ax + 5
                                                                                                    j = 0 : k = 0 : l = 0 : m = 0 : p = 0
                                                                                                    For d = 0 To g1a.Length - 1
                                                                                                        If g1a.Substring(d, 1) = "√" Then
                                                                                                            ' Without the n offset, the overline start k is
                                                                                                            ' simply 20 px past the root glyph's x.
                                                                                                            g3.DrawString("√", fnt, Brushes.Black, i, yy - 12) : k = i + 15 + 5 : i = i + 15 + 2
                                                                                                            j = 6 : m = 2
                                                                                                        Else
                                                                                                            If g1a.Substring(d, 1) = "Æ" Then
                                                                                                                g3.DrawString("+", fnt, Brushes.Black, i, yy - 14)
                                                                                                                g3.DrawString("-", fnt, Brushes.Black, i, yy - 4)
                                                                                                                i = i + 14
                                                                                                            Else
                                                                                                                If g1a.Substring(d, 1) = "^" Then
                                                                                                                    g3.DrawString("2", fntt, Brushes.Black, i + 4, yy - 12) : i = i + 10
                                                                                                                Else
                                                                                                                    If g1a.Substring(d, 1) >= "a" And g1a.Substring(d, 1) <= "z" Then
                                                                                                                        g3.DrawString(g1a.Substring(d, 1), fntcc, Brushes.Black, i, yy - 12 - 5 + 2)
                                                                                                                    Else
                                                                                                                        g3.DrawString(g1a.Substring(d, 1), fnt, Brushes.Black, i, yy - 12)
                                                                                                                    End If
                                                                                                                    i = i + 14
                                                                                                                End If

                                                                                                            End If
                                                                                                        End If
                                                                                                        If j = 6 Then
                                                                                                            If g1a.Substring(d, 1) = "+" Or g1a.Substring(d, 1) = "-" Then p = i + 5 - 14
                                                                                                        End If
                                                                                                    Next d
                                                                                                    ' The overline follows the same rule as in the other
                                                                                                    ' layout, just without n: it ends inside the last
                                                                                                    ' sign after the root, or else 5 px past the
                                                                                                    ' numerator.
                                                                                                    If j = 6 Then
                                                                                                        l = i + 5 : If l > p And p > 0 Then
                                                                                                            g3.DrawLine(pen1b, k, yy - 11, p, yy - 11)
                                                                                                        Else
                                                                                                            g3.DrawLine(pen1b, k, yy - 11, l, yy - 11)
                                                                                                        End If
                                                                                                    End If
                                                                                                    For h = 0 To g2a.Length - 1
                                                                                                        If g2a.Substring(h, 1) >= "a" And g2a.Substring(h, 1) <= "z" Then
                                                                                                            g3.DrawString(g2a.Substring(h, 1), fntcc, Brushes.Black, xx + ax + 5 + n + m + (15 * h), 23 + yy - 12 - 5 + 2)
                                                                                                        Else
                                                                                                            If g2a.Substring(h, 1) = "^" Then
                                                                                                                g3.DrawString("2", fntt, Brushes.Black, xx + ax + 5 + n + m + (15 * h), 23 + yy - 12 + 2)
                                                                                                            Else
                                                                                                                If g2a.Substring(h, 1) = "ß" Then
                                                                                                                    g3.DrawString("√", fnt, Brushes.Black, xx + ax + 5 + n + m + (15 * h), 23 + yy - 8)
                                                                                                                    dousi = True : g3.DrawLine(pen1b, xx + ax + 15 + n + m + (15 * (h + 1)), 25 + yy - 9, xx + ax + 15 + n + m + (15 * (h + 1)) + 10, 25 + yy - 9)
                                                                                                                Else
                                                                                                                    If g2a.Substring(h, 1) = "á" Then
                                                                                                                        g3.DrawString("√", fnt, Brushes.Black, xx + ax + 5 + n + m + (15 * h), 23 + yy - 8)
                                                                                                                        dousi = True : g3.DrawLine(pen1b, xx + ax + 15 + n + m + (15 * (h + 1)), 25 + yy - 9, xx + ax + 15 + n + m + (15 * (h + 1)) + 25, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If dousi = False Then
                                                                                                                            g3.DrawString(g2a.Substring(h, 1), fnt, Brushes.Black, xx + ax + 5 + n + m + (15 * h), 23 + yy - 12)
                                                                                                                        Else
                                                                                                                            g3.DrawString(g2a.Substring(h, 1), fnt, Brushes.Black, xx + ax + 5 + n + m + (15 * h), 23 + yy - 8)
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        End If
                                                                                                    Next h
                                                                                                    ' The bar is sized by the numerator at 14 px per
                                                                                                    ' character plus 5. When a root was seen, j adds 6
                                                                                                    ' px to both the bar and the advance. For example,
                                                                                                    ' numerator "12" over denominator "5" gives n = 7,
                                                                                                    ' the denominator at xx+ax+12, f = 33, a bar from +5
                                                                                                    ' to +40, ax advancing by 40 and bx by 3.
                                                                                                    f = (g1a.ToString.Length * 14) + 5
                                                                                                    g3.DrawLine(pen1b, xx + ax + 5, (25 + yy - 12), xx + ax + f + 7 + j, 25 + yy - 12)
                                                                                                    ax = ax + f + 7 + 5 + j - 5 : bx = bx + g1a.ToString.Length + 1
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                    Else
                                                                                        ' Any other character is drawn in fnt at the cursor
                                                                                        ' on the row baseline.
                                                                                        g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + ax, yy)
                                                                                        ' When the two lengths match, the character advances
                                                                                        ' 14 px and counts 1. Otherwise it advances 28 px
                                                                                        ' (12 px for °) and counts 2 toward the wrap limit.
                                                                                        If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                                                                            ax = ax + 14 : bx = bx + 1
                                                                                        Else
                                                                                            If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                                                                                ax = ax + 12
                                                                                            Else
                                                                                                ax = ax + 28
                                                                                            End If
                                                                                            bx = bx + 2
                                                                                        End If
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            End If
            ' The wrap test runs after every pass, so a wide group can overshoot before a row
            ' breaks. For example, with su = 20 a row ends once bx reaches 40 or ax exceeds 540
            ' px.
            If bx >= su * 2 Or ax > 27 * su Then
                ' The current character is still at the front of st, so Mid(st, 2, 1) is the next
                ' one. If it is one of the four listed punctuation marks, it is drawn at the end
                ' of this row instead of starting the next row. Appending a space and removing the
                ' front character lets the loop-end Remove take the punctuation, with st's length
                ' kept.
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fnt, Brushes.Black, xx + ax, yy)
                    st = st + " " : st = st.Remove(0, 1)
                End If
                d = ax
                ' A new row moves down c px and resets both counters, and xx is unchanged.
                bx = 0 : yy = yy + c : ax = 0
            End If
            ' This removes the current character, or the closing marker a group branch left at the
            ' front.
            st = st.Remove(0, 1)
        Next n1
        ' g4 draws into bmp, so it is disposed before bmp.
        g4.Dispose()
        bmp.Dispose()
    End Sub


    ''' <summary>
    ''' Returns the least common multiple by trial division. Every i from 1 up to the larger of 200
    ''' and the smaller magnitude is tried, and the last i dividing both is kept. For example, 12
    ''' and 18 give cc = 6, then 2 and 3, and the result is 36. With -4 and 6 the result is -12.
    ''' With 0 and 5, cc is 5 and the result is 0.
    ''' </summary>
    Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer   ' 最小公倍数
        Dim cc As Integer, s As Integer
        ' cc is the largest common divisor. cc is never 0, because 1 divides everything.
        For i = 1 To Math.Max(200, Math.Min(Math.Abs(aa), Math.Abs(bb)))
            If aa Mod i = 0 And bb Mod i = 0 Then cc = i
        Next
        ' cc divides both numbers exactly, so the Double produced by / converts back to the same
        ' Integer with no rounding.
        aa = aa / cc
        bb = bb / cc
        ' (a/g)·(b/g)·g equals a·b/g. If the product leaves the Integer range, default overflow
        ' checking raises an OverflowException.
        s = aa * bb * cc
        Return s
    End Function
End Class
