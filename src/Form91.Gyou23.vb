' Draws a line of marked-up mathematical text onto the shared g3 surface, and provides a
' least-common-multiple helper. Gyou23 walks the string one position per loop pass and dispatches
' on the front character. Plain characters are drawn in fnt and lowercase letters in fntcc, while
' marker characters select superscripts, tall brackets, roots, arcs, plus-minus signs or stacked
' fractions. Each branch advances the pen offset k and the width counter j, and every pass ends by
' removing the front character; branches that consume a delimited run pad the string with spaces
' so the fixed pass count stays in range. When j or k passes the limit set by su, drawing resumes
' 40 pixels lower at the left edge xx, and Smallbai is not used by the drawing code.
Partial Public Class Form91
    Inherits Form

    '23行目呼び出し
    Sub Gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim i, j, k, ox, sl, oya, shita, ksl, tatesu, base, tt, dd, d1, tatesu2 As Integer
        Dim stt As String
        Dim ccc As Boolean
        Dim q, w, t1, t2 As String
        ' Scratch bitmap for bracket glyphs: a bracket is drawn here at normal size, then copied
        ' onto g3 stretched to twice its height, giving a tall bracket that spans a fraction.
        Dim bit As New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(bit)
        ' Line pitch in pixels, added to yy at each wrap.
        dd = 40
        ' The caller's y is moved down by 12, and every offset below is relative to this baseline:
        ' fraction numerators sit 12 above it and denominators 11 below it.
        yy = 12 + yy

        k = 0
        j = 0

        Dim count3 As Integer
        count3 = st.Length
        ' The pass count is fixed from the starting length, and one character is consumed at the
        ' end of each pass. Branches that eat a whole run append spaces, so later passes read
        ' padding instead of an empty string.
        For i = 1 To count3
            stt = Microsoft.VisualBasic.Left(st, 1)
            ' Þ and Ý switch ccc on and off. ccc only matters in a fraction denominator, where it
            ' lowers ordinary characters by 4 px, from yy + 11 to yy + 15.
            If stt = "Þ" Then
                ccc = True
            ElseIf stt = "Ý" Then
                ccc = False
            ElseIf stt >= "a" And Microsoft.VisualBasic.Left(st, i) < "{" Then
                ' Lowercase letters use fntcc, drawn 4 px above the baseline. The letters m and w
                ' take a 22 px step, and other letters take 15 px.
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + k, yy - 6 + 2)
                If stt = "m" Or stt = "w" Then
                    k = k + 22
                Else
                    k = k + 15
                End If
                j = j + 1
            ElseIf stt = "$" Then
                ' Delimited run $text$: after the opening marker is dropped, the text up to the
                ' closing marker is cut out and the string is padded by its length plus two. For
                ' $ab$c, the string becomes $c followed by spaces, and the removal at the loop end
                ' then drops the closing $.
                st = st.Remove(0, 1) & "   "
                base = st.IndexOf("$")
                t2 = Microsoft.VisualBasic.Left(st, base)
                t1 = ""
                For i2 = 1 To t2.Length + 2
                    t1 = t1 & " "
                Next
                st = st.Remove(0, base) & t1

                g3.DrawString(t2, fnti, Brushes.Black, xx + k + 3, yy)
                ' Runs drawn in fnti reserve 32 px per character.
                k = k + t2.Length * 32
                j = j + t2.Length

            ElseIf stt = "Ò" Then
                ' Ò and Ó draw a 2 or 3 in fntt, raised 12 px above the baseline. The markers ~, ¡
                ' and ^ draw their digit at the baseline.
                g3.DrawString("2", fntt, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                j = j + 1
            ElseIf stt = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                j = j + 1
            ElseIf stt = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + k + 3, yy)
                k = k + 12
                j = j + 1
            ElseIf stt = "¡" Then
                g3.DrawString("4", fntt, Brushes.Black, xx + k + 3, yy)
                k = k + 12
                j = j + 1
            ElseIf stt = "Í" Then
                ' Clearing the scratch bitmap to white before each use keeps an earlier bracket
                ' from showing through.
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("(", fnt, Brushes.Black, -7, 0)
                ' Drawing the 50x100 bitmap into a 50x200 rectangle doubles its height. It starts
                ' 12 px above the baseline, so the bracket covers both the numerator and the
                ' denominator rows.
                g3.DrawImage(bit, xx + k + 5, yy - 12, 50, 200)

                k = k + 11
                j = j + 1

            ElseIf stt = "Ì" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bit, xx + k + 3, yy - 12, 50, 200)
                k = k + 14 - 5 + 3
                j = j + 1
            ElseIf stt = "Ú" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bit, xx + k + 5, yy - 12, 50, 200)
                k = k + 11
                j = j + 1
            ElseIf stt = "Ù" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bit, xx + k + 3, yy - 12, 50, 200)
                k = k + 14 - 5 + 3
                j = j + 1
            ElseIf stt = "&" Then
                ' Root run &text&: the text is extracted the same way as in the $ run, then drawn
                ' as a √ followed by the text, one character at a time.
                st = st.Remove(0, 1) & "   "
                base = st.IndexOf("&")
                t2 = Microsoft.VisualBasic.Left(st, base)
                t1 = ""
                For i2 = 1 To t2.Length + 2
                    t1 = t1 & " "
                Next
                st = st.Remove(0, base) & t1
                g3.DrawString("√", fnt, Brushes.Black, xx + k + 3, yy)
                k = k + 22
                ' ox remembers where the radicand begins, so the overline can span from there to
                ' the final k.
                ox = k
                For i2 = 1 To t2.Length
                    stt = Microsoft.VisualBasic.Left(t2, 1)
                    If stt >= "a" And Microsoft.VisualBasic.Left(t2, i) < "{" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(t2, 1), fntcc, Brushes.Black, xx + k, yy - 6 + 2)
                        If Microsoft.VisualBasic.Left(t2, 1) = "m" Or Microsoft.VisualBasic.Left(t2, 1) = "w" Then
                            k = k + 22
                        Else
                            k = k + 15
                        End If
                        j = j + 1
                    ElseIf stt = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + k + 3, yy)
                        k = k + 12
                        j = j + 1
                    Else


                        g3.DrawString(Microsoft.VisualBasic.Left(t2, 1), fnt, Brushes.Black, xx + k, yy)
                        ' This test picks the narrow 14 px step; otherwise the step is 28 px. Both
                        ' cases count as one unit of j.
                        If Microsoft.VisualBasic.Left(t2, 1) >= "(" And Microsoft.VisualBasic.Left(t2, i) < ":" Then
                            k = k + 14
                            j = j + 1
                        Else
                            k = k + 28
                            j = j + 1
                        End If
                    End If
                    ' Dropping the drawn character keeps Left(t2, 1) pointing at the next
                    ' character.
                    t2 = t2.Remove(0, 1)
                Next
                ' The overline sits 1 px below the baseline and runs from the start of the
                ' radicand to the pen position after it.
                g3.DrawLine(pen1b, xx + ox, yy + 1, xx + k, yy + 1)
            ElseIf stt = "@" Then
                st = st.Remove(0, 1) & "   "
                base = st.IndexOf("@")
                t2 = Microsoft.VisualBasic.Left(st, base)
                t1 = ""
                For i2 = 1 To t2.Length + 2
                    t1 = t1 & " "
                Next
                st = st.Remove(0, base) & t1
                ' The run @text@ is drawn in one call with fnt and reserves 16 px per character.
                g3.DrawString(t2, fnt, Brushes.Black, xx + k + 3, yy)
                k = k + t2.Length * 16
                j = j + t2.Length
            ElseIf stt = "¢" Then
                st = st.Remove(0, 1) & "   "
                base = st.IndexOf("¢")
                t2 = Microsoft.VisualBasic.Left(st, base)
                t1 = ""
                For i2 = 1 To t2.Length + 2
                    t1 = t1 & " "
                Next
                st = st.Remove(0, base) & t1

                g3.DrawString(t2, fnt, Brushes.Black, xx + k + 3, yy)
                If t2.Length = 2 Then
                    ' The arc sweeps from 185° through 355°, the upper part of its ellipse, so it
                    ' curves over the text. It is 24 px wide for a two-character run and 36 px
                    ' otherwise.
                    g3.DrawArc(pen1b, xx + k + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + k + 8, yy - 2, 36, 10, 185, 170)
                End If


                k = k + t2.Length * 16
                j = j + t2.Length
            ElseIf stt = "Æ" Then
                ' Æ stacks + over - to form a plus-minus sign.
                g3.DrawString("+", fnt, Brushes.Black, xx + k + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + k + 3, yy + 8)
                k = k + 17
                j = j + 1
            ElseIf stt = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + k + 3, yy)
                k = k + 12
                j = j + 1
            ElseIf stt = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                j = j + 1
            ElseIf stt = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + k + 3, yy - 12)
                k = k + 12
                j = j + 1
            ElseIf stt = "#" Then
                '通分 #
                st = st.Remove(0, 1) & "  "
                base = st.IndexOf("/")
                q = Microsoft.VisualBasic.Left(st, base)
                st = st.Remove(0, base + 1) & "                                       　  "

                base = st.IndexOf("#")
                w = Microsoft.VisualBasic.Left(st, base)
                st = st.Remove(0, base) & "                                    　 "
                k = k + 2
                ' A numerator of 0 is drawn as a lone 0, and a denominator of 1 as the numerator
                ' alone, so neither case gets a bar.
                If q = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + k, yy)
                    k = k + 15
                    j = j + 1
                ElseIf w = "1" Then
                    g3.DrawString(q, fnt, Brushes.Black, xx + k, yy)
                    k = k + q.Length * 15
                    j = j + q.ToString.Length

                ElseIf q.ToString.Length < w.ToString.Length Then
                    ' Numerator shorter than denominator: ksl shifts the numerator right by 7 px
                    ' per missing character, centring it over the wider denominator. For q = 1 and
                    ' w = 123, ksl is 14.
                    ksl = (w.ToString.Length - q.ToString.Length) * 7

                    oya = xx + k + 5
                    shita = 0
                    sl = 0
                    tatesu2 = 0
                    tt = 0
                    tatesu = 0

                    For ty = 0 To q.Length - 1
                        ' A √ in the numerator sets shita to 6 as a flag and records in sl where
                        ' its overline begins. It also sets tatesu2, an extra 2 px shift used only
                        ' when the numerator is the longer part.
                        If q.Substring(ty, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, oya + ksl, yy - 12)
                            sl = oya + ksl + 15 + 5
                            oya = oya + 15 + 2
                            shita = 6
                            tatesu2 = 2
                        ElseIf q.Substring(ty, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, oya + ksl, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, oya + ksl, yy - 4)
                            oya = oya + 14
                        ElseIf q.Substring(ty, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, oya + ksl + 4, yy - 12 + 2)
                            oya = oya + 10
                        ElseIf q.Substring(ty, 1) >= "a" And q.Substring(ty, 1) <= "z" Then
                            g3.DrawString(q.Substring(ty, 1), fntcc, Brushes.Black, oya + ksl, yy - 12 - 5 + 2)
                            oya = oya + 14
                        Else
                            g3.DrawString(q.Substring(ty, 1), fnt, Brushes.Black, oya + ksl, yy - 12)
                            oya = oya + 14
                        End If
                        ' Once a root has started, each + or - records in tatesu a point 5 px past
                        ' where that sign began. This lets the overline stop at the last sign
                        ' instead of covering the whole numerator.
                        If shita = 6 Then
                            If q.Substring(ty, 1) = "+" Or q.Substring(ty, 1) = "-" Then
                                tatesu = oya + 5 - 14
                            End If
                        End If

                    Next
                    ' The overline runs from sl to that sign position. When no sign followed the
                    ' root, it runs to tt, 5 px past the end of the numerator.
                    If shita = 6 Then
                        tt = oya + ksl + 5
                        If tt > tatesu + ksl And tatesu > 0 Then
                            g3.DrawLine(pen1b, sl, yy - 11, tatesu + ksl, yy - 11)
                        Else
                            g3.DrawLine(pen1b, sl, yy - 11, tt, yy - 11)
                        End If
                    End If
                    ' Denominator characters sit on a 15 px grid, on a row 23 px below the
                    ' numerator row.
                    For j1 = 0 To w.Length - 1
                        If w.Substring(j1, 1) >= "a" And w.Substring(j1, 1) <= "z" Then
                            g3.DrawString(w.Substring(j1, 1), fntcc, Brushes.Black, xx + k + 5 + 15 * j1, 23 + yy - 12 - 5 + 2)
                        ElseIf w.Substring(j1, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + k + 5 + 15 * j1, 23 + yy - 12 + 2)
                        ElseIf w.Substring(j1, 1) = "ß" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + k + 5 + 15 * j1, 23 + yy - 8)
                            ccc = True
                            g3.DrawLine(pen1b, xx + k + 15 + 15 * (j1 + 1), 25 + yy - 9, xx + k + 15 + 15 * (j1 + 1) + 10, 25 + yy - 9)
                        ElseIf w.Substring(j1, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + k + 5 + 15 * j1, 23 + yy - 8)
                            ccc = True
                            g3.DrawLine(pen1b, xx + k + 15 + 15 * (j1 + 1), 25 + yy - 9, xx + k + 15 + 15 * (j1 + 1) + 25, 25 + yy - 9)
                        ElseIf ccc = False Then
                            g3.DrawString(w.Substring(j1, 1), fnt, Brushes.Black, xx + k + 5 + 15 * j1, 23 + yy - 12)
                        Else
                            g3.DrawString(w.Substring(j1, 1), fnt, Brushes.Black, xx + k + 5 + 15 * j1, 23 + yy - 8)
                        End If
                    Next
                    ' The bar width follows the denominator at 13 px per character plus 5. For w =
                    ' 12 this gives 31, so the bar runs from xx+k+5 to xx+k+44, k moves by 43, and
                    ' j counts the denominator length plus one.
                    tatesu = w.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + k + 5, 25 + yy - 12, xx + k + tatesu + 13, 25 + yy - 12)
                    k = k + tatesu + 7 + 5
                    j = j + w.ToString.Length + 1
                Else


                    ' Numerator at least as long as the denominator: ksl now shifts the
                    ' denominator instead, plus tatesu2 when the numerator holds a root.
                    ksl = (q.ToString.Length - w.ToString.Length) * 7

                    oya = xx + k + 5
                    shita = 0
                    sl = 0
                    tatesu2 = 0
                    tt = 0
                    tatesu = 0
                    For ty = 0 To q.Length - 1
                        If q.Substring(ty, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, oya, yy - 12)
                            sl = oya + 15 + 5
                            oya = oya + 15 + 2
                            shita = 6
                            tatesu2 = 2
                        ElseIf q.Substring(ty, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, oya, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, oya, yy - 4)
                            oya = oya + 14
                        ElseIf q.Substring(ty, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, oya + 4, yy - 12)
                            oya = oya + 10
                        ElseIf q.Substring(ty, 1) >= "a" And q.Substring(ty, 1) <= "z" Then
                            g3.DrawString(q.Substring(ty, 1), fntcc, Brushes.Black, oya, yy - 12 - 5 + 2)
                            oya = oya + 14
                        Else
                            g3.DrawString(q.Substring(ty, 1), fnt, Brushes.Black, oya, yy - 12)
                            oya = oya + 14
                        End If
                        If shita = 6 Then
                            If q.Substring(ty, 1) = "+" Or q.Substring(ty, 1) = "-" Then
                                tatesu = oya + 5 - 14
                            End If
                        End If
                    Next
                    If shita = 6 Then
                        tt = oya + 5
                        If tt > tatesu And tatesu > 0 Then
                            g3.DrawLine(pen1b, sl, yy - 11, tatesu, yy - 11)
                        Else
                            g3.DrawLine(pen1b, sl, yy - 11, tt, yy - 11)
                        End If

                    End If

                    For j1 = 0 To w.Length - 1
                        If w.Substring(j1, 1) >= "a" And w.Substring(j1, 1) <= "z" Then
                            g3.DrawString(w.Substring(j1, 1), fntcc, Brushes.Black, xx + k + 5 + ksl + tatesu2 + 15 * j1, 23 + yy - 12 - 5 + 2)
                        ElseIf w.Substring(j1, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + k + 5 + ksl + tatesu2 + 15 * j1, 23 + yy - 12 + 2)
                        ElseIf w.Substring(j1, 1) = "ß" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + k + 5 + ksl + tatesu2 + 15 * j1, 23 + yy - 8)
                            ccc = True
                            g3.DrawLine(pen1b, xx + k + 15 + ksl + tatesu2 + 15 * (j1 + 1), 25 + yy - 9, xx + k + 15 + ksl + tatesu2 + 15 * (j1 + 1) + 10, 25 + yy - 9)
                        ElseIf w.Substring(j1, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + k + 5 + ksl + tatesu2 + 15 * j1, 23 + yy - 8)
                            ccc = True
                            g3.DrawLine(pen1b, xx + k + 15 + ksl + tatesu2 + 15 * (j1 + 1), 25 + yy - 9, xx + k + 15 + ksl + tatesu2 + 15 * (j1 + 1) + 25, 25 + yy - 9)

                        ElseIf ccc = False Then
                            g3.DrawString(w.Substring(j1, 1), fnt, Brushes.Black, xx + k + 5 + ksl + tatesu2 + 15 * j1, 23 + yy - 12)
                        Else
                            g3.DrawString(w.Substring(j1, 1), fnt, Brushes.Black, xx + k + 5 + ksl + tatesu2 + 15 * j1, 23 + yy - 8)
                        End If
                    Next
                    ' The bar width follows the numerator at 14 px per character plus 5, and is
                    ' lengthened by 6 when a root was drawn. For q = 12 without a root, the bar
                    ' spans xx+k+5 to xx+k+40 and k advances by 40.
                    tatesu = q.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + k + 5, 25 + yy - 12, xx + k + tatesu + 7 + shita, 25 + yy - 12)
                    k = k + tatesu + 7 + 5 + shita - 5
                    j = j + q.ToString.Length + 1

                End If

                '通分 # ここまで
            Else
                ' Any other character is drawn in fnt at the baseline.
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + k, yy)

                ' When LenB gives the same count as the character length, the character takes a 14
                ' px step and one unit of j. Otherwise it takes 28 px (12 px for °) and two units,
                ' so su*2 acts as a width budget counted in j.
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    k = k + 14
                    j = j + 1
                Else
                    If stt = "°" Then
                        k = k + 12
                    Else
                        k = k + 28
                    End If
                    j = j + 2
                End If


            End If

            ' Wrap when j reaches twice su, or when k passes 27 px per su. With su = 10, that is
            ' 20 units or 270 px.
            If j >= su * 2 Or k > 27 * su Then
                ' A punctuation mark that would start the next line is drawn at the end of this
                ' line instead. A space is appended before removing it, which keeps the string
                ' length for the remaining passes.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + k, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                ' d1 keeps the width reached on the line just ended.
                d1 = k
                j = 0
                yy = yy + dd
                k = 0
            End If
            ' Consumes the character handled in this pass, or the closing marker left behind by a
            ' run branch.
            st = st.Remove(0, 1)
        Next
        ' Only the scratch graphics and bitmap are released here; g3 is not disposed.
        g5.Dispose()
        bit.Dispose()
    End Sub

    ''' <summary>
    ''' This finds the least common multiple through the greatest common divisor. For 12 and 18,
    ''' s1 = 6, so the result is 2 * 3 * 6 = 36.
    ''' </summary>
    Function Smallbai(aa As Integer, bb As Integer) As Integer
        Dim s1, s2 As Integer

        ' The search always covers at least 1 to 400, and reaches further only when the smaller
        ' magnitude is larger than 400. s1 ends as the largest i in that range dividing both
        ' numbers, and since 1 always divides, s1 is never 0. For 0 and 8, s1 is 8 and the result
        ' is 0; for -4 and 6, s1 is 2 and the result is -12.
        For i = 1 To Math.Max(400, Math.Min(Math.Abs(aa), Math.Abs(bb)))
            If aa Mod i = 0 And bb Mod i = 0 Then
                s1 = i
            End If
        Next
        ' s1 divides both numbers exactly, so these divisions leave no remainder.
        aa = aa / s1
        bb = bb / s1
        s2 = aa * bb * s1
        Return s2
    End Function
End Class
