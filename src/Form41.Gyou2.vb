' Lays out a marked-up string as formula text and draws it line by line from a start point. LenB
' counts Shift_JIS bytes so that Gyou2 can tell half-width characters from full-width ones. Gyou2
' uses its string as a queue: each pass reads only the leading character. A plain character is
' drawn directly, while a marker character selects an exponent, a tall bracket, a radical, a
' plus-minus sign, a fraction or a delimited run of text. The horizontal pen offset and a
' half-width unit count grow as it draws, and they reset at each line wrap.
Partial Public Class Form41
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gives the Shift_JIS byte count. Gyou2 compares it with the character count, so a character
    ''' giving one byte is treated as half width (advance 14, one unit) and any other as full width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

	''' <summary>
	''' xx and yy are the start point and su is the line capacity in full-width characters. The For
	''' bound is fixed at entry, but some branches consume several characters in one pass, so those
	''' branches pad st with spaces and every later pass still finds a character to remove.
	''' </summary>
	Public Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' t is the pen's x offset from xx in pixels, and u counts half-width units on the current
        ' line. v, w, x and y serve as scratch positions and loop counters.
        Dim t, u, v, w, x, y As Integer
        Dim fa, fb, fc As String
        Dim WithH As Integer

        ' Scratch image for the bracket branches. It is drawn back into a 50x200 rectangle, so
        ' each glyph comes out at twice its height.
        Dim bmp As New Bitmap(50, 100)
        Dim hoge As Graphics = Graphics.FromImage(bmp)

        ' Empty input returns at once but still releases the scratch image and its Graphics.
        If st = "" Then hoge.Dispose() : bmp.Dispose() : Exit Sub
        ' Set by Þ and by ß or á, and cleared by Ý. While it is True, denominator characters sit
        ' at yy+15 instead of yy+11.
        Dim jou As Boolean = False
        ' Vertical step in pixels added to yy at each wrap.
        WithH = 40
        yy = 12 +  yy
        t = 0 : u = 0
        Dim q As Integer
        ' Each pass handles the leading character and the removal at the end of the loop drops it.
        For q = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                jou = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                jou = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, q) < "{" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + t, yy - 4)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    t = t + 22
                Else
                    t = t + 15
                End If
                u = u + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                v = st.IndexOf("$")
                fb = Strings.Left(st, v)
                fc = ""
                For y = 1 To fb.Length + 2
                    fc = fc & " "
                Next
                st = st.Remove(0, v) & fc
                ' The run is drawn in fnti at a fixed pitch of 32 px per character.
                g.DrawString(fb, fnti, Brushes.Black, xx + t + 3, yy)
                t = t + fb.Length * 32
                u = u + fb.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + t + 3, yy - 12) : t = t + 12 : u = u + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + t + 3, yy - 12) : t = t + 12 : u = u + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + t + 3, yy) : t = t + 12 : u = u + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, Brushes.Black, xx + t + 3, yy) : t = t + 12 : u = u + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                hoge.FillRectangle(Brushes.White, 0, 0, 50, 100)
                hoge.DrawString("(", fnt, Brushes.Black, -7, 0) : g.DrawImage(bmp, xx + t + 5, yy - 12, 50, 200) : t = t + 11 : u = u + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                hoge.FillRectangle(Brushes.White, 0, 0, 50, 100)
                hoge.DrawString(")", fnt, Brushes.Black, -4, 0) : g.DrawImage(bmp, xx + t + 3, yy - 12, 50, 200) : t = t + 14 - 5 + 3 : u = u + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                hoge.FillRectangle(Brushes.White, 0, 0, 50, 100)
                hoge.DrawString("{", fnt, Brushes.Black, -7, 0) : g.DrawImage(bmp, xx + t + 5, yy - 12, 50, 200) : t = t + 11 : u = u + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                hoge.FillRectangle(Brushes.White, 0, 0, 50, 100)
                hoge.DrawString("}", fnt, Brushes.Black, -4, 0) : g.DrawImage(bmp, xx + t + 3, yy - 12, 50, 200) : t = t + 14 - 5 + 3 : u = u + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                v = st.IndexOf("&")
                fb = Strings.Left(st, v)
                fc = ""
                For y = 1 To fb.Length + 2
                    fc = fc & " "
                Next
                st = st.Remove(0, v) & fc
                g.DrawString("√", fnt, Brushes.Black, xx + t + 3, yy)
                t = t + 22
                ' y is reused to remember where the inner text starts, so that the overbar can
                ' begin there.
                y = t
                For w = 1 To fb.Length
                    If Strings.Left(fb, 1) >= "a" And Strings.Left(fb, q) < "{" Then
                        g.DrawString(Strings.Left(fb, 1), fntcc, Brushes.Black, xx + t, yy - 4)
                        If Strings.Left(fb, 1) = "m" Or Strings.Left(fb, 1) = "w" Then
                            t = t + 22
                        Else
                            t = t + 15
                        End If
                        u = u + 1
                    ElseIf Strings.Left(fb, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + t + 3, yy) : t = t + 12 : u = u + 1
                    Else
                        g.DrawString(Strings.Left(fb, 1), fnt, Brushes.Black, xx + t, yy)
                        ' Characters from "(" up through the digits advance 14 px; anything else
                        ' advances 28.
                        If Strings.Left(fb, 1) >= "(" And Strings.Left(fb, q) < ":" Then
                            t = t + 14 : u = u + 1
                        Else
                            t = t + 28 : u = u + 1
                        End If
                    End If
                    fb = fb.Remove(0, 1)
                Next
                ' Overbar at yy+1, spanning from just after the radical sign to the end of the
                ' inner text.
                g.DrawLine(pen1b, xx + y, yy + 1, xx + t, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                v = st.IndexOf("@")
                fb = Strings.Left(st, v)
                fc = ""
                For y = 1 To fb.Length + 2
                    fc = fc & " "
                Next
                st = st.Remove(0, v) & fc
                g.DrawString(fb, fnt, Brushes.Black, xx + t + 3, yy)
                t = t + fb.Length * 16
                u = u + fb.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                v = st.IndexOf("¢")
                fb = Strings.Left(st, v)
                fc = ""
                For y = 1 To fb.Length + 2
                    fc = fc & " "
                Next
                st = st.Remove(0, v) & fc
                g.DrawString(fb, fnt, Brushes.Black, xx + t + 3, yy)
                If fb.Length = 2 Then
                    g.DrawArc(pen1b, xx + t + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + t + 8, yy - 2, 36, 10, 185, 170)
                End If
                t = t + fb.Length * 16
                u = u + fb.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fnt, Brushes.Black, xx + t + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + t + 3, yy + 8)
                t = t + 17 : u = u + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + t + 3, yy) : t = t + 12 : u = u + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + t + 3, yy - 12) : t = t + 12 : u = u + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + t + 3, yy - 12) : t = t + 12 : u = u + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "
                v = st.IndexOf("/")
                fa = Strings.Left(st, v)
                st = st.Remove(0, v + 1) & "                   　  "
                v = st.IndexOf("#")
                fb = Strings.Left(st, v)
                st = st.Remove(0, v) & "                    　 "
                t = t + 2
                ' A numerator of "0" is drawn alone. A denominator of "1" draws the numerator
                ' inline at 15 px per character with no bar.
                If fa = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + t, yy) : t = t + 15 : u = u + 1
                ElseIf fb = "1" Then
                    g.DrawString(fa, fnt, Brushes.Black, xx + t, yy) : t = t + fa.Length * 15 : u = u + fa.ToString.Length
                ElseIf fa.ToString.Length < fb.ToString.Length Then
                    Dim e As Integer
                    Dim f, ff2, ff, rt As Integer
                    Dim ra, rb, za, rc, rc2 As Integer
                    e = ((fb.ToString.Length - fa.ToString.Length) * 7)
                    f = xx + t + 5 : ra = 0 : rb = 0 : rc2 = 0 : ff2 = 0 : rc = 0
                    For za = 0 To fa.Length - 1
                        ' A "√" in the numerator records rt, where the radicand starts, and ff,
                        ' the count of characters from the "√" to the end of fa, both for the
                        ' overbar drawn after the loop.
                        If fa.Substring(za, 1) = "√" Then
                            g.DrawString("√", fnt, Brushes.Black, f + e, yy - 12)
                            rb = f + 15 + 5 : f = f + 15 + 2
                            ra = 6 : ff2 = 2
                            rt = f
                            ff = fa.Length - fa.IndexOf("√")
                        ElseIf fa.Substring(za, 1) = "Æ" Then
                            g.DrawString("+", fnt, Brushes.Black, f + e, yy - 14)
                            g.DrawString("-", fnt, Brushes.Black, f + e, yy - 4)
                            f = f + 14
                        ElseIf fa.Substring(za, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, f + e + 4, yy - 12) : f = f + 10
                        ElseIf fa.Substring(za, 1) >= "a" And fa.Substring(za, 1) <= "z" Then
                            g.DrawString(fa.Substring(za, 1), fntcc, Brushes.Black, f + e, yy - 12 - 5 + 2)
                            f = f + 14
                        Else
                            g.DrawString(fa.Substring(za, 1), fnt, Brushes.Black, f + e, yy - 12) : f = f + 14
                        End If
                        If ra = 6 Then If fa.Substring(za, 1) = "+" Or fa.Substring(za, 1) = "-" Then rc = f + 5 - 14
                    Next
                    ' Radical overbar at yy-11. For fa="√3", ff=2, so the bar runs 15*2-7 = 23 px
                    ' from rt+e.
                    If fa.IndexOf("√") >= 0 Then
                        g.DrawLine(pen1b, rt + e, yy - 11, rt + e + 15 * ff - 7, yy - 11)
                    End If
                    ' Denominator row at yy+11 on a 15 px pitch. Lowercase letters are raised 3
                    ' px, and "^" becomes a small "2".
                    For za = 0 To fb.Length - 1
                        If fb.Substring(za, 1) >= "a" And fb.Substring(za, 1) <= "z" Then
                            g.DrawString(fb.Substring(za, 1), fntcc, Brushes.Black, xx + t + 5 + 15 * za, 23 + yy - 12 - 5 + 2)
                        ElseIf fb.Substring(za, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, xx + t + 5 + 15 * za, 23 + yy - 12 + 2)
                        ElseIf fb.Substring(za, 1) = "ß" Then
                            g.DrawString("√", fnt, Brushes.Black, xx + t + 5 + 15 * za, 23 + yy - 8)
                            jou = True
                            g.DrawLine(pen1b, xx + t + 15 + 15 * (za + 1), 25 + yy - 9, xx + t + 15 + 15 * (za + 1) + 10, 25 + yy - 9)
                        ElseIf fb.Substring(za, 1) = "á" Then
                            g.DrawString("√", fnt, Brushes.Black, xx + t + 5 + 15 * za, 23 + yy - 8)
                            jou = True
                            g.DrawLine(pen1b, xx + t + 15 + 15 * (za + 1), 25 + yy - 9, xx + t + 15 + 15 * (za + 1) + 25, 25 + yy - 9)
                        ElseIf jou = False Then
                            g.DrawString(fb.Substring(za, 1), fnt, Brushes.Black, xx + t + 5 + 15 * za, 23 + yy - 12)
                        Else
                            g.DrawString(fb.Substring(za, 1), fnt, Brushes.Black, xx + t + 5 + 15 * za, 23 + yy - 8)
                        End If
                    Next
                    ' Bar length comes from the denominator. For fb="23", x=31, so the bar runs
                    ' from xx+t+5 to xx+t+44 at yy+13 and t grows by 43.
                    x = fb.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + t + 5, 25 + yy - 12, xx + t + x + 13, 25 + yy - 12)
                    t = t + x + 7 + 5
                    u = u + fb.ToString.Length + 1
                Else
                    Dim e As Integer
                    Dim f As Integer
                    Dim ra, rb, rc, rd, rc2, za As Integer
                    e = ((fa.ToString.Length - fb.ToString.Length) * 7)
                    f = xx + t + 5 : ra = 0 : rb = 0 : rc = 0
                    rd = 0 : rc2 = 0
                    For za = 0 To fa.Length - 1
                        If fa.Substring(za, 1) = "√" Then
                            g.DrawString("√", fnt, Brushes.Black, f, yy - 12)
                            rb = f + 15 + 5 : f = f + 15 + 2
                            ra = 6 : rd = 2
                        ElseIf fa.Substring(za, 1) = "Æ" Then
                            g.DrawString("+", fnt, Brushes.Black, f, yy - 14)
                            g.DrawString("-", fnt, Brushes.Black, f, yy - 4)
                            f = f + 14
                        ElseIf fa.Substring(za, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, f + 4, yy - 12) : f = f + 10
                        ElseIf fa.Substring(za, 1) >= "a" And fa.Substring(za, 1) <= "z" Then
                            g.DrawString(fa.Substring(za, 1), fntcc, Brushes.Black, f, yy - 12 - 5)
                            f = f + 14
                        Else
                            g.DrawString(fa.Substring(za, 1), fnt, Brushes.Black, f, yy - 12) : f = f + 14
                        End If
                        ' rc marks the last "+" or "-" after the radical (its left edge plus 5
                        ' px), so that the overbar can stop there.
                        If ra = 6 Then If fa.Substring(za, 1) = "+" Or fa.Substring(za, 1) = "-" Then rc = f + 5 - 14
                    Next
                    ' The bar ends at rc when a sign was found before the end of the numerator;
                    ' otherwise it ends at rc2, just past the last numerator character.
                    If ra = 6 Then rc2 = f + 5
                    If ra = 6 Then
                        If rc2 > rc And rc > 0 Then
                            g.DrawLine(pen1b, rb, yy - 11, rc, yy - 11)
                        Else
                            g.DrawLine(pen1b, rb, yy - 11, rc2, yy - 11)
                        End If
                    End If
                    For za = 0 To fb.Length - 1
                        If fb.Substring(za, 1) >= "a" And fb.Substring(za, 1) <= "z" Then
                            g.DrawString(fb.Substring(za, 1), fntcc, Brushes.Black, xx + t + 5 + e + rd + 15 * za, 23 + yy - 12 - 5 + 2)
                        ElseIf fb.Substring(za, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, xx + t + 5 + e + rd + 15 * za, 23 + yy - 12 + 2)
                        ElseIf fb.Substring(za, 1) = "ß" Then
                            g.DrawString("√", fnt, Brushes.Black, xx + t + 5 + e + rd + 15 * za, 23 + yy - 8)
                            jou = True
                            g.DrawLine(pen1b, xx + t + 15 + e + rd + 15 * (za + 1), 25 + yy - 9, xx + t + 15 + e + rd + 15 * (za + 1) + 10, 25 + yy - 9)
                        ElseIf fb.Substring(za, 1) = "á" Then
                            g.DrawString("√", fnt, Brushes.Black, xx + t + 5 + e + rd + 15 * za, 23 + yy - 8)
                            jou = True
                            g.DrawLine(pen1b, xx + t + 15 + e + rd + 15 * (za + 1), 25 + yy - 9, xx + t + 15 + e + rd + 15 * (za + 1) + 25, 25 + yy - 9)
                        ElseIf jou = False Then
                            g.DrawString(fb.Substring(za, 1), fnt, Brushes.Black, xx + t + 5 + e + rd + 15 * za, 23 + yy - 12)
                        Else
                            g.DrawString(fb.Substring(za, 1), fnt, Brushes.Black, xx + t + 5 + e + rd + 15 * za, 23 + yy - 8)
                        End If
                    Next
                    ' Bar length comes from the numerator. For fa="12" and fb="3", x=33, so the
                    ' bar ends at xx+t+40, t grows by 40 and u grows by 3.
                    x = fa.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + t + 5, 25 + yy - 12, xx + t + x + 7 + ra, 25 + yy - 12)
                    t = t + x + 7 + 5 + ra - 5
                    u = u + fa.ToString.Length + 1
                End If
            Else
                ' Plain character at the baseline. "°" advances only 12 px but still counts as two
                ' units.
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + t, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    t = t + 14 : u = u + 1
                ElseIf Strings.Left(st, 1) = "°" Then
                    t = t + 12 : u = u + 2
                Else
                    t = t + 28 : u = u + 2
                End If
            End If
            ' Wraps once the line holds su full-width units or t passes 27 px per unit. For su=10,
            ' that is 20 half-width units or t above 270.
            If u >= su * 2 Or t > 27 * su Then
                ' A following 。，, or ｡ is drawn at the end of this line rather than starting the
                ' next one. The padding space added with it keeps the pass count balanced after
                ' two characters are consumed.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + t, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                w = t
                u = 0
                yy = yy + WithH
                t = 0
            End If

            st = st.Remove(0, 1)
        Next
        ' Releases the scratch image and its Graphics once every pass is done.
        hoge.Dispose()
        bmp.Dispose()
    End Sub

End Class
