' Draws a marked-up line of text onto the form's Graphics g3 one character at a time. It keeps a
' pixel offset and a width count for the current row, and starts a new row 40 pixels lower when
' either limit derived from su is passed. Some marker characters open delimited segments ($, &, @,
' ¢, #). The whole segment is cut from the front of the string and drawn as one unit, such as a
' radical with its overline or a fraction stacked over a bar. Other single marker characters draw
' small digits, a plus-minus sign, or brackets stretched from a scratch bitmap. Smallbai returns
' the least common multiple of two integers by trial division.
Imports VB = Microsoft.VisualBasic
Partial Public Class Form104
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the marked-up line st at (xx, yy), wrapping at su characters. g3, the fonts and
    ''' pen1b must be set before this is called.
    ''' </summary>
    Public Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' n1 to n4 are reused as loop counters and scratch positions by several branches, so their
        ' values never carry from one character to the next; i, j and p are only used for
        ' fractions.
        Dim i, j, k, p, n1, n2, n3, n4 As Integer
        Dim c, q, r, rr As String
        ' Scratch surface for the bracket markers: each bracket is drawn here first and then
        ' copied onto g3.
        Dim bmp As Bitmap = New Bitmap(50, 100) '空のBitmapを作成する
        Dim g2 As Graphics = Graphics.FromImage(bmp) 'BitmapのGraphicsオブジェクトを作成する

        ' cr is the pixel offset from xx on the current row. ccr counts width in units, with one
        ' unit for narrow characters and two for wide ones, and drives wrapping together with cr.
        Dim iti, cr, ccr As Integer
        Dim kk As Boolean
        iti = 40

        ' Moving yy down 12 leaves room above the row for fraction numerators and raised digits,
        ' which are drawn at yy - 12.
        yy = yy + 12
        cr = 0
        ccr = 0
        ' The loop count is fixed at the starting length of st, and every pass removes at least
        ' one character from its front.
        For k = 1 To st.Length
            ' kk is switched by these two markers and is only read when drawing fraction
            ' denominators, where it lowers plain characters by 4 pixels.
            If VB.Left(st, 1) = "Þ" Then '式の始まり
                kk = True
            ElseIf VB.Left(st, 1) = "Ý" Then '式の終わり
                kk = False
            ElseIf VB.Left(st, 1) >= "a" And VB.Left(st, k) < "{" Then       '１文字
                ' Lowercase letters use fntcc, drawn 4 pixels higher; m and w advance 22 pixels
                ' and the others 15.
                g3.DrawString(VB.Left(st, 1), fntcc, Brushes.Black, xx + cr, yy - 6 + 2)
                If VB.Left(st, 1) = "m" Or VB.Left(st, 1) = "w" Then
                    cr += 22
                Else
                    cr += 15
                End If
                ccr += 1
            ElseIf VB.Left(st, 1) = "$" Then       '文字
                ' The segment and both delimiters are consumed in one pass, so spaces are appended
                ' to keep st long enough for the removal at the end of every later pass. For
                ' "$ab$x", c is "ab", st becomes "$x" plus 7 spaces, and the closing $ is removed
                ' at the end of the pass.
                st = st.Remove(0, 1) + "   "
                n2 = st.IndexOf("$")
                c = VB.Left(st, n2) : r = ""
                For n1 = 1 To c.Length + 2
                    r += " "
                Next
                st = st.Remove(0, n2) + r
                g3.DrawString(c, fnti, Brushes.Black, xx + cr + 3, yy)
                ' Each character in a $ segment advances 32 pixels and counts one unit.
                cr = cr + c.Length * 32
                ccr += c.Length
            ElseIf VB.Left(st, 1) = "Ò" Then
                ' Raised small digits are drawn on g3, like the other marks.
                g3.DrawString("2", fntt, Brushes.Black, xx + cr + 3, yy - 12)
                ' The Ò and Ó branches draw their digit 12 pixels higher than the ~ and ¡ branches
                ' below it.
                cr += 12 : ccr += 1
            ElseIf VB.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + cr + 3, yy - 12)
                cr += 12 : ccr += 1

            ElseIf VB.Left(st, 1) = "~" Then
                ' ~ and ¡ draw their digit in the small font on the baseline, without raising it.
                g3.DrawString("3", fntt, Brushes.Black, xx + cr + 3, yy)
                cr += 12 : ccr += 1
            ElseIf VB.Left(st, 1) = "¡" Then
                g3.DrawString("4", fntt, Brushes.Black, xx + cr + 3, yy)
                cr += 12 : ccr += 1
            ElseIf VB.Left(st, 1) = "Í" Then
                ' The bitmap is cleared to white before each bracket, so only the current bracket
                ' is copied.
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)

                g2.DrawString("(", fnt, Brushes.Black, -7, 0)
                ' The 50x100 bitmap is drawn into a 50x200 area, so the bracket is stretched to
                ' twice its height and reaches the fraction rows. The white background is copied
                ' too and blanks that area of g3.
                g3.DrawImage(bmp, xx + cr + 5, yy - 12, 50, 200)

                cr += 11 : ccr += 1
            ElseIf VB.Left(st, 1) = "Ì" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bmp, xx + cr + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 pixels, one more than opening brackets.
                cr += 14 - 5 + 3 : ccr += 1
            ElseIf VB.Left(st, 1) = "Ú" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bmp, xx + cr + 5, yy - 12, 50, 200)
                cr += 11 : ccr += 1
            ElseIf VB.Left(st, 1) = "Ù" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bmp, xx + cr + 3, yy - 12, 50, 200)
                cr += 14 - 5 + 3 : ccr += 1
            ElseIf VB.Left(st, 1) = "&" Then
                ' An & segment is drawn as a √ followed by its contents, with a line over the
                ' contents.
                st = st.Remove(0, 1) + "   "
                n2 = st.IndexOf("&")
                c = VB.Left(st, n2) : r = ""
                For n1 = 1 To c.Length + 2
                    r += " "
                Next
                st = st.Remove(0, n2) + r
                g3.DrawString("√", fnt, Brushes.Black, xx + cr + 3, yy)
                cr += 22
                ' n3 records where the contents start, after the 22-pixel √, and is used as the
                ' left end of the overline.
                n3 = cr
                For n1 = 1 To c.Length
                    If VB.Left(c, 1) >= "a" And VB.Left(c, k) < "{" Then       '１文字
                        g3.DrawString(VB.Left(c, 1), fntcc, Brushes.Black, xx + cr, yy - 6 + 2)
                        If VB.Left(c, 1) = "m" Or VB.Left(c, 1) = "w" Then
                            cr += 22
                        Else
                            cr += 15
                        End If
                        ccr += 1
                    ElseIf VB.Left(c, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + cr + 3, yy)
                        cr += 12 : ccr += 1
                    Else
                        g3.DrawString(VB.Left(c, 1), fnt, Brushes.Black, xx + cr, yy)
                        ' Characters ranked from "(" up to ":" advance 14 pixels; other characters
                        ' advance 28. Both count one unit.
                        If VB.Left(c, 1) >= "(" And VB.Left(c, k) < ":" Then '２文字
                            cr += 14
                            ccr += 1
                        Else
                            cr += 28
                            ccr += 1
                        End If
                    End If
                    c = c.Remove(0, 1)
                Next
                ' The overline runs at yy + 1, from the start of the contents to the final cr.
                g3.DrawLine(pen1b, xx + n3, yy + 1, xx + cr, yy + 1)
            ElseIf VB.Left(st, 1) = "@" Then 'ひらがな入力
                st = st.Remove(0, 1) + "   "
                n2 = st.IndexOf("@")
                c = VB.Left(st, n2) : r = ""
                For n1 = 1 To c.Length + 2
                    r += " "
                Next
                st = st.Remove(0, n2) + r
                ' An @ segment is drawn in fnt at 16 pixels per character.
                g3.DrawString(c, fnt, Brushes.Black, xx + cr + 3, yy)
                cr = cr + c.Length * 16
                ccr += c.Length

            ElseIf VB.Left(st, 1) = "¢" Then 'a¦の時 各種
                st = st.Remove(0, 1) + "   "
                n2 = st.IndexOf("¢")
                c = VB.Left(st, n2) : r = ""
                For n1 = 1 To c.Length + 2
                    r += " "
                Next
                st = st.Remove(0, n2) + r
                g3.DrawString(c, fnt, Brushes.Black, xx + cr + 3, yy)
                ' A ¢ segment gets an arc over its text, 24 pixels wide for two characters and 36
                ' otherwise. The 185 to 355 degree sweep keeps the upper part of the ellipse.
                If c.Length = 2 Then
                    g3.DrawArc(pen1b, xx + cr + 8, yy - 2, 12 * 2, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + cr + 8, yy - 2, 12 * 3, 10, 185, 170)
                End If
                cr = cr + c.Length * 16
                ccr += c.Length

            ElseIf VB.Left(st, 1) = "Æ" Then ' Æの時
                ' Æ stacks + above - as one 17-pixel character.
                g3.DrawString("+", fnt, Brushes.Black, xx + cr + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + cr + 3, yy + 8)
                cr = cr + 17
                ccr += 1
            ElseIf VB.Left(st, 1) = "^" Then ' ^の時
                g3.DrawString("2", fntt, Brushes.Black, xx + cr + 3, yy)
                cr += 12 : ccr += 1
            ElseIf VB.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + cr + 3, yy - 12)
                cr += 12 : ccr += 1
            ElseIf VB.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + cr + 3, yy - 12)
                cr += 12 : ccr += 1
            ElseIf VB.Left(st, 1) = "#" Then '#の時
                ' A #q/rr# segment is split at "/" into q, drawn as the numerator at yy - 12, and
                ' rr, drawn as the denominator at yy + 11.
                st = st.Remove(0, 1) + "  "
                n2 = st.IndexOf("/")
                q = VB.Left(st, n2)
                st = st.Remove(0, n2 + 1) + "                                       　  "
                n2 = st.IndexOf("#")
                rr = VB.Left(st, n2)
                st = st.Remove(0, n2) + "                                    　 "

                cr += 2
                ' A numerator of "0" is drawn alone, and a denominator of "1" leaves only the
                ' numerator.
                If q = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + cr, yy)
                    cr += 15 : ccr += 1
                ElseIf rr = "1" Then
                    g3.DrawString(q, fnt, Brushes.Black, xx + cr, yy)
                    cr = cr + q.Length * 15
                    ccr = ccr + q.ToString.Length
                ElseIf q.ToString.Length < rr.ToString.Length Then
                    Dim aa As Integer
                    ' The shorter numerator is shifted right by 7 pixels per missing character to
                    ' centre it. For q = "1" and rr = "12", aa = 7.
                    aa = (rr.ToString.Length - q.ToString.Length) * 7
                    i = xx + cr + 5 : p = 0 : j = 0 : n2 = 0 : n4 = 0 : n3 = 0
                    For n1 = 0 To q.Length - 1 '√ + -の左詰めで一の位を合わせる
                        If q.Substring(n1, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, i + aa, yy - 12)
                            ' After a √, j marks where the overline starts, p = 6 widens the bar,
                            ' and n4 = 2 shifts the denominator right.
                            j = i + aa + 15 + 5
                            i = i + 15 + 2
                            p = 6
                            n4 = 2
                        ElseIf q.Substring(n1, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, i + aa, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, i + aa, yy - 4)
                            i = i + 14
                        ElseIf q.Substring(n1, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, i + aa + 4, yy - 12 + 2)
                            i = i + 10
                        ElseIf q.Substring(n1, 1) >= "a" And q.Substring(n1, 1) <= "z" Then       '１文字
                            g3.DrawString(q.Substring(n1, 1), fntcc, Brushes.Black, i + aa, yy - 12 - 5 + 2)
                            i = i + 14
                        Else
                            g3.DrawString(q.Substring(n1, 1), fnt, Brushes.Black, i + aa, yy - 12)
                            i = i + 14
                        End If
                        ' After a √, every + or - sets n3 to the x just before that sign, so the
                        ' overline ends before the last sign.
                        If p = 6 Then
                            If q.Substring(n1, 1) = "+" Or q.Substring(n1, 1) = "-" Then
                                n3 = i + 5 - 14
                            End If
                        End If
                    Next
                    If p = 6 Then
                        n2 = i + aa + 5
                        ' With q = "√3+1" and start x s, j = s + aa + 20, the + sets n3 = s + 36,
                        ' and the loop ends with i = s + 59. The overline then runs from j to s +
                        ' 36 + aa and covers only the 3. Without a sign, n3 stays 0 and the
                        ' overline runs to the end of the numerator.
                        If n2 > n3 + aa And n3 > 0 Then
                            g3.DrawLine(pen1b, j, yy - 11, n3 + aa, yy - 11)
                        Else
                            g3.DrawLine(pen1b, j, yy - 11, n2, yy - 11)
                        End If
                    End If

                    For n1 = 0 To rr.Length - 1 'n2文字目
                        If rr.Substring(n1, 1) >= "a" And rr.Substring(n1, 1) <= "z" Then       '１文字
                            g3.DrawString(rr.Substring(n1, 1), fntcc, Brushes.Black, xx + cr + 5 + n4 + 15 * n1, yy - 12 + 23 - 5 + 2)
                        ElseIf rr.Substring(n1, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + cr + 5 + n4 + 15 * n1, yy - 12 + 23 + 2)
                        ElseIf rr.Substring(n1, 1) = "ß" Then '√
                            g3.DrawString("√", fnt, Brushes.Black, xx + cr + 5 + n4 + 15 * n1, yy - 12 + 23 + 4)
                            ' ß and á draw a √ with an overline of 10 or 25 pixels. kk stays True,
                            ' so later plain characters in this and any later denominator are
                            ' drawn 4 pixels lower.
                            kk = True
                            g3.DrawLine(pen1b, xx + cr + 15 + n4 + 15 * (n1 + 1), 25 + yy - 12 + 3, xx + cr + 15 + n4 + 15 * (n1 + 1) + 10, 25 + yy - 12 + 3)
                        ElseIf rr.Substring(n1, 1) = "á" Then '√
                            g3.DrawString("√", fnt, Brushes.Black, xx + cr + 5 + n4 + 15 * n1, yy - 12 + 23 + 4)
                            kk = True
                            g3.DrawLine(pen1b, xx + cr + 15 + n4 + 15 * (n1 + 1), 25 + yy - 12 + 3, xx + cr + 15 + n4 + 15 * (n1 + 1) + 25, 25 + yy - 12 + 3)
                        Else
                            If kk = False Then
                                g3.DrawString(rr.Substring(n1, 1), fnt, Brushes.Black, xx + cr + 5 + n4 + 15 * n1, yy - 12 + 23)
                            Else
                                g3.DrawString(rr.Substring(n1, 1), fnt, Brushes.Black, xx + cr + 5 + n4 + 15 * n1, yy - 12 + 23 + 4)
                            End If
                        End If

                    Next
                    ' The bar width follows the denominator. For rr = "12", n2 = 31, so the bar
                    ' runs from xx + cr + 5 to xx + cr + 44, plus 6 after a radical. The row then
                    ' advances 43 pixels.
                    n2 = rr.ToString.Length * 13 + 5

                    g3.DrawLine(pen1b, xx + cr + 5, 25 + yy - 12, xx + cr + n2 + 13 + p, 25 + yy - 12)

                    cr = cr + n2 + 7 + 5 + p
                    ' A fraction counts its longer part plus one unit toward wrapping.
                    ccr = ccr + rr.ToString.Length + 1
                Else

                    Dim aa As Integer
                    ' When the numerator is at least as long, the denominator is the part that is
                    ' shifted by aa.
                    aa = (q.ToString.Length - rr.ToString.Length) * 7
                    i = xx + cr + 5 : p = 0 : j = 0 : n2 = 0 : n4 = 0 : n3 = 0
                    For n1 = 0 To q.Length - 1
                        If q.Substring(n1, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, i, yy - 12)
                            j = i + 15 + 5
                            i = i + 15 + 2
                            p = 6
                            n4 = 2
                        ElseIf q.Substring(n1, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, i, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, i, yy - 4)
                            i = i + 14
                        ElseIf q.Substring(n1, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, i + 4, yy - 12)
                            i = i + 10
                        ElseIf q.Substring(n1, 1) >= "a" And q.Substring(n1, 1) <= "z" Then       '１文字
                            g3.DrawString(q.Substring(n1, 1), fntcc, Brushes.Black, i, yy - 12 - 5 + 2)
                            i = i + 14
                        Else
                            g3.DrawString(q.Substring(n1, 1), fnt, Brushes.Black, i, yy - 12)
                            i = i + 14
                        End If
                        If p = 6 Then
                            If q.Substring(n1, 1) = "+" Or q.Substring(n1, 1) = "-" Then
                                n3 = i + 5 - 14
                            End If
                        End If
                    Next
                    If p = 6 Then
                        n2 = i + 5
                        ' The numerator is not shifted in this branch, so n3 is compared without
                        ' aa.
                        If n2 > n3 And n3 > 0 Then
                            g3.DrawLine(pen1b, j, yy - 11, n3, yy - 11)
                        Else
                            g3.DrawLine(pen1b, j, yy - 11, n2, yy - 11)
                        End If
                    End If
                    For n1 = 0 To rr.Length - 1 'n2文字目
                        If rr.Substring(n1, 1) >= "a" And rr.Substring(n1, 1) <= "z" Then       '１文字
                            g3.DrawString(rr.Substring(n1, 1), fntcc, Brushes.Black, xx + cr + 5 + aa + n4 + 15 * n1, yy - 12 + 23 - 5 + 2)
                        ElseIf rr.Substring(n1, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + cr + 5 + aa + n4 + 15 * n1, yy - 12 + 23 + 2)
                        ElseIf rr.Substring(n1, 1) = "ß" Then '√
                            g3.DrawString("√", fnt, Brushes.Black, xx + cr + 5 + aa + n4 + 15 * n1, yy - 12 + 23 + 4)
                            kk = True
                            g3.DrawLine(pen1b, xx + cr + 15 + aa + n4 + 15 * (n1 + 1), 25 + yy - 12 + 3, xx + cr + 15 + aa + n4 + 15 * (n1 + 1) + 10, 25 + yy - 12 + 3)
                        ElseIf rr.Substring(n1, 1) = "á" Then '√
                            g3.DrawString("√", fnt, Brushes.Black, xx + cr + 5 + aa + n4 + 15 * n1, yy - 12 + 23 + 4)
                            kk = True
                            g3.DrawLine(pen1b, xx + cr + 15 + aa + n4 + 15 * (n1 + 1), 25 + yy - 12 + 3, xx + cr + 15 + aa + n4 + 15 * (n1 + 1) + 25, 25 + yy - 12 + 3)
                        Else
                            If kk = False Then
                                g3.DrawString(rr.Substring(n1, 1), fnt, Brushes.Black, xx + cr + 5 + aa + n4 + 15 * n1, yy - 12 + 23)
                            Else
                                g3.DrawString(rr.Substring(n1, 1), fnt, Brushes.Black, xx + cr + 5 + aa + n4 + 15 * n1, yy - 12 + 23 + 4)
                            End If
                        End If

                    Next
                    ' Here the bar width follows the numerator at 14 pixels per character. For q =
                    ' "123", n2 = 47 and the bar ends at xx + cr + 54 + p.
                    n2 = q.ToString.Length * 14 + 5


                    g3.DrawLine(pen1b, xx + cr + 5, 25 + yy - 12, xx + cr + n2 + 7 + p, 25 + yy - 12)

                    ' The row advances by n2 + 7 + p pixels, which is 54 for a three-character
                    ' numerator without a radical.
                    cr = cr + n2 + 7 + 5 + p - 5
                    ccr = ccr + q.ToString.Length + 1
                End If
            Else
                g3.DrawString(VB.Left(st, 1), fnt, Brushes.Black, xx + cr, yy)
                ' When LenB equals the length, the character counts as one narrow unit of 14
                ' pixels. Otherwise it counts two units and advances 28 pixels, or 12 for °.
                If VB.Left(st, 1).Length = LenB(VB.Left(st, 1)) Then
                    cr += 14 : ccr += 1
                Else
                    If VB.Left(st, 1) = "°" Then
                        cr += 12
                    Else
                        cr += 28
                    End If
                    ccr += 2
                End If

            End If
            ' Wrapping happens when the count reaches twice su or the offset passes 27 pixels per
            ' character. With su = 10, that is 20 units or more than 270 pixels.
            If ccr >= su * 2 Or cr > 27 * su Then
                ' If the next character is closing punctuation, it is drawn at the end of this row
                ' instead of starting the next row. The appended space keeps the length of st, and
                ' the removal below then drops the punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + cr, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                iti = cr
                ' The new row starts at offset 0, 40 pixels lower.
                ccr = 0 : yy = yy + 40 : cr = 0 '端を出る時０にする
            End If

            ' Removes the character handled in this pass; for delimited segments this is the
            ' closing delimiter.
            st = st.Remove(0, 1) '処理した文字の除去

        Next
        ' Only the scratch bitmap and its Graphics are disposed; g3 is left for the caller.
        g2.Dispose()
        bmp.Dispose()
    End Sub
    ''' <summary>
    ''' Returns aa * bb divided by their largest common divisor, the least common multiple. For
    ''' example, 12 and 18 give dd = 6 and a result of 36.
    ''' </summary>
    Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer
        Dim base, dd As Integer
        ' The loop always runs to at least 200, so dd ends as the largest divisor of both values
        ' within that bound. When one value is 0, dd is the absolute value of the other, and the
        ' result is 0.
        For base = 1 To Math.Max(200, Math.Max(Math.Abs(aa), Math.Abs(bb)))
            If aa Mod base = 0 And bb Mod base = 0 Then
                dd = base
            End If
        Next
        ' dd divides both values exactly, so these divisions leave no remainder. For 4 and 6, dd =
        ' 2, which leaves 2 and 3.
        aa = aa / dd : bb = bb / dd

        ' The reduced values times dd give the multiple. For 4 and 6, 2 * 3 * 2 = 12.
        Smallbai = aa * bb * dd


    End Function

End Class
