' Draws a marked-up mathematical string at a given position, one character per loop pass, and also
' provides a least-common-multiple helper. Gyou23 reads the first character of st and picks a
' drawing rule for it: plain letters, superscripts, stretched brackets, radicals, fractions or
' other delimited segments. It then advances a horizontal pen offset and removes that character.
' Multi-character segments are cut out whole and replaced by trailing spaces, so the fixed pass
' count still has characters to consume. All drawing goes through the form's shared g3 with the
' form's fonts and pen, and the line wraps 40 px down once a width limit derived from su is
' reached.
Partial Public Class Form41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xx and yy give the start point and st is consumed as it is drawn. su sets the wrap limit: a
    ''' line breaks once its unit count reaches 2*su or its pixel offset passes 27*su, so su = 10
    ''' wraps at 20 units or beyond 270 px.
    ''' </summary>
    Public Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' i is the pixel offset from xx within the current line, i1 counts width units on that
        ' line, and i2 is the line height added to yy on each wrap.
        Dim i, i1, i2, i3, i4, i5, j1, j2, o1, o2, o3, o4, su1 As Integer
        Dim st2, st3, st4, st5 As String
        ' Scratch bitmap used only by the bracket branches; it is reused and cleared before each
        ' glyph.
        Dim img As New Bitmap(50, 100)
        Dim g2 As Graphics = Graphics.FromImage(img)
        i2 = 40
        ' Shifts the baseline down 12 px, so that superscripts and numerators drawn at yy - 12
        ' land at or below the caller's yy.
        yy = 12 + yy
        i = 0
        i1 = 0
        ' Stays set for the rest of the call. The Þ and Ý markers set it, and so do the root
        ' markers inside denominators; while it is True, plain denominator characters are drawn 4
        ' px lower.
        Dim over_bar As Boolean

        ' st.Length is read once here. Every pass removes exactly one leading character at the end
        ' of the loop, so any branch that swallows extra characters must append the same number of
        ' spaces, or st runs empty and Remove raises.
        For j = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then ' 文字大
                over_bar = True
            ElseIf Strings.Left(st, 1) = "Ý" Then ' 文字中
                over_bar = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, j) < "{" Then 'a,b,c文字
                ' Lowercase letters use fntcc and are raised 4 px; m and w advance 22 px, other
                ' letters 15 px, and each counts one unit.
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + i, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i = i + 22
                Else
                    i = i + 15
                End If
                i1 = i1 + 1
            ElseIf Strings.Left(st, 1) = "$" Then 'a,b,cの式
                ' Delimited segment: the opener is dropped, the closer is found, and the text
                ' between them is taken as st3. That text is removed and replaced by spaces,
                ' leaving the closer for the final Remove. For example, "$ab$y" becomes "y"
                ' followed by seven spaces, and the remaining passes draw y and then blanks.
                st = st.Remove(0, 1) & "   "
                ' A segment without a closing marker makes IndexOf return -1, and Strings.Left
                ' then raises an exception.
                i4 = st.IndexOf("$")
                st3 = Strings.Left(st, i4)
                st4 = ""
                For j2 = 1 To st3.Length + 2
                    st4 = st4 & " "
                Next
                st = st.Remove(0, i4) & st4
                g3.DrawString(st3, fnti, Brushes.Black, xx + i + 3, yy)
                ' Each character of the segment advances 32 px and one unit.
                i = i + st3.Length * 32
                i1 = i1 + st3.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then '2乗
                g3.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                i1 = i1 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '3乗   
                g3.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                i1 = i1 + 1
            ElseIf Strings.Left(st, 1) = "~" Then '3乗
                g3.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                i1 = i1 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then '4乗
                g3.DrawString("4", fntt, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                i1 = i1 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then '(
                ' The bitmap is repainted white because it still holds the previous bracket glyph.
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("(", fnt, Brushes.Black, -7, 0)
                ' The 50x100 glyph is stretched into a 50x200 target, which doubles the bracket's
                ' height; the -7 and -4 draw offsets place the opening and closing glyphs inside
                ' that image.
                g3.DrawImage(img, xx + i + 5, yy - 12, 50, 200)
                i = i + 14 - 3
                i1 = i1 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then ')
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(img, xx + i + 3, yy - 12, 50, 200)
                i = i + 14 - 5 + 3
                i1 = i1 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then '{
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(img, xx + i + 5, yy - 12, 50, 200)
                i = i + 14 - 3
                i1 = i1 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then '}
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(img, xx + i + 3, yy - 12, 50, 200)
                i = i + 14 - 5 + 3
                i1 = i1 + 1
            ElseIf Strings.Left(st, 1) = "&" Then 'ルートなし
                st = st.Remove(0, 1) & "   "
                i4 = st.IndexOf("&")
                st3 = Strings.Left(st, i4)
                st4 = ""
                For j2 = 1 To st3.Length + 2
                    st4 = st4 & " "
                Next
                st = st.Remove(0, i4) & st4
                ' Draws the root sign; o1 then records where the overbar starts, just after the
                ' sign.
                g3.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)
                i = i + 22
                o1 = i
                ' Walks the radicand one character at a time with its own rules. Only ^ becomes a
                ' superscript; characters from "(" up to digits advance 14 px, and any other
                ' non-letter advances 28 px.
                For j2 = 1 To st3.Length
                    If Strings.Left(st3, 1) >= "a" And Strings.Left(st3, j) < "{" Then 'a,b,c文字
                        g3.DrawString(Strings.Left(st3, 1), fntcc, Brushes.Black, xx + i, yy - 6 + 2)
                        If Strings.Left(st3, 1) = "m" Or Strings.Left(st3, 1) = "w" Then
                            i = i + 22
                        Else
                            i = i + 15
                        End If
                        i1 = i1 + 1
                    ElseIf Strings.Left(st3, 1) = "^" Then     '2乗
                        g3.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy)
                        i = i + 12
                        i1 = i1 + 1
                    Else
                        g3.DrawString(Strings.Left(st3, 1), fnt, Brushes.Black, xx + i, yy)
                        If Strings.Left(st3, 1) >= "(" And Strings.Left(st3, j) < ":" Then
                            i = i + 14
                            i1 = i1 + 1
                        Else
                            i = i + 14 + 14
                            i1 = i1 + 1
                        End If
                    End If
                    st3 = st3.Remove(0, 1)
                Next
                ' The overbar spans from just after the root sign to the current pen offset, 1 px
                ' below the baseline.
                g3.DrawLine(pen1b, xx + o1, yy + 1, xx + i, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then '()中央寄せ
                st = st.Remove(0, 1) & "   "
                i4 = st.IndexOf("@")
                st3 = Strings.Left(st, i4)
                st4 = ""
                For j2 = 1 To st3.Length + 2
                    st4 = st4 & " "
                Next
                st = st.Remove(0, i4) & st4
                g3.DrawString(st3, fnt, Brushes.Black, xx + i + 3, yy)
                ' Centred segment text advances 16 px per character.
                i = i + st3.Length * 16
                i1 = i1 + st3.Length
            ElseIf Strings.Left(st, 1) = "¢" Then 'å→
                st = st.Remove(0, 1) & "   "
                i4 = st.IndexOf("¢")
                st3 = Strings.Left(st, i4)
                st4 = ""
                For j2 = 1 To st3.Length + 2
                    st4 = st4 & " "
                Next
                st = st.Remove(0, i4) & st4
                g3.DrawString(st3, fnt, Brushes.Black, xx + i + 3, yy)
                ' The arc above the text is 24 px wide for a two-character segment and 36 px wide
                ' otherwise; it is drawn from 185° through 170°, so it forms a top cap.
                If st3.Length = 2 Then
                    g3.DrawArc(pen1b, xx + i + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + i + 8, yy - 2, 36, 10, 185, 170)
                End If
                i = i + st3.Length * 16
                i1 = i1 + st3.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then '+-
                g3.DrawString("+", fnt, Brushes.Black, xx + i + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + i + 3, yy + 8)
                i = i + 17
                i1 = i1 + 1
            ElseIf Strings.Left(st, 1) = "^" Then     '2乗
                g3.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                i1 = i1 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then '2乗   
                g3.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                i1 = i1 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '3乗   
                g3.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                i1 = i1 + 1
            ElseIf Strings.Left(st, 1) = "#" Then '/の式
                ' Fraction layout "#num/den#": the numerator goes into st2, the denominator into
                ' st3, and long runs of spaces replace what was cut. For "#1/23#rest", st2 is "1"
                ' and st3 is "23", and the closing # is removed at the end of the pass.
                st = st.Remove(0, 1) & "  "
                i4 = st.IndexOf("/")
                st2 = Strings.Left(st, i4)
                st = st.Remove(0, i4 + 1) & "                                       　  "
                i4 = st.IndexOf("#")
                st3 = Strings.Left(st, i4)
                st = st.Remove(0, i4) & "                                    　 "
                i = i + 2
                ' A zero numerator is drawn as a single 0, and the denominator is ignored.
                If st2 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + i, yy)
                    i = i + 15
                    i1 = i1 + 1
                ElseIf st3 = "1" Then
                    g3.DrawString(st2, fnt, Brushes.Black, xx + i, yy)
                    i = i + st2.Length * 15
                    i1 = i1 + st2.ToString.Length
                ElseIf st2.ToString.Length < st3.ToString.Length Then
                    ' A shorter numerator is shifted right by 7 px per missing character; with "1"
                    ' over "23", j1 = 7, which centres the single digit.
                    j1 = (st3.ToString.Length - st2.ToString.Length) * 7 '下分数の開始位置決定
                    ' i4 tracks the numerator pen position without j1, so j1 is added at every
                    ' draw call in this branch.
                    i4 = xx + i + 5 '上分数の開始位置決定
                    o1 = 0
                    o2 = 0
                    i5 = 0
                    o3 = 0
                    o4 = 0
                    For j2 = 0 To st2.Length - 1
                        ' A root in the numerator sets three values. o2 is the overbar start, o1 =
                        ' 6 flags the root and later widens the fraction bar, and o3 = 2 is a 2 px
                        ' shift applied to the denominator only in the longer-numerator branch.
                        If st2.Substring(j2, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, i4 + j1, yy - 12)
                            o2 = i4 + j1 + 15 + 5
                            i4 = i4 + 15 + 2
                            o1 = 6
                            o3 = 2
                        ElseIf st2.Substring(j2, 1) = "Æ" Then '+-
                            g3.DrawString("+", fnt, Brushes.Black, i4 + j1, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, i4 + j1, yy - 4)
                            i4 = i4 + 14
                        ElseIf st2.Substring(j2, 1) = "^" Then     '2乗
                            g3.DrawString("2", fntt, Brushes.Black, i4 + j1 + 4, yy - 12 + 2)
                            i4 = i4 + 10
                        ElseIf st2.Substring(j2, 1) >= "a" And st2.Substring(j2, 1) <= "z" Then     'a,b
                            g3.DrawString(st2.Substring(j2, 1), fntcc, Brushes.Black, i4 + j1, yy - 12 - 5 + 2)
                            i4 = i4 + 14
                        Else
                            g3.DrawString(st2.Substring(j2, 1), fnt, Brushes.Black, i4 + j1, yy - 12)
                            i4 = i4 + 14
                        End If
                        ' After a root, each + or - records o4 at that sign's left edge plus 5, so
                        ' the overbar stops before the last such sign.
                        If o1 = 6 Then
                            If st2.Substring(j2, 1) = "+" Or st2.Substring(j2, 1) = "-" Then
                                o4 = i4 + 5 - 14
                            End If
                        End If
                    Next
                    ' The overbar ends at o4 when a sign was seen before the numerator's end;
                    ' otherwise it runs to the end of the numerator plus 5 px.
                    If o1 = 6 Then
                        i5 = i4 + j1 + 5
                        If i5 > o4 + j1 And o4 > 0 Then
                            g3.DrawLine(pen1b, o2, yy - 11, o4 + j1, yy - 11)
                        Else
                            g3.DrawLine(pen1b, o2, yy - 11, i5, yy - 11)
                        End If
                    End If

                    ' The denominator row sits 23 px below the numerator row, and each character
                    ' occupies a fixed 15 px cell.
                    For j2 = 0 To st3.Length - 1
                        If st3.Substring(j2, 1) >= "a" And st3.Substring(j2, 1) <= "z" Then     'a,b
                            g3.DrawString(st3.Substring(j2, 1), fntcc, Brushes.Black, xx + i + 5 + 15 * j2, 23 + yy - 12 - 5 + 2)
                        ElseIf st3.Substring(j2, 1) = "^" Then '2乗
                            g3.DrawString("2", fntt, Brushes.Black, xx + i + 5 + 15 * j2, 23 + yy - 12 + 2)
                        ElseIf st3.Substring(j2, 1) = "ß" Then '√
                            g3.DrawString("√", fnt, Brushes.Black, xx + i + 5 + 15 * j2, 23 + yy - 8)
                            over_bar = True
                            g3.DrawLine(pen1b, xx + i + 15 + 15 * (j2 + 1), 25 + yy - 9, xx + i + 15 + 15 * (j2 + 1) + 10, 25 + yy - 9)
                        ElseIf st3.Substring(j2, 1) = "á" Then 'over_bar
                            g3.DrawString("√", fnt, Brushes.Black, xx + i + 5 + 15 * j2, 23 + yy - 8)
                            over_bar = True
                            g3.DrawLine(pen1b, xx + i + 15 + 15 * (j2 + 1), 25 + yy - 9, xx + i + 15 + 15 * (j2 + 1) + 25, 25 + yy - 9)
                        Else
                            If over_bar = False Then
                                g3.DrawString(st3.Substring(j2, 1), fnt, Brushes.Black, xx + i + 5 + 15 * j2, 23 + yy - 12)
                            Else
                                g3.DrawString(st3.Substring(j2, 1), fnt, Brushes.Black, xx + i + 5 + 15 * j2, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' The bar length follows the denominator: with st3 "23", j2 = 31, the bar runs
                    ' from xx+i+5 to xx+i+44, and i advances by 43.
                    j2 = st3.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + j2 + 5 + 8, 25 + yy - 12)
                    i = i + j2 + 7 + 5
                    i1 = i1 + st3.ToString.Length + 1
                Else
                    ' Here the numerator is at least as long, so the denominator is the part
                    ' shifted right by 7 px per character of difference.
                    j1 = (st2.ToString.Length - st3.ToString.Length) * 7 '下分数の開始位置決定
                    i4 = xx + i + 5 '上分数の開始位置決定
                    o1 = 0
                    o2 = 0
                    i5 = 0
                    o3 = 0
                    o4 = 0
                    For j2 = 0 To st2.Length - 1
                        If st2.Substring(j2, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, i4, yy - 12)
                            o2 = i4 + 15 + 5
                            i4 = i4 + 15 + 2
                            o1 = 6
                            o3 = 2
                        ElseIf st2.Substring(j2, 1) = "Æ" Then '+-
                            g3.DrawString("+", fnt, Brushes.Black, i4, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, i4, yy - 4)
                            i4 = i4 + 14
                        ElseIf st2.Substring(j2, 1) = "^" Then     '2乗
                            g3.DrawString("2", fntt, Brushes.Black, i4 + 4, yy - 12)
                            i4 = i4 + 10
                        ElseIf st2.Substring(j2, 1) >= "a" And st2.Substring(j2, 1) <= "z" Then     'a,b
                            g3.DrawString(st2.Substring(j2, 1), fntcc, Brushes.Black, i4, yy - 12 - 5 + 2)
                            i4 = i4 + 14
                        Else
                            g3.DrawString(st2.Substring(j2, 1), fnt, Brushes.Black, i4, yy - 12)
                            i4 = i4 + 14
                        End If
                        If o1 = 6 Then
                            If st2.Substring(j2, 1) = "+" Or st2.Substring(j2, 1) = "-" Then
                                o4 = i4 + 5 - 14
                            End If
                        End If
                    Next
                    If o1 = 6 Then
                        i5 = i4 + 5
                        If i5 > o4 And o4 > 0 Then
                            g3.DrawLine(pen1b, o2, yy - 11, o4, yy - 11)
                        Else
                            g3.DrawLine(pen1b, o2, yy - 11, i5, yy - 11)
                        End If
                    End If
                    ' The denominator cells are offset by j1, plus o3 when the numerator held a
                    ' root.
                    For j2 = 0 To st3.Length - 1
                        If st3.Substring(j2, 1) >= "a" And st3.Substring(j2, 1) <= "z" Then     'a,b
                            g3.DrawString(st3.Substring(j2, 1), fntcc, Brushes.Black, xx + i + 5 + j1 + o3 + 15 * j2, 23 + yy - 12 - 5 + 2)
                        ElseIf st3.Substring(j2, 1) = "^" Then '2乗
                            g3.DrawString("2", fntt, Brushes.Black, xx + i + 5 + j1 + o3 + 15 * j2, 23 + yy - 12 + 2)
                        ElseIf st3.Substring(j2, 1) = "ß" Then '√
                            g3.DrawString("√", fnt, Brushes.Black, xx + i + 5 + j1 + o3 + 15 * j2, 23 + yy - 8)
                            over_bar = True
                            g3.DrawLine(pen1b, xx + i + 15 + j1 + o3 + 15 * (j2 + 1), 25 + yy - 9, xx + i + 15 + j1 + o3 + 15 * (j2 + 1) + 10, 25 + yy - 9)
                        ElseIf st3.Substring(j2, 1) = "á" Then 'over_bar
                            g3.DrawString("√", fnt, Brushes.Black, xx + i + 5 + j1 + o3 + 15 * j2, 23 + yy - 8)
                            over_bar = True
                            g3.DrawLine(pen1b, xx + i + 15 + j1 + o3 + 15 * (j2 + 1), 25 + yy - 9, xx + i + 15 + j1 + o3 + 15 * (j2 + 1) + 25, 25 + yy - 9)

                        Else
                            If over_bar = False Then
                                g3.DrawString(st3.Substring(j2, 1), fnt, Brushes.Black, xx + i + 5 + j1 + o3 + 15 * j2, 23 + yy - 12)

                            Else
                                g3.DrawString(st3.Substring(j2, 1), fnt, Brushes.Black, xx + i + 5 + j1 + o3 + 15 * j2, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' With a numerator of "12" and no root, j2 = 33, the bar ends at xx+i+40, and
                    ' i advances by 40; a root adds 6 px to both.
                    j2 = st2.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + j2 + 7 + o1, 25 + yy - 12)
                    i = i + j2 + 7 + 5 + o1 - 5
                    i1 = i1 + st2.ToString.Length + 1
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + i, yy)
                ' A character whose Length equals its LenB counts as one unit and advances 14 px;
                ' any other character counts as two units.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    i = i + 14
                    i1 = i1 + 1
                Else
                    ' ° advances only 12 px, but it still counts two units.
                    If Strings.Left(st, 1) = "°" Then
                        i = i + 12
                    Else
                        i = i + 28
                    End If
                    i1 = i1 + 2
                End If
            End If
            ' Wrap test, applied after every character; i3 keeps the width of the line just
            ' finished.
            If i1 >= su * 2 Or i > 27 * su Then
                ' Closing punctuation that would begin the next line is drawn at the end of this
                ' one instead.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + i, yy)
                    ' The punctuation is consumed here as well as the current character, so one
                    ' space is appended to keep the pass count covered.
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                i3 = i
                i1 = 0
                yy = yy + i2
                i = 0
            End If
            ' Consumes the character handled in this pass; for segments this is the closing
            ' marker.
            st = st.Remove(0, 1)
        Next
        ' Only the scratch bitmap and its graphics object are released; g3 is left as it is.
        g2.Dispose()
        img.Dispose()
    End Sub

    Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer  '最小公倍数を求める関数
        Dim i, j As Integer
        ' j ends as the largest common divisor.
        For i = 1 To Math.Max(200, Math.Min(Math.Abs(aa), Math.Abs(bb)))
            ' Any nonzero input pair has its greatest common divisor within the loop bound. When
            ' both inputs are 0, every i divides them, so j ends at 200.
            If aa Mod i = 0 And bb Mod i = 0 Then
                j = i
            End If
        Next

        ' j divides both values exactly, so each division has no remainder; with 4 and 6, j = 2,
        ' the values become 2 and 3, and the result is 2*3*2 = 12.
        aa = aa / j
        bb = bb / j
        ' The result equals aa*bb/j; it is 0 when either input is 0, and negative when exactly one
        ' input is negative.
        Smallbai = aa * bb * j
    End Function

End Class
