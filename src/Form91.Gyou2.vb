' Renders a string with inline markers as formula-style text onto the form-level Graphics g. Gyou2
' walks the string one character at a time and branches on marker characters. Each branch draws
' small digits, stretched brackets, radicals with bars, arcs or stacked fractions, then advances a
' pixel position (x1) and a width count (x2) that together decide when to wrap to the next line.
' LenB supplies the half-width versus full-width test for ordinary characters, and Gkakko draws a
' stretched brace on its own. Both drawing methods use the fields g, fnt, fntc, fntcc, fnti, fntt
' and pen1b, which must be ready before they are called.
Partial Public Class Form91
    Inherits Form

    ''' <summary>
    ''' Counts bytes in Shift_JIS, so a character whose count exceeds its length is full width; for
    ''' example "A" gives 1 and "あ" gives 2, and Gyou2 uses this to choose a 14 or 28 pixel advance.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Draws a tall "{" on g, stretched to height bai at a fixed 30 width, shifted up-left by (10, 13).
    ''' </summary>
    Public Sub Gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)

        ' The glyph is drawn into a small white bitmap first so that DrawImage can stretch it
        ' vertically to bai; for example, bai 120 doubles its 60 pixel height. The white fill also
        ' blanks whatever lies under the target rectangle on g.
        Dim bmp As Bitmap
        bmp = New Bitmap(30, 60)
        Dim g2 As Graphics
        g2 = Graphics.FromImage(bmp)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(bmp, xx - 10, yy - 13, 30, bai)
        ' The scratch objects are released only after DrawImage has copied their pixels onto g.
        g2.Dispose()
        bmp.Dispose()

    End Sub


    ''' <summary>
    ''' Draws st from (xx, yy) and wraps 40 pixels lower once a line holds su*2 width units or x1
    ''' passes 27*su pixels. x1 is the pixel advance on the current line and x2 is the width count.
    ''' The scratch bitmap and g2 are reused by every bracket branch.
    ''' </summary>
    Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim ya, yc As Integer
        Dim x1, x2, x4, xx2, xx3, ru, l4, m2, m3, xos, fuka, a As Integer
        Dim f1 As String
        Dim ss, s1 As String
        Dim bmp As New Bitmap(50, 100)
        Dim g2 As Graphics = System.Drawing.Graphics.FromImage(bmp)
        Dim ring As Boolean

        ' Empty input draws nothing, and the scratch objects are disposed on this exit as well.
        If st = "" Then g2.Dispose() : bmp.Dispose() : Exit Sub
        ring = False
        yc = 40
        ' Every glyph is placed relative to this shifted yy: numerators at yy-12, denominators at
        ' yy+11, fraction bars at yy+13.
        yy = 12 + yy
        x1 = 0
        x2 = 0
        ' The loop bound is read once, so the loop runs as many times as st had characters on
        ' entry. Each pass drops the head character at the bottom. Branches that consume a whole
        ' segment pad st with spaces so that the later Remove(0, 1) calls always find a character,
        ' because Remove on an empty string throws.
        For i1 = 1 To st.Length
            ' Þ and Ý only switch ring, which later lowers plain denominator characters. They draw
            ' nothing and do not advance x1 or x2.
            If Strings.Left(st, 1) = "Þ" Then
                ring = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                ring = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i1) < "{" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x1, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x1 = x1 + 22
                Else
                    x1 = x1 + 15

                End If
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' Trace of "$ab$c": after the opener is dropped and spaces are added, ya = 2 and
                ' s1 = "ab". st becomes "$c" plus padding, and the closing $ is dropped at the
                ' loop bottom. The segment is drawn in fnti at 32 pixels per character.
                st = st.Remove(0, 1) + "   "
                ya = st.IndexOf("$")
                s1 = Strings.Left(st, ya)
                ss = ""
                For i2 = 1 To s1.Length + 2

                    ss = ss + " "
                Next i2
                st = st.Remove(0, ya) + ss
                g.DrawString(s1, fnti, Brushes.Black, xx + x1 + 3, yy)
                x1 = x1 + s1.Length * 32
                x2 = x2 + s1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 in fntt, 12 pixels above the line. ~ and ¡ draw 3
                ' and 4 level with the line. All of them advance 12 pixels.
                g.DrawString("2", fntt, Brushes.Black, xx + x1 + 3, yy - 12)
                x1 = x1 + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + x1 + 3, yy - 12)
                x1 = x1 + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + x1 + 3, yy)
                x1 = x1 + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, Brushes.Black, xx + x1 + 3, yy)
                x1 = x1 + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' The bracket is drawn into the 50x100 scratch bitmap, which is first cleared to
                ' white so the previous bracket does not show through. It is then stretched to
                ' 50x200, doubling its height. Opening brackets advance 11 pixels and closing ones
                ' 12.
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bmp, xx + x1 + 5, yy - 12, 50, 200)
                x1 = x1 + 11
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bmp, xx + x1 + 3, yy - 12, 50, 200)
                x1 = x1 + 14 - 5 + 3
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bmp, xx + x1 + 5, yy - 12, 50, 200)
                x1 = x1 + 11
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bmp, xx + x1 + 3, yy - 12, 50, 200)
                x1 = x1 + 14 - 5 + 3
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                ya = st.IndexOf("&")
                s1 = Strings.Left(st, ya)
                ss = ""
                For i2 = 1 To s1.Length + 2

                    ss = ss + " "
                Next i2
                st = st.Remove(0, ya) + ss
                ' Draws a radical, then its operand s1. xos keeps the x where the operand begins
                ' so the closing line spans exactly the operand.
                g.DrawString("√", fnt, Brushes.Black, xx + x1 + 3, yy)
                x1 = x1 + 22
                xos = x1
                For i2 = 1 To s1.Length
                    ' Operand letters use fntcc, and ^ becomes a small 2. Characters from "("
                    ' through "9" take 14 pixels, and anything else takes 28. s1 is consumed from
                    ' the front on each pass.
                    If Strings.Left(s1, 1) >= "a" And Strings.Left(s1, i1) < "{" Then
                        g.DrawString(Strings.Left(s1, 1), fntcc, Brushes.Black, xx + x1, yy - 6 + 2)
                        If Strings.Left(s1, 1) = "m" Or Strings.Left(s1, 1) = "w" Then
                            x1 = x1 + 22
                        Else
                            x1 = x1 + 15
                        End If
                        x2 = x2 + 1
                    ElseIf Strings.Left(s1, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + x1 + 3, yy)
                        x1 = x1 + 12
                        x2 = x2 + 1
                    Else
                        g.DrawString(Strings.Left(s1, 1), fnt, Brushes.Black, xx + x1, yy)
                        If Strings.Left(s1, 1) >= "(" And Strings.Left(s1, i1) < ":" Then
                            x1 = x1 + 14
                            x2 = x2 + 1
                        Else
                            x1 = x1 + 28
                            x2 = x2 + 1
                        End If
                    End If
                    s1 = s1.Remove(0, 1)
                Next
                ' The bar runs from the operand's start to the final x1, one pixel below yy, which
                ' is the top edge used by DrawString.
                g.DrawLine(pen1b, xx + xos, yy + 1, xx + x1, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                ya = st.IndexOf("@")
                s1 = Strings.Left(st, ya)
                ss = ""
                For i2 = 1 To s1.Length + 2

                    ss = ss + " "
                Next i2
                st = st.Remove(0, ya) + ss

                ' The segment between @ markers is drawn as one string in fnt, advancing 16 pixels
                ' and one unit per character.
                g.DrawString(s1, fnt, Brushes.Black, xx + x1 + 3, yy)

                x1 = x1 + s1.Length * 16
                x2 = x2 + s1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                ya = st.IndexOf("¢")
                s1 = Strings.Left(st, ya)
                ss = ""
                For i2 = 1 To s1.Length + 2

                    ss = ss + " "
                Next i2
                st = st.Remove(0, ya) + ss

                g.DrawString(s1, fnt, Brushes.Black, xx + x1 + 3, yy)
                ' DrawArc measures angles clockwise from the x axis, so 185 to 355 is the upper
                ' half of a 10 pixel high ellipse bowing over the text. Its width is 24 for a
                ' two-character segment and 36 otherwise.
                If s1.Length = 2 Then
                    g.DrawArc(pen1b, xx + x1 + 8, yy - 2, 12 * 2, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + x1 + 8, yy - 2, 12 * 3, 10, 185, 170)
                End If
                x1 = x1 + s1.Length * 16
                x2 = x2 + s1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Stacks a plus over a minus 10 pixels apart, advancing 17 pixels.
                g.DrawString("+", fnt, Brushes.Black, xx + x1 + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + x1 + 3, yy + 8)
                x1 = x1 + 17
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + x1 + 3, yy)
                x1 = x1 + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + x1 + 3, yy - 12)
                x1 = x1 + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + x1 + 3, yy - 12)
                x1 = x1 + 12
                x2 = x2 + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' Trace of "#1/2#x": s1 = "1" and f1 = "2". st continues from the closing #, which
                ' the loop bottom drops, followed by padding.
                st = st.Remove(0, 1) + "  "
                ya = st.IndexOf("/")
                s1 = Strings.Left(st, ya)
                st = st.Remove(0, ya + 1) + "                   　  "
                ya = st.IndexOf("#")
                f1 = Strings.Left(st, ya)
                st = st.Remove(0, ya) + "                    　 "
                x1 = x1 + 2
                ' A numerator of "0" draws only "0". A denominator of "1" draws the numerator
                ' inline. Anything else becomes a stacked fraction.
                If s1 = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + x1, yy)
                    x1 = x1 + 15
                    x2 = x2 + 1
                ElseIf f1 = "1" Then
                    g.DrawString(s1, fnt, Brushes.Black, xx + x1, yy)
                    x1 = x1 + s1.Length * 15
                    x2 = x2 + s1.ToString.Length
                Else
                    If s1.ToString.Length < f1.ToString.Length Then
                        ' When the numerator is shorter, fuka shifts it right by 7 pixels per
                        ' missing character to centre it. For example, s1 "1" over f1 "12" gives
                        ' fuka 7.
                        fuka = (f1.ToString.Length - s1.ToString.Length) * 7
                        xx2 = xx + x1 + 5
                        xx3 = 0
                        ru = 0
                        m3 = 0
                        x4 = 0
                        m2 = 0
                        For i2 = 0 To s1.Length - 1
                            ' At a √, ru and xos record where the bar starts. l4 counts the
                            ' characters from the first √ to the end, and the bar is 15*l4-7
                            ' pixels long; for example, "√3" gives l4 = 2 and a 23 pixel bar.
                            If s1.Substring(i2, 1) = "√" Then
                                g.DrawString("√", fnt, Brushes.Black, xx2 + fuka, yy - 12)
                                ru = xx2 + 15 + 5
                                xx2 = xx2 + 15 + 2
                                xx3 = 6
                                x4 = 2
                                xos = xx2
                                l4 = s1.Length - s1.IndexOf("√")
                            ElseIf s1.Substring(i2, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, xx2 + fuka, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, xx2 + fuka, yy - 4)
                                xx2 = xx2 + 14
                            ElseIf s1.Substring(i2, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, xx2 + fuka + 4, yy - 12)
                                xx2 = xx2 + 10
                            ElseIf s1.Substring(i2, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, xx2 + fuka + 4, yy - 12)
                                xx2 = xx2 + 10
                            ElseIf s1.Substring(i2, 1) >= "a" And s1.Substring(i2, 1) <= "z" Then
                                g.DrawString(s1.Substring(i2, 1), fntcc, Brushes.Black, xx2 + fuka, yy - 12 - 5 + 2)
                                xx2 = xx2 + 14
                            Else
                                g.DrawString(s1.Substring(i2, 1), fnt, Brushes.Black, xx2 + fuka, yy - 12)
                                xx2 = xx2 + 14
                            End If
                            If xx3 = 6 Then
                                If s1.Substring(i2, 1) = "+" Or s1.Substring(i2, 1) = "-" Then
                                    m2 = xx2 + 5 - 14
                                End If
                            End If
                        Next
                        If s1.IndexOf("√") >= 0 Then

                            g.DrawLine(pen1b, xos + fuka, yy - 11, xos + fuka + 15 * l4 - 7, yy - 11)
                        End If
                        ' Denominator characters sit at a fixed 15 pixel spacing. ß and á draw a
                        ' radical with a 10 or 25 pixel bar one slot to the right. They also set
                        ' ring, which lowers later plain characters from yy+11 to yy+15 for the
                        ' rest of the call unless Ý clears it.
                        For i2 = 0 To f1.Length - 1
                            If f1.Substring(i2, 1) >= "a" And f1.Substring(i2, 1) <= "z" Then
                                g.DrawString(f1.Substring(i2, 1), fntcc, Brushes.Black, xx + x1 + 5 + 15 * i2, 23 + yy - 12 - 5 + 2)
                            ElseIf f1.Substring(i2, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, xx + x1 + 5 + 15 * i2, 23 + yy - 12 + 2)
                            ElseIf f1.Substring(i2, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, xx + x1 + 5 + 15 * i2, 23 + yy - 12 + 2)
                            ElseIf f1.Substring(i2, 1) = "ß" Then
                                g.DrawString("√", fnt, Brushes.Black, xx + x1 + 5 + 15 * i2, 23 + yy - 8)
                                ring = True
                                g.DrawLine(pen1b, xx + x1 + 15 + 15 * (i2 + 1), 25 + yy - 9, xx + x1 + 15 + 15 * (i2 + 1) + 10, 25 + yy - 9)
                            ElseIf f1.Substring(i2, 1) = "á" Then
                                g.DrawString("√", fnt, Brushes.Black, xx + x1 + 5 + 15 * i2, 23 + yy - 8)
                                ring = True
                                g.DrawLine(pen1b, xx + x1 + 15 + 15 * (i2 + 1), 25 + yy - 9, xx + x1 + 15 + 15 * (i2 + 1) + 25, 25 + yy - 9)
                            ElseIf ring = False Then
                                g.DrawString(f1.Substring(i2, 1), fnt, Brushes.Black, xx + x1 + 5 + 15 * i2, 23 + yy - 12)
                            Else
                                g.DrawString(f1.Substring(i2, 1), fnt, Brushes.Black, xx + x1 + 5 + 15 * i2, 23 + yy - 8)
                            End If
                        Next
                        ' The bar width comes from the denominator. For example, f1 "12" gives a =
                        ' 31, the line spans x1+5 to x1+44, and x1 advances 43.
                        a = f1.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + x1 + 5, 25 + yy - 12, xx + x1 + a + 13, 25 + yy - 12)
                        x1 = x1 + a + 7 + 5

                        x2 = x2 + f1.ToString.Length + 1
                    Else
                        ' When the numerator is at least as long, fuka moves the denominator right
                        ' instead, and the numerator starts unshifted.
                        fuka = (s1.ToString.Length - f1.ToString.Length) * 7
                        xx2 = xx + x1 + 5
                        xx3 = 0
                        ru = 0
                        m3 = 0
                        x4 = 0
                        m2 = 0
                        For i2 = 0 To s1.Length - 1
                            If s1.Substring(i2, 1) = "√" Then
                                g.DrawString("√", fnt, Brushes.Black, xx2, yy - 12)
                                ru = xx2 + 15 + 5
                                xx2 = xx2 + 15 + 2
                                xx3 = 6
                                ' x4 nudges the denominator 2 pixels right when the numerator
                                ' contains a radical.
                                x4 = 2
                            ElseIf s1.Substring(i2, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, xx2, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, xx2, yy - 4)
                                xx2 = xx2 + 14
                            ElseIf s1.Substring(i2, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, xx2 + 4, yy - 12)
                                xx2 = xx2 + 10
                            ElseIf s1.Substring(i2, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, xx2 + 4, yy - 12)
                                xx2 = xx2 + 10
                            ElseIf s1.Substring(i2, 1) >= "a" And s1.Substring(i2, 1) <= "z" Then
                                g.DrawString(s1.Substring(i2, 1), fntcc, Brushes.Black, xx2, yy - 12 - 5)
                                xx2 = xx2 + 14
                            Else
                                g.DrawString(s1.Substring(i2, 1), fnt, Brushes.Black, xx2, yy - 12)
                                xx2 = xx2 + 14
                            End If
                            ' Once a radical has been seen, m2 keeps 5 pixels past the start of
                            ' the last + or - so the radical's bar can stop there.
                            If xx3 = 6 Then
                                If s1.Substring(i2, 1) = "+" Or s1.Substring(i2, 1) = "-" Then
                                    m2 = xx2 + 5 - 14
                                End If

                            End If

                        Next
                        ' Example "√3+1" starting at X: ru = X+20, m2 = X+36 after the '+', and m3
                        ' = X+64. The bar therefore stops at the sign and covers only "3". Without
                        ' a sign, m2 stays 0 and the bar runs to m3.
                        If xx3 = 6 Then
                            m3 = xx2 + 5
                            If m3 > m2 And m2 > 0 Then

                                g.DrawLine(pen1b, ru, yy - 11, m2, yy - 11)
                            Else


                                g.DrawLine(pen1b, ru, yy - 11, m3, yy - 11)
                            End If
                        End If
                        For i2 = 0 To f1.Length - 1
                            If f1.Substring(i2, 1) >= "a" And f1.Substring(i2, 1) <= "z" Then
                                g.DrawString(f1.Substring(i2, 1), fntcc, Brushes.Black, xx + x1 + 5 + fuka + x4 + 15 * i2, 23 + yy - 12 - 5 + 2)
                            ElseIf f1.Substring(i2, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, xx + x1 + 5 + fuka + x4 + 15 * i2, 23 + yy - 12 + 2)
                            ElseIf f1.Substring(i2, 1) = "~" Then
                                g.DrawString("3", fntt, Brushes.Black, xx + x1 + 5 + fuka + x4 + 15 * i2, 23 + yy - 12 + 2)
                            ElseIf f1.Substring(i2, 1) = "ß" Then
                                g.DrawString("√", fnt, Brushes.Black, xx + x1 + 5 + fuka + x4 + 15 * i2, 23 + yy - 8)
                                ring = True
                                g.DrawLine(pen1b, xx + x1 + 15 + fuka + x4 + 15 * (i2 + 1), 25 + yy - 9, xx + x1 + 15 + fuka + x4 + 15 * (i2 + 1) + 10, 25 + yy - 9)
                            ElseIf f1.Substring(i2, 1) = "á" Then
                                g.DrawString("√", fnt, Brushes.Black, xx + x1 + 5 + fuka + x4 + 15 * i2, 23 + yy - 8)
                                ring = True
                                g.DrawLine(pen1b, xx + x1 + 15 + fuka + x4 + 15 * (i2 + 1), 25 + yy - 9, xx + x1 + 15 + fuka + x4 + 15 * (i2 + 1) + 25, 25 + yy - 9)
                            ElseIf ring = False Then
                                g.DrawString(f1.Substring(i2, 1), fnt, Brushes.Black, xx + x1 + 5 + fuka + x4 + 15 * i2, 23 + yy - 12)
                            Else
                                g.DrawString(f1.Substring(i2, 1), fnt, Brushes.Black, xx + x1 + 5 + fuka + x4 + 15 * i2, 23 + yy - 8)
                            End If
                        Next
                        ' The bar width comes from the numerator, and xx3 (6 after a radical)
                        ' widens both the bar and the advance. For example, "ab" without a radical
                        ' gives a = 33, a line from x1+5 to x1+40, and a 40 pixel advance.
                        a = s1.ToString.Length * 14 + 5

                        g.DrawLine(pen1b, xx + x1 + 5, 25 + yy - 12, xx + x1 + a + 7 + xx3, 25 + yy - 12)
                        x1 = x1 + a + 7 + 5 + xx3 - 5
                        x2 = x2 + s1.ToString.Length + 1
                    End If
                End If
            Else
                ' Plain characters are drawn in fnt. Single-byte ones take 14 pixels and one unit,
                ' and double-byte ones take two units and 28 pixels, except ° at 12.
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x1, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x1 = x1 + 14

                    x2 = x2 + 1

                Else
                    If Strings.Left(st, 1) = "°" Then
                        x1 = x1 + 12
                    Else
                        x1 = x1 + 28
                    End If
                    x2 = x2 + 2
                End If
            End If
            ' For example, su = 10 wraps after 20 units or once x1 exceeds 270 pixels, whichever
            ' comes first.
            If x2 >= su * 2 Or x1 > 27 * su Then

                ' If the next character is closing punctuation, it is drawn at the end of this
                ' line. Padding and dropping the head here lets the loop-bottom Remove discard
                ' that punctuation, so it never opens the next line.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x1, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                xx3 = x1
                x2 = 0
                ' A new line starts yc (40) pixels lower, with both counters reset.
                yy = yy + yc
                x1 = 0
            End If
            ' Drops the character just handled so the next pass reads the following one.
            st = st.Remove(0, 1)
        Next
        ' The scratch bitmap and its Graphics are disposed only after every character has been
        ' drawn.
        g2.Dispose()
        bmp.Dispose()
    End Sub


End Class
