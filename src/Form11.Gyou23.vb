' Lays out a marked-up string on the shared drawing surface g3, wrapping it into lines of fixed
' height, and computes the least common multiple of two integers. Gyou23 takes the string one
' character per pass and dispatches on marker characters. These draw runs in fnti, small exponent
' digits, tall brackets, ± signs, roots with overbars, arcs over text and stacked fractions, while
' a pixel cursor and a width counter advance. Multi-character groups are cut from the front of the
' string and replaced by trailing spaces, so the fixed loop count still finds characters to
' remove. Smallbai divides the product of its two numbers by their largest common divisor, found
' by trial.
Partial Public Class Form11
    Inherits Form

#Region "Procedure"

    ''' <summary>
    ''' xx and yy give the top-left of the first line, st is the marked-up text, and su sets the
    ''' wrap limit: a line breaks once the width count reaches 2*su or the pixel cursor passes
    ''' 27*su. Drawing uses the class members g3, fnt, fntcc, fntt, fnti and pen1b.
    ''' </summary>
    Sub Gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim a As Integer, b As Integer, c As Integer, d As Integer, i As Integer, ck1 As Boolean
        Dim ans As Bitmap
        Dim gr As Graphics

        ' Scratch 50×100 bitmap for the bracket glyphs. Each bracket is drawn here and then copied
        ' onto g3 stretched to 50×200, which doubles its height.
        ans = New Bitmap(50, 100)
        gr = Graphics.FromImage(ans)


        ' c is the line pitch: each wrap moves yy down 40 px. The first line sits 12 px below the
        ' given yy.
        c = 40
        yy = 12 + yy

        ' a is the pixel offset from xx on the current line. b is a width count where half-width
        ' characters add 1 and wide ones add 2. Both reset on each wrap.
        a = 0
        b = 0

        ' The bound is fixed from st's starting length. Every pass removes the first character at
        ' the end of the loop, so branches that consume a whole group pad st with spaces to keep
        ' later removals in range.
        For i = 1 To st.Length

            ' ck1 is toggled by these two markers. It only changes where plain denominator
            ' characters in fractions are drawn, dropping them 4 px when set.
            If Strings.Left(st, 1) = "Þ" Then
                ck1 = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                ck1 = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then

                ' Lowercase letters use fntcc, raised 4 px. m and w advance 22 px, other letters
                ' 15 px.
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    a = a + 22
                Else
                    a = a + 15
                End If
                b = b + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' Text between $ marks is drawn on g3 in fnti at 32 px per character, like the other
                ' tokens.
                st = st.Remove(0, 1) & "   "
                ' The group needs a closing '$': without it IndexOf returns -1 and Strings.Left
                ' throws. Removing d characters leaves the closing '$' at the front for the
                ' end-of-loop removal, and the d+2 appended spaces replace what was consumed.
                d = st.IndexOf("$")
                Dim aa As String = Strings.Left(st, d)
                Dim bb As String = ""
                For j = 1 To aa.Length + 2
                    bb = bb & " "
                Next
                st = st.Remove(0, d) & bb
                g3.DrawString(aa, fnti, Brushes.Black, xx + a + 3, yy)
                a = a + (aa.Length * 32)
                b = b + aa.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 raised 12 px, while ~ and ¡ draw a small 3 or 4 on
                ' the baseline. Each advances 12 px and counts 1.
                g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fntt, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Each bracket is redrawn on a freshly whitened scratch image and copied at double
                ' height, 12 px above the baseline. Opening ( and { sit 5 px right and advance 11
                ' px; closing ) and } sit 3 px right and advance 12 px.
                gr.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gr.DrawString("(", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(ans, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gr.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gr.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(ans, xx + a + 3, yy - 12, 50, 200)
                ' 14 - 5 + 3 evaluates to 12.
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gr.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gr.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(ans, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gr.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gr.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(ans, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "&" Then '根号
                ' The root group between '&' markers is cut out the same way as the '$' group. A √
                ' is drawn, then each content character is placed one at a time so the cursor ends
                ' where the overbar must stop.
                st = st.Remove(0, 1) & "   "
                d = st.IndexOf("&")
                Dim aa As String = Strings.Left(st, d)
                Dim bb As String = ""
                For j = 1 To aa.Length + 2
                    bb = bb & " "
                Next
                st = st.Remove(0, d) & bb
                g3.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
                a = a + 22
                ' a2 marks where the content starts. The overbar drawn after the loop runs from
                ' here to the final cursor, at yy+1.
                Dim a2 As Integer = a
                ' Each pass handles the first character of aa and then removes it.
                For f = 1 To aa.Length
                    If Strings.Left(aa, 1) >= "a" And Strings.Left(aa, i) < "{" Then
                        g3.DrawString(Strings.Left(aa, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 2)
                        If Strings.Left(aa, 1) = "m" Or Strings.Left(aa, 1) = "w" Then
                            a = a + 22
                        Else
                            a = a + 15
                        End If
                        b = b + 1
                    ElseIf Strings.Left(aa, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy)
                        a = a + 12
                        b = b + 1
                    Else
                        g3.DrawString(Strings.Left(aa, 1), fnt, Brushes.Black, xx + a, yy)
                        ' Characters passing this check advance 14 px and the rest advance 28 px;
                        ' each counts 1 either way.
                        If Strings.Left(aa, 1) >= "(" And Strings.Left(aa, i) < ":" Then
                            a = a + 14
                            b = b + 1
                        Else
                            a = a + 28
                            b = b + 1
                        End If
                    End If
                    aa = aa.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + a2, yy + 1, xx + a, yy + 1)   '線を引く

            ElseIf Strings.Left(st, 1) = "@" Then
                ' The '@' group is drawn in fnt as one run, and the cursor advances a flat 16 px
                ' per character.
                st = st.Remove(0, 1) & "   "
                d = st.IndexOf("@")
                Dim aa As String = Strings.Left(st, d)
                Dim bb As String = ""
                For j = 1 To aa.Length + 2
                    bb = bb & " "
                Next
                st = st.Remove(0, d) & bb
                g3.DrawString(aa, fnt, Brushes.Black, xx + a + 3, yy)
                a = a + (aa.Length * 16)
                b = b + aa.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                d = st.IndexOf("¢")
                Dim aa As String = Strings.Left(st, d)
                Dim bb As String = ""
                For j = 1 To aa.Length + 2
                    bb = bb & " "
                Next
                st = st.Remove(0, d) & bb
                g3.DrawString(aa, fnt, Brushes.Black, xx + a + 3, yy)
                ' The '¢' group draws its text with an arc over it, starting at 185° and sweeping
                ' 170°. The arc is 24 px wide for two characters and 36 px otherwise.
                If aa.Length = 2 Then
                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                End If
                a = a + (aa.Length * 16)
                b = b + aa.Length
            ElseIf (Strings.Left(st, 1) = "Æ") Then  '±
                ' ± is built from a + drawn 2 px high and a - drawn 8 px low at the same x,
                ' advancing 17 px.
                g3.DrawString("+", fnt, Brushes.Black, xx + a + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + a + 3, yy + 8)
                a = a + 17
                b = b + 1
            ElseIf (Strings.Left(st, 1) = "^") Then   '２乗
                g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf (Strings.Left(st, 1) = "Ò") Then   '２乗
                g3.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf (Strings.Left(st, 1) = "Ó") Then   '３乗
                g3.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf (Strings.Left(st, 1) = "#") Then   '分数
                ' The fraction is written '#num/den#': aa is the numerator up to '/', and bb the
                ' denominator up to the closing '#'. Both markers must be present, because a
                ' missing one gives IndexOf -1 and Strings.Left throws. After the second cut the
                ' closing '#' is first, ready for the end-of-loop removal.
                st = st.Remove(0, 1) & "  "
                d = st.IndexOf("/")
                Dim aa As String = Strings.Left(st, d)
                st = st.Remove(0, d + 1) & "                                       　  "
                d = st.IndexOf("#")
                Dim bb As String = Strings.Left(st, d)
                st = st.Remove(0, d) & "                                    　 "
                a = a + 2

                ' A numerator of 0 is drawn alone as 0. A denominator of 1 draws only the
                ' numerator, at 15 px per character.
                If aa = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + a, yy)
                    a = a + 15
                    b = b + 1
                ElseIf bb = "1" Then
                    g3.DrawString(aa, fnt, Brushes.Black, xx + a, yy)
                    a = a + aa.Length * 15
                    b = b + aa.ToString.Length
                ElseIf aa.ToString.Length < bb.ToString.Length Then
                    Dim k1 As Integer, k7 As Integer, k262 As Integer, l9 As Integer
                    Dim m5 As Integer, m9 As Integer, n5 As Integer

                    m5 = (bb.ToString.Length - aa.ToString.Length) * 7

                    k1 = xx + a + 5
                    k262 = 0
                    k7 = 0
                    l9 = 0
                    n5 = 0
                    m9 = 0
                    ' k1 is the numerator's pen x. A √ sets k262=6 to flag a root and widen the
                    ' bar, sets k7 to where its overbar starts, and sets n5=2. An m9 recorded
                    ' after a following + or - lets the overbar stop before that sign.
                    For j1 = 0 To (aa.Length - 1)
                        If aa.Substring(j1, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, k1 + m5, yy - 12)
                            k7 = k1 + m5 + 15 + 5
                            k1 = k1 + 15 + 2
                            k262 = 6
                            n5 = 2
                        ElseIf aa.Substring(j1, 1) = "Æ" Then  '±
                            g3.DrawString("+", fnt, Brushes.Black, k1 + m5, yy - 12 - 2)
                            g3.DrawString("-", fnt, Brushes.Black, k1 + m5, yy - 12 + 8)
                            k1 = k1 + 14
                        ElseIf aa.Substring(j1, 1) = "^" Then   '２乗
                            g3.DrawString("2", fntt, Brushes.Black, k1 + m5 + 4, yy - 12 + 2)
                            k1 = k1 + 10
                        ElseIf aa.Substring(j1, 1) >= "a" And aa.Substring(j1, 1) <= "z" Then   'アルファベット 2018.6.23
                            g3.DrawString(aa.Substring(j1, 1), fntcc, Brushes.Black, k1 + m5, yy - 12 - 5 + 2)
                            k1 = k1 + 14
                        Else
                            g3.DrawString(aa.Substring(j1, 1), fnt, Brushes.Black, k1 + m5, yy - 12)
                            k1 = k1 + 14
                        End If
                        If k262 = 6 Then
                            If aa.Substring(j1, 1) = "+" Or aa.Substring(j1, 1) = "-" Then
                                ' k1 has already moved past the sign, so k1 + 5 - 14 is the sign's
                                ' x plus 5.
                                m9 = k1 + 5 - 14
                            End If
                        End If
                    Next
                    If k262 = 6 Then
                        l9 = k1 + m5 + 5
                        ' The overbar ends at the sign when one was recorded before the end;
                        ' otherwise it runs to the end of the numerator.
                        If l9 > m9 + m5 And m9 > 0 Then
                            g3.DrawLine(pen1b, k7, yy - 12 + 1, m9 + m5, yy - 12 + 1)
                        Else
                            g3.DrawLine(pen1b, k7, yy - 12 + 1, l9, yy - 12 + 1)
                        End If
                    End If

                    ' Denominator characters sit on a 15 px grid, 23 px below the numerator row,
                    ' which puts them 11 px below yy.
                    For j1 = 0 To (bb.Length - 1)
                        If bb.Substring(j1, 1) >= "a" And bb.Substring(j1, 1) <= "z" Then   'アルファベット 2018.6.23
                            g3.DrawString(bb.Substring(j1, 1), fntcc, Brushes.Black, xx + a + 5 + 15 * j1, 23 + yy - 12 - 5 + 2)
                        ElseIf bb.Substring(j1, 1) = "^" Then  '２乗
                            g3.DrawString("2", fntt, Brushes.Black, xx + a + 5 + 15 * j1, 23 + yy - 12 + 2)
                        ElseIf bb.Substring(j1, 1) = "ß" Then 'ルート
                            g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + 15 * j1, 23 + yy - 8)
                            ' ß and á draw a √ with an overbar 10 or 25 px long and set ck1, so
                            ' later plain characters drop 4 px under it. ck1 stays set for the
                            ' rest of the string unless a Ý marker clears it.
                            ck1 = True
                            g3.DrawLine(pen1b, xx + a + 15 + 15 * (j1 + 1), 25 + yy - 9, xx + a + 15 + 15 * (j1 + 1) + 10, 25 + yy - 9)
                        ElseIf bb.Substring(j1, 1) = "á" Then 'ルート
                            g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + 15 * j1, 23 + yy - 8)
                            ck1 = True
                            g3.DrawLine(pen1b, xx + a + 15 + 15 * (j1 + 1), 25 + yy - 9, xx + a + 15 + 15 * (j1 + 1) + 25, 25 + yy - 9)
                        Else
                            If ck1 = False Then
                                g3.DrawString(bb.Substring(j1, 1), fnt, Brushes.Black, xx + a + 5 + 15 * j1, 23 + yy - 12)
                            Else
                                g3.DrawString(bb.Substring(j1, 1), fnt, Brushes.Black, xx + a + 5 + 15 * j1, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' The bar length follows the denominator at 13 px per character plus 5. b
                    ' counts the denominator length plus 1.
                    d = (bb.ToString.Length * 13) + 5
                    g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + d + 13, 25 + yy - 12)
                    a = a + d + 7 + 5
                    b = b + bb.ToString.Length + 1
                Else
                    Dim k1 As Integer, k7 As Integer, k262 As Integer, l9 As Integer
                    Dim m5 As Integer, m9 As Integer, n5 As Integer
                    ' When the numerator is at least as long, the denominator is shifted right by
                    ' m5 (7 px per character of difference) plus n5, which is 2 px when the
                    ' numerator holds a root. Example aa=12, bb=5: m5=7, d=33, the bar runs from
                    ' a+5 to a+40, the cursor advances 40 and b grows by 3.
                    m5 = (aa.ToString.Length - bb.ToString.Length) * 7  '分子

                    k1 = xx + a + 5
                    k262 = 0
                    k7 = 0
                    l9 = 0
                    n5 = 0
                    m9 = 0
                    For j1 = 0 To (aa.Length - 1)
                        If aa.Substring(j1, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, k1, yy - 12)
                            k7 = k1 + 15 + 5
                            k1 = k1 + 15 + 2
                            k262 = 6
                            n5 = 2
                        ElseIf aa.Substring(j1, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, k1, yy - 12 - 2)
                            g3.DrawString("-", fnt, Brushes.Black, k1, yy - 12 + 8)
                            k1 = k1 + 14
                        ElseIf aa.Substring(j1, 1) = "^" Then   '２乗
                            g3.DrawString("2", fntt, Brushes.Black, k1 + 4, yy - 12)
                            k1 = k1 + 10
                        ElseIf aa.Substring(j1, 1) >= "a" And aa.Substring(j1, 1) <= "z" Then 'アルファベット 2018.6.23
                            g3.DrawString(aa.Substring(j1, 1), fntcc, Brushes.Black, k1, yy - 12 - 5 + 2)
                            k1 = k1 + 14
                        Else
                            g3.DrawString(aa.Substring(j1, 1), fnt, Brushes.Black, k1, yy - 12)
                            k1 = k1 + 14
                        End If
                        If k262 = 6 Then
                            If aa.Substring(j1, 1) = "+" Or aa.Substring(j1, 1) = "-" Then
                                m9 = k1 + 5 - 14
                            End If
                        End If
                    Next
                    If k262 = 6 Then
                        ' Here k1 already includes the start offset, so l9 needs no m5.
                        l9 = k1 + 5
                        If l9 > m9 And m9 > 0 Then
                            g3.DrawLine(pen1b, k7, yy - 12 + 1, m9, yy - 12 + 1)
                        Else
                            g3.DrawLine(pen1b, k7, yy - 12 + 1, l9, yy - 12 + 1)
                        End If
                    End If
                    For j1 = 0 To (bb.Length - 1)
                        If bb.Substring(j1, 1) >= "a" And bb.Substring(j1, 1) <= "z" Then 'アルファベット 2018.6.23
                            g3.DrawString(bb.Substring(j1, 1), fntcc, Brushes.Black, xx + a + 5 + m5 + n5 + 15 * j1, 23 + yy - 12 - 5 + 2)
                        ElseIf bb.Substring(j1, 1) = "^" Then  '２乗
                            g3.DrawString("2", fntt, Brushes.Black, xx + a + 5 + m5 + n5 + 15 * j1, 23 + yy - 12 + 2)
                        ElseIf bb.Substring(j1, 1) = "ß" Then 'ルート
                            g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + m5 + n5 + 15 * j1, 23 + yy - 8)
                            ck1 = True
                            g3.DrawLine(pen1b, xx + a + 15 + m5 + n5 + 15 * (j1 + 1), 25 + yy - 9, xx + a + 15 + m5 + n5 + 15 * (j1 + 1) + 10, 25 + yy - 9)
                        ElseIf bb.Substring(j1, 1) = "á" Then 'ルート
                            g3.DrawString("√", fnt, Brushes.Black, xx + a + 5 + m5 + n5 + 15 * j1, 23 + yy - 8)
                            ck1 = True
                            g3.DrawLine(pen1b, xx + a + 15 + m5 + n5 + 15 * (j1 + 1), 25 + yy - 9, xx + a + 15 + m5 + n5 + 15 * (j1 + 1) + 25, 25 + yy - 9)
                        Else
                            If ck1 = False Then
                                g3.DrawString(bb.Substring(j1, 1), fnt, Brushes.Black, xx + a + 5 + m5 + n5 + 15 * j1, 23 + yy - 12)
                            Else
                                g3.DrawString(bb.Substring(j1, 1), fnt, Brushes.Black, xx + a + 5 + m5 + n5 + 15 * j1, 23 + yy - 8)
                            End If
                        End If
                    Next
                    d = (aa.ToString.Length * 14) + 5
                    ' k262 lengthens the bar by 6 px when the numerator has a root. The cursor
                    ' advance matches the bar's right end.
                    g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + d + 7 + k262, 25 + yy - 12)
                    a = a + d + 7 + 5 + k262 - 5
                    b = b + aa.ToString.Length + 1
                End If
            Else   '30
                ' Any other character is drawn in fnt. When LenB agrees with its length it is
                ' half-width (14 px, 1 unit). Otherwise it is wide (28 px, 2 units), except °
                ' which advances 12 px.
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + a, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    a = a + 14
                    b = b + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        a = a + 12
                    Else
                        a = a + 28
                    End If
                    b = b + 2
                End If
            End If
            ' For example, su=10 breaks once b reaches 20 or a exceeds 270 px. If the next
            ' character is one of these punctuation marks, it is drawn at the end of the current
            ' line rather than starting the next.
            If b >= su * 2 Or a > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + a, yy)
                    ' Appending a space and then removing the current character puts the
                    ' punctuation first. The removal at the loop's end then consumes it, and st
                    ' keeps its length.
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                d = a
                b = 0
                yy = yy + c
                a = 0
            End If
            st = st.Remove(0, 1)
        Next
        ' The scratch bitmap and its Graphics are created and released here; g3 is not disposed.
        gr.Dispose()
        ans.Dispose()
    End Sub

#End Region


#Region "#関数"

    ''' <summary>
    ''' Least common multiple computed as a*b/gcd. Example 4 and 6: the common divisor 2 gives 2*3*2
    ''' = 12. The scan runs to at least 200 and at least min(|a|,|b|), so the gcd is reached
    ''' whenever both are nonzero. If one argument is 0 the result is 0, and the sign follows the
    ''' product of the arguments.
    ''' </summary>
    Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer  '最小公倍数

        Dim j3 As Integer

        ' j3 ends as the largest j dividing both. j = 1 always divides, so j3 is never 0 and the
        ' divisions below are exact.
        For j = 1 To Math.Max(200, Math.Min(Math.Abs(aa), Math.Abs(bb)))
            If aa Mod j = 0 And bb Mod j = 0 Then
                j3 = j
            End If
        Next j

        aa = CInt(aa / j3)
        bb = CInt(bb / j3)

        ' The product is an Integer, so an LCM beyond Integer range raises OverflowException under
        ' VB's default overflow checks.
        Smallbai = aa * bb * j3

    End Function


#End Region


End Class
