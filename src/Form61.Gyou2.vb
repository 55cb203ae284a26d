' Draws one string of marked-up text onto the form's g surface, moving a pixel cursor rightward
' and wrapping onto new rows 40 px apart. Gyou2 takes st one character at a time from the front.
' Single marker characters pick special glyphs: superscripts, subscripts, ±, and double-height
' brackets. Paired markers ($, &, @, ¢, #) enclose a segment that is drawn in one step. a holds
' the horizontal offset from xx and b a width count in half-width units, and both feed the wrap
' test against su. The call relies on g, the fonts and pen1b being ready; the scratch bitmap is
' disposed on both the early exit and the normal end.
Partial Public Class Form61
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xx and yy give the top-left start point and st the marked-up text. su is the row capacity in
    ''' full-width characters: a row wraps once b reaches 2*su units or a passes 27*su pixels.
    ''' </summary>
    Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim a, b, c, d, haba, i, j As Integer
        ' Scratch canvas for brackets. Each bracket glyph is drawn here and then stretched onto g
        ' at twice its height.
        Dim bit As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(bit)
        Dim jjj As Integer
        Dim sinnyou As Boolean
        Dim 計算式 As String
        Dim 計算結果 As String
        Dim temp, temps As String


        ' Empty input draws nothing, but the scratch bitmap and its Graphics are still released
        ' first.
        If st = "" Then g1.Dispose() : bit.Dispose() : Exit Sub
        '2行にするか？
        sinnyou = False

        ' Vertical pitch in pixels between wrapped rows.
        c = 40 'zenntaino gyoukann
        ' Shifts the caller's top edge down 12 px. Superscripts and fraction numerators are then
        ' drawn at yy-12 and stay inside the caller's row.
        yy = 12 + yy
        a = 0
        b = 0
        Dim xos, yos As Integer
        Dim xx2, xx3, xx4, xx5, xx6, xx7 As Integer
        ' The bound is read once from the starting length. Each pass drops at least one character
        ' at the bottom of the loop, and the segment handlers append spaces so that st never runs
        ' out before the last pass.
        For jjj = 1 To st.Length
            ' sinnyou is read only by the fraction denominator loops. There, True lowers plain
            ' denominator characters by 4 px to line up with a √ drawn in the denominator.
            If Strings.Left(st, 1) = "Þ" Then
                sinnyou = True

            ElseIf Strings.Left(st, 1) = "Ý" Then
                sinnyou = False

            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, jjj) < "{" Then
                ' Lowercase letters use fntcc and sit 4 px higher. m and w advance 22 px, every
                ' other letter 15 px, and each counts one unit.
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    a = a + 22
                Else
                    a = a + 15
                End If
                b = b + 1

            ElseIf Strings.Left(st, 1) = "$" Then 'uekiji
                st = st.Remove(0, 1) + "   "
                j = st.IndexOf("$")
                temp = Strings.Left(st, j)
                temps = ""
                For i = 1 To temp.Length + 2
                    temps = temps + " "
                Next
                st = st.Remove(0, j) + temps

                g.DrawString(temp, fnti, Brushes.Black, xx + a + 3, yy)
                ' fnti characters are given 32 px each, far wider than plain text.
                a = a + temp.Length * 32
                b = b + temp.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then 'ue2
                ' Raised 12 px above the baseline; the same marker with ~ below draws at the
                ' baseline instead.
                g.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then 'ue3
                g.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1

            ElseIf Strings.Left(st, 1) = "~" Then 'sita３
                ' Subscript digits stay on the baseline and use the small fntt font.
                g.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1

            ElseIf Strings.Left(st, 1) = "¡" Then 'sita4
                g.DrawString("4", fntt, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1

            ElseIf Strings.Left(st, 1) = "Í" Then '(
                ' Clearing to white first removes the previous bracket from the shared bitmap.
                ' Without it, glyphs would pile up in the stretched image.
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("(", fnt, Brushes.Black, -7, 0)
                ' The 50x100 source is drawn into a 50x200 box, so the bracket is stretched
                ' vertically by 2 and can span a two-level fraction.
                g.DrawImage(bit, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                b = b + 1

            ElseIf Strings.Left(st, 1) = "Ì" Then ')
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bit, xx + a + 3, yy - 12, 50, 200)
                ' Net advance is 12 px, one more than an opening bracket.
                a = a + 14 - 5 + 3
                b = b + 1

            ElseIf Strings.Left(st, 1) = "Ú" Then '{
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bit, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                b = b + 1

            ElseIf Strings.Left(st, 1) = "Ù" Then '}
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bit, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                b = b + 1

            ElseIf Strings.Left(st, 1) = "&" Then 'ルート
                ' Root segment between & markers, cut out and padded the same way as the $
                ' segment.
                st = st.Remove(0, 1) + "   "
                j = st.IndexOf("&")
                temp = Strings.Left(st, j)
                temps = ""
                For i = 1 To temp.Length + 2
                    temps = temps + " "
                Next
                st = st.Remove(0, j) + temps
                g.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
                a = a + 22
                ' xos records where the radicand starts, so the overline drawn after the loop
                ' covers exactly the characters placed here.
                xos = a
                For i = 1 To temp.Length
                    If Strings.Left(temp, 1) >= "a" And Strings.Left(temp, jjj) < "{" Then
                        g.DrawString(Strings.Left(temp, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 2)
                        If Strings.Left(temp, 1) = "m" Or Strings.Left(temp, 1) = "w" Then
                            a = a + 22
                        Else
                            a = a + 15
                        End If
                        b = b + 1
                    ElseIf Strings.Left(temp, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy)
                        a = a + 12
                        b = b + 1
                    Else
                        g.DrawString(Strings.Left(temp, 1), fnt, Brushes.Black, xx + a, yy)
                        ' The range "(" to "9" holds brackets, operators, punctuation and digits,
                        ' which advance 14 px. Anything else, such as full-width text, advances 28
                        ' px.
                        If Strings.Left(temp, 1) >= "(" And Strings.Left(temp, jjj) < ":" Then
                            a = a + 14
                            b = b + 1
                        Else
                            a = a + 28
                            b = b + 1
                        End If
                    End If
                    ' temp is consumed from the front, so Strings.Left(temp, 1) is always the
                    ' current character.
                    temp = temp.Remove(0, 1)
                Next
                ' Overline drawn 1 px below yy, from the radicand start to the cursor after its
                ' last character.
                g.DrawLine(pen1b, xx + xos, yy + 1, xx + a, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then 'えんぴつ（　　）文字
                st = st.Remove(0, 1) + "   "
                j = st.IndexOf("@")
                temp = Strings.Left(st, j)
                temps = ""
                For i = 1 To temp.Length + 2
                    temps = temps + " "
                Next
                st = st.Remove(0, j) + temps
                g.DrawString(temp, fnt, Brushes.Black, xx + a + 3, yy)
                ' Segment drawn in the plain font at 16 px per character.
                a = a + temp.Length * 16
                b = b + temp.Length

            ElseIf Strings.Left(st, 1) = "¢" Then 'kakko
                st = st.Remove(0, 1) + "   "
                j = st.IndexOf("¢")
                temp = Strings.Left(st, j)
                temps = ""
                For i = 1 To temp.Length + 2
                    temps = temps + " "
                Next
                st = st.Remove(0, j) + temps
                g.DrawString(temp, fnt, Brushes.Black, xx + a + 3, yy)
                ' The arc sweeps 170° starting at 185°, which covers the upper half of the
                ' ellipse, so it bows over the text: 24 px wide for two characters and 36 px
                ' otherwise.
                If temp.Length = 2 Then
                    g.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                End If
                a = a + temp.Length * 16
                b = b + temp.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then '±
                ' ± is built from a + raised 2 px and a - lowered 8 px in the same column.
                g.DrawString("+", fnt, Brushes.Black, xx + a + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + a + 3, yy + 8)
                a = a + 17
                b = b + 1


            ElseIf Strings.Left(st, 1) = "^" Then 'ue2
                ' Unlike Ò, this "2" is drawn at the baseline.
                g.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then 'ue2
                g.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1

            ElseIf Strings.Left(st, 1) = "#" Then '計算式
                ' Fraction syntax is #numerator/denominator#. For "#12/3#", 計算式 becomes "12" and
                ' 計算結果 "3". The appended spaces keep st long enough for both Remove calls and for
                ' later passes.
                st = st.Remove(0, 1) + "  "
                i = st.IndexOf("/")
                計算式 = Strings.Left(st, i)
                st = st.Remove(0, i + 1) + "                   　  "
                j = st.IndexOf("#")
                計算結果 = Strings.Left(st, j)
                st = st.Remove(0, j) + "                    　 "
                a = a + 2
                ' A numerator of "0" is shown as a single 0 with no fraction bar.
                If 計算式 = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + a, yy)
                    a = a + 15
                    b = b + 1
                Else
                    ' A denominator of "1" prints the numerator inline as ordinary text.
                    If 計算結果 = "1" Then
                        g.DrawString(計算式, fnt, Brushes.Black, xx + a, yy)
                        a = a + 計算式.Length * 15
                        b = b + 計算式.ToString.Length

                    ElseIf 計算式.ToString.Length < 計算結果.ToString.Length Then
                        ' Centres the shorter numerator over the denominator at about 7 px per
                        ' missing character. Example: "x" over "abc" gives j=14.
                        j = (計算結果.ToString.Length - 計算式.ToString.Length) * 7

                        xx2 = xx + a + 5
                        xx3 = 0
                        xx4 = 0
                        xx7 = 0
                        xx5 = 0
                        xx6 = 0
                        For i = 0 To 計算式.Length - 1
                            If 計算式.Substring(i, 1) = "√" Then
                                g.DrawString("√", fnt, Brushes.Black, xx2 + j, yy - 12)
                                xx4 = xx2 + 15 + 5
                                xx2 = xx2 + 15 + 2
                                xx3 = 6
                                xx6 = 2
                                xos = xx2
                                yos = 計算式.Length - 計算式.IndexOf("√")
                            ElseIf 計算式.Substring(i, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, xx2 + j, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, xx2 + j, yy - 4)
                                xx2 = xx2 + 14
                            ElseIf 計算式.Substring(i, 1) = "^" Then 'ue2
                                g.DrawString("2", fntt, Brushes.Black, xx2 + j + 4, yy - 12)
                                xx2 = xx2 + 10
                            ElseIf 計算式.Substring(i, 1) = "~" Then 'ue3
                                g.DrawString("3", fntt, Brushes.Black, xx2 + j + 4, yy - 12)
                                xx2 = xx2 + 10
                            ElseIf 計算式.Substring(i, 1) >= "a" And 計算式.Substring(i, 1) <= "z" Then
                                g.DrawString(計算式.Substring(i, 1), fntcc, Brushes.Black, xx2 + j, yy - 12 - 5 + 2)
                                xx2 = xx2 + 14
                            Else
                                g.DrawString(計算式.Substring(i, 1), fnt, Brushes.Black, xx2 + j, yy - 12)
                                xx2 = xx2 + 14
                            End If


                            If xx3 = 6 Then
                                If 計算式.Substring(i, 1) = "+" Or 計算式.Substring(i, 1) = "-" Then xx5 = (xx2 + 5 - 14)
                            End If
                        Next
                        If 計算式.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, xos + j, yy - 11, xos + j + 15 * yos - 7, yy - 11)
                        End If
                        ' Denominator characters sit at a 15 px pitch starting 5 px right of the
                        ' cursor, 11 px below yy, under the bar at yy+13.
                        For i = 0 To 計算結果.Length - 1

                            If 計算結果.Substring(i, 1) >= "a" And 計算結果.Substring(i, 1) <= "z" Then
                                g.DrawString(計算結果.Substring(i, 1), fntcc, Brushes.Black, xx + a + 5 + 15 * i, yy + 23 - 12 - 5 + 2)
                            ElseIf 計算結果.Substring(i, 1) = "^" Then 'ue2
                                g.DrawString("2", fntt, Brushes.Black, xx + a + 5 + 15 * i, yy + 23 - 12 + 2)
                            ElseIf 計算結果.Substring(i, 1) = "~" Then 'ue3
                                g.DrawString("3", fntt, Brushes.Black, xx + a + 5 + 15 * i, yy + 23 - 12 + 2)
                            ElseIf 計算結果.Substring(i, 1) = "ß" Then 'ルート
                                g.DrawString("√", fnt, Brushes.Black, xx + a + 5 + 15 * i, yy + 23 - 8)
                                sinnyou = True
                                g.DrawLine(pen1b, xx + a + 15 + 15 * (i + 1), yy + 25 - 9, xx + a + 15 + 15 * (i + 1) + 10, yy + 25 - 9)
                            ElseIf 計算結果.Substring(i, 1) = "á" Then 'ルート
                                g.DrawString("√", fnt, Brushes.Black, xx + a + 5 + 15 * i, yy + 23 - 8)
                                sinnyou = True
                                g.DrawLine(pen1b, xx + a + 15 + 15 * (i + 1), yy + 25 - 9, xx + a + 15 + 15 * (i + 1) + 25, yy + 25 - 9)

                            ElseIf sinnyou = False Then
                                g.DrawString(計算結果.Substring(i, 1), fnt, Brushes.Black, xx + a + 5 + 15 * i, yy + 23 - 12)
                            Else
                                g.DrawString(計算結果.Substring(i, 1), fnt, Brushes.Black, xx + a + 5 + 15 * i, yy + 23 - 8)
                            End If


                        Next
                        ' Here the bar width follows the longer denominator, at 13 px per
                        ' character.
                        haba = 計算結果.ToString.Length * 13 + 5

                        g.DrawLine(pen1b, xx + a + 5, yy + 25 - 12, xx + a + haba + 13, yy + 25 - 12)
                        ' Advances past the bar plus 12 px of gap. b counts the fraction as one
                        ' unit more than the denominator length.
                        a = a + haba + 7 + 5
                        b = b + 計算結果.ToString.Length + 1
                    Else
                        ' Numerator at least as long as the denominator: the numerator starts
                        ' unshifted and the denominator is moved right by j.
                        j = (計算式.ToString.Length - 計算結果.ToString.Length) * 7
                        xx2 = xx + a + 5
                        xx3 = 0
                        xx4 = 0
                        xx7 = 0
                        xx5 = 0
                        xx6 = 0
                        For i = 0 To 計算式.Length - 1
                            If 計算式.Substring(i, 1) = "√" Then
                                g.DrawString("√", fnt, Brushes.Black, xx2, yy - 12)
                                xx4 = xx2 + 15 + 5
                                xx2 = xx2 + 15 + 2
                                xx3 = 6
                                xx6 = 2
                            ElseIf 計算式.Substring(i, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, xx2, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, xx2, yy - 4)
                                xx2 = xx2 + 14
                            ElseIf 計算式.Substring(i, 1) = "^" Then 'ue2
                                g.DrawString("2", fntt, Brushes.Black, xx2 + 4, yy - 12)
                                xx2 = xx2 + 10
                            ElseIf 計算式.Substring(i, 1) = "~" Then 'ue3
                                g.DrawString("3", fntt, Brushes.Black, xx2 + 4, yy - 12)
                                xx2 = xx2 + 10
                            ElseIf 計算式.Substring(i, 1) >= "a" And 計算式.Substring(i, 1) <= "z" Then
                                g.DrawString(計算式.Substring(i, 1), fntcc, Brushes.Black, xx2, yy - 12 - 5)

                                xx2 = xx2 + 14
                            Else
                                g.DrawString(計算式.Substring(i, 1), fnt, Brushes.Black, xx2, yy - 12)
                                xx2 = xx2 + 14
                            End If


                            If xx3 = 6 Then
                                If 計算式.Substring(i, 1) = "+" Or 計算式.Substring(i, 1) = "-" Then xx5 = xx2 + 5 - 14
                            End If
                        Next
                        ' If a + or - follows the √, xx5 holds a point 5 px into the last such
                        ' sign and the overline stops there. Otherwise it runs to 5 px past the
                        ' numerator's end.
                        If xx3 = 6 Then
                            xx7 = xx2 + 5
                            If xx7 > xx5 And xx5 > 0 Then
                                g.DrawLine(pen1b, xx4, yy - 11, xx5, yy - 11)
                            Else
                                g.DrawLine(pen1b, xx4, yy - 11, xx7, yy - 11)
                            End If
                        End If
                        ' The denominator also moves right by xx6 (2 px when the numerator holds a
                        ' root) to stay centred under the wider numerator.
                        For i = 0 To 計算結果.Length - 1

                            If 計算結果.Substring(i, 1) >= "a" And 計算結果.Substring(i, 1) <= "z" Then
                                g.DrawString(計算結果.Substring(i, 1), fntcc, Brushes.Black, xx + a + 5 + j + xx6 + 15 * i, yy + 23 - 12 - 5 + 2)
                            ElseIf 計算結果.Substring(i, 1) = "^" Then 'ue2
                                g.DrawString("2", fntt, Brushes.Black, xx + a + 5 + j + xx6 + 15 * i, yy + 23 - 12 + 2)
                            ElseIf 計算結果.Substring(i, 1) = "~" Then 'ue3
                                g.DrawString("3", fntt, Brushes.Black, xx + a + 5 + j + xx6 + 15 * i, yy + 23 - 12 + 2)
                            ElseIf 計算結果.Substring(i, 1) = "ß" Then 'ルート
                                g.DrawString("√", fnt, Brushes.Black, xx + a + 5 + j + xx6 + 15 * i, yy + 23 - 8)
                                sinnyou = True
                                g.DrawLine(pen1b, xx + a + 15 + j + xx6 + 15 * (i + 1), yy + 25 - 9, xx + a + 15 + j + xx6 + 15 * (i + 1) + 10, yy + 25 - 9)
                            ElseIf 計算結果.Substring(i, 1) = "á" Then 'ルート
                                g.DrawString("√", fnt, Brushes.Black, xx + a + 5 + j + xx6 + 15 * i, yy + 23 - 8)
                                sinnyou = True
                                g.DrawLine(pen1b, xx + a + 15 + j + xx6 + 15 * (i + 1), yy + 25 - 9, xx + a + 15 + j + xx6 + 15 * (i + 1) + 25, yy + 25 - 9)
                            ElseIf sinnyou = False Then
                                g.DrawString(計算結果.Substring(i, 1), fnt, Brushes.Black, xx + a + 5 + j + xx6 + 15 * i, yy + 23 - 12)
                            Else
                                g.DrawString(計算結果.Substring(i, 1), fnt, Brushes.Black, xx + a + 5 + j + xx6 + 15 * i, yy + 23 - 8)

                            End If
                        Next
                        ' Example "12" over "3": haba=33 and the bar runs from xx+a+5 to xx+a+40.
                        ' a then grows by 40 and b by 3.
                        haba = 計算式.ToString.Length * 14 + 5

                        g.DrawLine(pen1b, xx + a + 5, yy + 25 - 12, xx + a + haba + 7 + xx3, yy + 25 - 12)
                        a = a + haba + 7 + 5 + (xx3) - 5
                        b = b + 計算式.ToString.Length + 1
                    End If
                End If


            Else

                ' Default branch: the character is drawn as is in the plain font.
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + a, yy)
                ' When Length equals LenB the character counts one unit and advances 14 px. The °
                ' sign advances 12 px but counts two units. Every other character counts two units
                ' and advances 28 px.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    a = a + 14
                    b = b + 1
                ElseIf Strings.Left(st, 1) = "°" Then
                    a = a + 12
                    b = b + 2
                Else
                    a = a + 28
                    b = b + 2
                End If
            End If


            ' Wraps once the unit count reaches twice su or the pixel offset passes 27 px per
            ' full-width character.
            If b >= su * 2 Or a > 27 * su Then
                ' A closing punctuation mark that would start the next row is drawn at the end of
                ' this row instead.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + a, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                d = a
                b = 0
                ' The next row starts 40 px lower at the left edge, with the width count reset.
                yy = yy + c
                a = 0
            End If
            ' Removes the character just handled. For segments this is the closing marker, because
            ' each handler left st starting with it.
            st = st.Remove(0, 1)
        Next
        g1.Dispose()
        bit.Dispose()
    End Sub
End Class
