' Draws a string carrying single-character markup onto the form's g3 surface, one character per
' pass, moving a horizontal pen offset and a width counter and starting a new line when either
' passes the limit set by su. The markers select exponents, brackets stretched to double height,
' square roots with an overline, arced and alternate-font runs, plus-minus signs and stacked
' fractions, where the shorter of numerator and denominator is shifted toward the centre. The flag
' bl is set by the Þ/Ý markers and read only when drawing fraction denominators, where it lowers
' plain characters. Smallbai is independent of the drawing and returns the least common multiple
' of two integers by way of their greatest common divisor.
Partial Public Class Form131
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xx,yy is the starting point, st the marked-up text and su the line capacity in full-width
    ''' characters; st is consumed from the front, so its first character is the one handled in each
    ''' pass.
    ''' </summary>
    Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' ss is the x offset from xx in pixels and bb the width count in half-width units; a wrap
        ' resets both to zero.
        Dim aa, bb, cc, dd, ee, fff, ss, ttt, y, cou, ff, tt, sss, ecou, sheft4, eeee As Integer
        Dim ssss As String
        Dim stt, mozi As String
        ' Scratch image for the bracket markers: a glyph is drawn into this 50x100 bitmap and then
        ' stretched onto g3 at 50x200, so the bracket is twice the normal height.
        Dim bitmap As Bitmap = New Bitmap(50, 100)
        Dim graphic As Drawing.Graphics = Graphics.FromImage(bitmap)
        ' Line pitch: each wrap moves yy down 40 pixels.
        cc = 40
        yy = 12 + yy
        ss = 0
        bb = 0
        Dim bl As Boolean
        ' The bound is fixed from the starting length. Multi-character markers remove several
        ' characters in one pass, so they append spaces to keep st from running out before the
        ' loop ends, and those spaces are drawn as blanks after the real text.
        For i = 1 To st.Length
            ' Þ and Ý draw nothing; they only set bl, which later decides how low plain
            ' denominator characters sit inside # fractions.
            If Strings.Left(st, 1) = "Þ" Then
                bl = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                bl = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + ss, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    ss = ss + 22
                Else
                    ss = ss + 15
                End If
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' $text$: the marker is dropped and the run up to the closing $ becomes mozi. The
                ' run is replaced by mozi.Length+2 spaces, and the closing $ stays at the front
                ' for the Remove at the loop's end. Example: "$ab$c" gives mozi "ab" and the x
                ' offset grows by 64.
                st = st.Remove(0, 1) + "   "
                ee = st.IndexOf("$")
                mozi = Strings.Left(st, ee)
                stt = ""
                For j = 1 To mozi.Length + 2
                    stt = stt & " "
                Next
                st = st.Remove(0, ee) + stt
                g3.DrawString(mozi, fnti, Brushes.Black, xx + ss + 3, yy)
                ss = ss + mozi.Length * 32
                bb = bb + mozi.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw 2 and 3 in fntt, raised 12 pixels as exponents, each taking 12
                ' pixels and one unit.
                g3.DrawString("2", fntt, Brushes.Black, xx + ss + 3, yy - 12)
                ss = ss + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + ss + 3, yy - 12)
                ss = ss + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ' ~ and ¡ draw 3 and 4 in fntt on the text line instead of raised.
                g3.DrawString("3", fntt, Brushes.Black, xx + ss + 3, yy)
                ss = ss + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fntt, Brushes.Black, xx + ss + 3, yy)
                ss = ss + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Clearing to white first keeps the previous bracket from showing through the
                ' stretched image; the negative x shifts the glyph left inside the bitmap.
                graphic.FillRectangle(Brushes.White, 0, 0, 50, 100)
                graphic.DrawString("(", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bitmap, xx + ss + 5, yy - 12, 50, 200)
                ss = ss + 11
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                graphic.FillRectangle(Brushes.White, 0, 0, 50, 100)
                graphic.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bitmap, xx + ss + 3, yy - 12, 50, 200)
                ' The closing bracket advances 12 pixels (14-5+3), one more than the opening one.
                ss = ss + 14 - 5 + 3
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                graphic.FillRectangle(Brushes.White, 0, 0, 50, 100)
                graphic.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bitmap, xx + ss + 5, yy - 12, 50, 200)
                ss = ss + 11
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                graphic.FillRectangle(Brushes.White, 0, 0, 50, 100)
                graphic.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bitmap, xx + ss + 3, yy - 12, 50, 200)
                ss = ss + 14 - 5 + 3
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' &text&: a root sign followed by its radicand under an overline; the run is cut
                ' out of st with the same space padding as for $.
                st = st.Remove(0, 1) + "   "
                ee = st.IndexOf("&")
                mozi = Strings.Left(st, ee)
                stt = ""
                For j = 1 To mozi.Length + 2
                    stt = stt & " "
                Next
                st = st.Remove(0, ee) + stt
                g3.DrawString("√", fnt, Brushes.Black, xx + ss + 3, yy)
                ss = ss + 22
                ' sheft4 records where the radicand starts, so the overline drawn after the inner
                ' loop spans from there to the final x offset.
                sheft4 = ss
                For j = 1 To mozi.Length
                    If Strings.Left(mozi, 1) >= "a" And Strings.Left(mozi, i) < "{" Then
                        g3.DrawString(Strings.Left(mozi, 1), fntcc, Brushes.Black, xx + ss, yy - 6 + 2)
                        If Strings.Left(mozi, 1) = "m" Or Strings.Left(mozi, 1) = "w" Then
                            ss = ss + 22
                        Else
                            ss = ss + 15
                        End If
                        bb = bb + 1
                    ElseIf Strings.Left(mozi, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + ss + 3, yy)
                        ss = ss + 12
                        bb = bb + 1
                    Else
                        g3.DrawString(Strings.Left(mozi, 1), fnt, Brushes.Black, xx + ss, yy)
                        ' Characters from ( through 9, which covers the digits and several
                        ' operators, take half of the 28-pixel width.
                        If Strings.Left(mozi, 1) >= "(" And Strings.Left(mozi, i) < ":" Then
                            ss = ss + 28 \ 2
                            bb = bb + 1
                        Else
                            ss = ss + 28
                            bb = bb + 1
                        End If
                    End If
                    ' mozi is consumed from the front so its first character is the current one.
                    mozi = mozi.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + sheft4, yy + 1, xx + ss, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                ' @text@ draws the run in fnt at a flat 16 pixels per character.
                st = st.Remove(0, 1) + "   "
                ee = st.IndexOf("@")
                mozi = Strings.Left(st, ee)
                stt = ""
                For j = 1 To mozi.Length + 2
                    stt = stt & " "
                Next
                st = st.Remove(0, ee) + stt
                g3.DrawString(mozi, fnt, Brushes.Black, xx + ss + 3, yy)
                ss = ss + mozi.Length * 16
                bb = bb + mozi.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                ee = st.IndexOf("¢")
                mozi = Strings.Left(st, ee)
                stt = ""
                For j = 1 To mozi.Length + 2
                    stt = stt & " "
                Next
                st = st.Remove(0, ee) + stt
                g3.DrawString(mozi, fnt, Brushes.Black, xx + ss + 3, yy)
                ' ¢text¢ draws the run with an arc above it: 24 pixels wide for two characters and
                ' 36 otherwise, sweeping 170 degrees from 185 so it forms an upper cap.
                If mozi.Length = 2 Then
                    g3.DrawArc(pen1b, xx + ss + 8, yy - 2, 12 * 2, 10, 180 + 5, 180 - 10)
                Else
                    g3.DrawArc(pen1b, xx + ss + 8, yy - 2, 12 * 3, 10, 180 + 5, 180 - 10)
                End If
                ss = ss + mozi.Length * 16
                bb = bb + mozi.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks + over - to form a plus-minus sign 17 pixels wide.
                g3.DrawString("+", fnt, Brushes.Black, xx + ss + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + ss + 3, yy + 8)
                ss = ss + 17
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + ss + 3, yy)
                ss = ss + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + ss + 3, yy - 12)
                ss = ss + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + ss + 3, yy - 12)
                ss = ss + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' #num/den#: stt takes the numerator up to / and ssss the denominator up to the
                ' closing #. The padding added at each cut keeps st long enough for the fixed
                ' loop, and the closing # is left for the Remove at the loop's end.
                st = st.Remove(0, 1) + "  "
                ee = st.IndexOf("/")
                stt = Strings.Left(st, ee)
                st = st.Remove(0, ee + 1) + "                                       　  "
                ee = st.IndexOf("#")
                ssss = Strings.Left(st, ee)
                st = st.Remove(0, ee) + "                                    　 "
                ss = ss + 2
                ' A numerator of 0 is drawn alone as 0, and the denominator is not drawn.
                If stt = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + ss, yy)
                    ss = ss + 15
                    bb = bb + 1
                ElseIf ssss = "1" Then
                    g3.DrawString(stt, fnt, Brushes.Black, xx + ss, yy)
                    ss = ss + stt.Length * 15
                    bb = stt.ToString().Length + bb
                ElseIf stt.ToString().Length < ssss.ToString().Length Then
                    ' Numerator shorter than the denominator: sss shifts the numerator right by 7
                    ' pixels per missing character, half the 14-pixel numerator pitch, to centre
                    ' it. Example: 1/12 gives sss = 7.
                    sss = (ssss.ToString().Length - stt.ToString().Length) * 7
                    ' ecou is the absolute x of the next numerator glyph; numerator glyphs sit 12
                    ' pixels above yy.
                    ecou = xx + ss + 5
                    cou = 0
                    ff = 0
                    eeee = 0
                    tt = 0
                    fff = 0
                    For z = 0 To stt.Length - 1
                        ' A root sign sets ff to where its overline starts and cou to 6 to mark
                        ' that a root was seen. tt = 2 is an extra denominator shift used only in
                        ' the other branch.
                        If stt.Substring(z, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, ecou + sss, yy - 12)
                            ff = ecou + 15 + 5
                            ecou = ecou + 15 + 2
                            cou = 6
                            tt = 2
                        ElseIf stt.Substring(z, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, ecou + sss, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, ecou + sss, yy - 4)
                            ecou = ecou + 14
                        ElseIf stt.Substring(z, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, ecou + sss + 4, yy - 12 + 2)
                            ecou = ecou + 10
                        ElseIf stt.Substring(z, 1) >= "a" And stt.Substring(z, 1) <= "z" Then
                            g3.DrawString(stt.Substring(z, 1), fntcc, Brushes.Black, ecou + sss, yy - 12 - 5 + 2)
                            ecou = ecou + 14
                        Else
                            g3.DrawString(stt.Substring(z, 1), fnt, Brushes.Black, ecou + sss, yy - 12)
                            ecou = ecou + 14
                        End If
                        ' After a root, each + or - moves fff to 5 pixels past the start of that
                        ' sign, so the overline stops at the last sign instead of covering the
                        ' rest.
                        If cou = 6 Then
                            If stt.Substring(z, 1) = "+" Or stt.Substring(z, 1) = "-" Then
                                fff = ecou + 5 - 14
                            End If
                        End If
                    Next
                    If cou = 6 Then
                        eeee = ecou + 5
                        ' fff stays 0 unless a sign followed the root, and ecou only grows, so the
                        ' bar ends at that sign when one was found and 5 pixels past the numerator
                        ' otherwise.
                        If eeee > fff And fff > 0 Then
                            g3.DrawLine(pen1b, ff + sss, yy - 11, fff + sss, yy - 11)
                        Else
                            g3.DrawLine(pen1b, ff + sss, yy - 11, eeee + sss, yy - 11)
                        End If
                    End If
                    ' Denominator glyphs use a 15-pixel pitch, 11 pixels below yy, under the
                    ' fraction bar at yy+13.
                    For z = 0 To ssss.Length - 1
                        If ssss.Substring(z, 1) >= "a" And ssss.Substring(z, 1) <= "z" Then
                            g3.DrawString(ssss.Substring(z, 1), fntcc, Brushes.Black, xx + ss + 5 + 15 * z, 23 + yy - 12 - 5 + 2)
                        ElseIf ssss.Substring(z, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + ss + 5 + 15 * z, 23 + yy - 12 + 2)
                        ElseIf ssss.Substring(z, 1) = "ß" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + ss + 5 + 15 * z, 23 + yy - 8)
                            bl = True
                            g3.DrawLine(pen1b, xx + ss + 15 + 15 * (z + 1), 25 + yy - 9, xx + ss + 15 + 15 * (z + 1) + 10, 25 + yy - 9)
                        ElseIf ssss.Substring(z, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + ss + 5 + 15 * z, 23 + yy - 8)
                            bl = True
                            g3.DrawLine(pen1b, xx + ss + 15 + 15 * (z + 1), 25 + yy - 9, xx + ss + 15 + 15 * (z + 1) + 25, 25 + yy - 9)
                        Else
                            If Not bl Then
                                g3.DrawString(ssss.Substring(z, 1), fnt, Brushes.Black, xx + ss + 5 + 15 * z, 23 + yy - 12)
                            Else
                                g3.DrawString(ssss.Substring(z, 1), fnt, Brushes.Black, xx + ss + 5 + 15 * z, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' The bar is sized from the denominator: for a two-character denominator dd is
                    ' 31, the bar runs from 5 to 44 pixels past ss, and ss then advances 43.
                    dd = ssss.ToString().Length * 13 + 5
                    g3.DrawLine(pen1b, xx + ss + 5, 25 + yy - 12, xx + ss + dd + 13, 25 + yy - 12)
                    ss = ss + dd + 7 + 5
                    ' bb counts the denominator length plus one unit for the bar.
                    bb = ssss.ToString().Length + bb + 1
                Else
                    ' Numerator at least as long as the denominator: the numerator is drawn
                    ' unshifted, and sss, plus tt when the numerator holds a root, moves the
                    ' denominator instead.
                    sss = (stt.ToString().Length - ssss.ToString().Length) * 7
                    ecou = xx + ss + 5
                    cou = 0
                    ff = 0
                    eeee = 0
                    tt = 0
                    fff = 0
                    For z = 0 To stt.Length - 1
                        If stt.Substring(z, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, ecou, yy - 12)
                            ff = ecou + 15 + 5
                            ecou = ecou + 15 + 2
                            cou = 6
                            tt = 2
                        ElseIf stt.Substring(z, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, ecou, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, ecou, yy - 4)
                            ecou = ecou + 14
                        ElseIf stt.Substring(z, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, ecou + 4, yy - 12)
                            ecou = ecou + 10
                        ElseIf stt.Substring(z, 1) >= "a" And stt.Substring(z, 1) <= "z" Then
                            g3.DrawString(stt.Substring(z, 1), fntcc, Brushes.Black, ecou, yy - 12 - 5 + 2)
                            ecou = ecou + 14
                        Else
                            g3.DrawString(stt.Substring(z, 1), fnt, Brushes.Black, ecou, yy - 12)
                            ecou = ecou + 14
                        End If
                        If cou = 6 Then
                            If stt.Substring(z, 1) = "+" Or stt.Substring(z, 1) = "-" Then
                                fff = ecou + 5 - 14
                            End If
                        End If
                    Next
                    If cou = 6 Then
                        eeee = ecou + 5
                        If eeee > fff And fff > 0 Then
                            g3.DrawLine(pen1b, ff, yy - 11, fff, yy - 11)
                        Else
                            g3.DrawLine(pen1b, ff, yy - 11, eeee, yy - 11)
                        End If
                    End If
                    ' Same denominator rules as in the branch above, offset by sss+tt.
                    For z = 0 To ssss.Length - 1
                        If ssss.Substring(z, 1) >= "a" And ssss.Substring(z, 1) <= "z" Then
                            g3.DrawString(ssss.Substring(z, 1), fntcc, Brushes.Black, xx + ss + 5 + sss + tt + 15 * z, 23 + yy - 12 - 5 + 2)
                        ElseIf ssss.Substring(z, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + ss + 5 + sss + tt + 15 * z, 23 + yy - 12 + 2)
                        ElseIf ssss.Substring(z, 1) = "ß" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + ss + 5 + sss + tt + 15 * z, 23 + yy - 8)
                            bl = True
                            g3.DrawLine(pen1b, xx + ss + 15 + sss + tt + 15 * (z + 1), 25 + yy - 9, xx + ss + 15 + sss + tt + 15 * (z + 1) + 10, 25 + yy - 9)
                        ElseIf ssss.Substring(z, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + ss + 5 + sss + tt + 15 * z, 23 + yy - 8)
                            bl = True
                            g3.DrawLine(pen1b, xx + ss + 15 + sss + tt + 15 * (z + 1), 25 + yy - 9, xx + ss + 15 + sss + tt + 15 * (z + 1) + 25, 25 + yy - 9)
                        Else
                            If Not bl Then
                                g3.DrawString(ssss.Substring(z, 1), fnt, Brushes.Black, xx + ss + 5 + sss + tt + 15 * z, 23 + yy - 12)
                            Else
                                g3.DrawString(ssss.Substring(z, 1), fnt, Brushes.Black, xx + ss + 5 + sss + tt + 15 * z, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' Example √3/2: stt has two characters and ssss one, so sss is 7, cou 6 and tt
                    ' 2. dd is 33, the bar runs from 5 to 46 pixels past ss, the 2 is drawn 14
                    ' pixels past ss, and ss advances 46.
                    dd = stt.ToString().Length * 14 + 5
                    g3.DrawLine(pen1b, xx + ss + 5, 25 + yy - 12, xx + ss + dd + 7 + cou, 25 + yy - 12)
                    ss = ss + dd + 7 + 5 + cou - 5
                    bb = stt.ToString().Length + bb + 1
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + ss, yy)
                ' A character whose Length equals its LenB counts as single-width (14 pixels, one
                ' unit). Any other is double-width (28 pixels, two units), except ° which advances
                ' 12 pixels but still counts two units.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    ss = ss + 14
                    bb = bb + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        ss = ss + 12
                    Else
                        ss = ss + 14 * 2
                    End If
                    bb = bb + 2
                End If
            End If
            ' Wrap test: bb is compared against twice su, and ss is capped at 27 pixels per
            ' full-width character. Example: with su = 20 a new line starts once bb reaches 40 or
            ' ss exceeds 540.
            If bb >= su * 2 Or ss > 27 * su Then
                ' If the next character is one of these four sentence or clause marks, it is drawn
                ' at the end of this line and removed, so the new line does not begin with it; the
                ' appended space keeps st's length unchanged.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + ss, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                dd = ss
                bb = 0
                ' Moving down by cc and zeroing ss and bb starts the next line back at xx.
                yy = yy + cc
                ss = 0
            End If
            ' Dropping the handled character brings the next one to the front for the following
            ' pass.
            st = st.Remove(0, 1)
        Next
        ' Only the scratch Graphics and bitmap created above are disposed; g3 is left open.
        graphic.Dispose()
        bitmap.Dispose()
    End Sub
    ''' <summary>
    ''' Returns the least common multiple of aa and bb. The loop keeps the largest cc dividing both,
    ''' which is their greatest common divisor ee, and the result is (aa/ee)*(bb/ee)*ee. Example: 4
    ''' and 6 give ee = 2 and 2*3*2 = 12.
    ''' </summary>
    Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer
        Dim cc, ee As Integer
        ' Since 1 always divides, ee is never zero.
        For cc = 1 To Math.Max(200, Math.Max(Math.Abs(aa), Math.Abs(bb)))
            ' Mod by a divisor gives 0 even for a negative operand, so signs do not change ee.
            ' With one input zero, ee becomes the other value's largest divisor; with both zero it
            ' becomes 200.
            If aa Mod cc = 0 And bb Mod cc = 0 Then ee = cc
        Next
        ' ee divides both exactly, so the / division and conversion back to Integer lose nothing.
        aa = aa / ee
        bb = bb / ee
        ' The sign follows aa*bb, so -4 and 6 give -12, and any zero input gives 0. For large
        ' coprime inputs this product can exceed the Integer range.
        Smallbai = aa * bb * ee
    End Function
End Class
