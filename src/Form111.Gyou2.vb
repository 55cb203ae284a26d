' Renders a marked-up string onto the graphics surface g as wrapped lines of text and math,
' starting at xx, yy. Gyou2 reads st one leading character at a time. Marker characters pick a
' drawing rule: raised or small digits, tall brackets, ±, or delimited spans for roots, arcs and
' stacked fractions. Every other character is drawn plainly, and each draw advances the x offset a
' and the count b. When either limit derived from su is reached, drawing resumes 40 pixels lower
' at the left edge. The fonts and pen in the fields must be assigned before Gyou2 is called, since
' it only reads them.
Partial Public Class Form111
    Inherits Form

    ''' <summary>
    ''' Main font, used for plain characters, the root sign, fraction parts and the bracket glyphs
    ''' that are stretched through the scratch bitmap.
    ''' </summary>
    Dim fnt As Font
    ''' <summary>
    ''' Read only by the $ span rule, whose text advances 32 pixels per character.
    ''' </summary>
    Dim fnti As Font
    ''' <summary>
    ''' Font for lowercase a to z wherever they appear; those letters are drawn a few pixels above
    ''' the main-font offset.
    ''' </summary>
    Dim fntcc As Font
    ''' <summary>
    ''' Small font for the 2, 3 and 4 digits that marker characters produce, raised or at the normal
    ''' offset.
    ''' </summary>
    Dim fntt As Font
    ''' <summary>
    ''' Pen for fraction bars, root overlines and the arc of the ¢ span.
    ''' </summary>
    Dim pen1b As Pen

    ''' <summary>
    ''' xx, yy give the top-left origin, st is the marked-up text, which is consumed locally because
    ''' it is passed ByVal, and su sets the wrap width. For example, su = 10 wraps once b reaches 20
    ''' or a passes 270 pixels.
    ''' </summary>
    Sub Gyou2(xx%, yy%, st$, su%)
        Dim p, q, r, s As String
        ' Scratch 50x100 bitmap used only to stretch bracket glyphs to double height; it and g1
        ' are disposed on both exit paths.
        Dim bm As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(bm)

        ' a is the x offset from xx on the current line, b is the count of width units checked
        ' against su, c is the line pitch, and e, r and s are scratch values for span extraction.
        Dim a%, b%, c%, d%, e%, f%, h%, i%, j%, k%, l%, m%, n%, o%
        Dim japanf As Boolean
        Dim xx2 As Integer

        ' An empty string draws nothing, but the scratch surfaces are still released.
        If st = "" Then g1.Dispose() : bm.Dispose() : Exit Sub

        japanf = False
        c = 40
        ' Moving yy down 12 pixels puts raised parts, which are drawn at yy - 12 (superscripts,
        ' numerators), at the caller's yy.
        yy = 12 + yy
        a = 0
        b = 0
        ' The bound is fixed from the starting length, and each pass removes one character at its
        ' end. Span rules consume several characters, so they append spaces to keep later passes
        ' from running out; the surplus passes draw blanks through the plain-character rule.
        For idx As Integer = 1 To st.Length
            ' Þ and Ý only switch japanf, which drops plain denominator characters 4 pixels lower;
            ' they draw nothing and leave a and b unchanged.
            If Strings.Left(st, 1) = "Þ" Then
                japanf = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                japanf = False
            ElseIf (Strings.Left(st, 1) >= "a") And (Strings.Left(st, idx) < "{") Then
                ' Lowercase letters advance 22 pixels for the wide m and w and 15 for the rest,
                ' counting one unit each.
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    a = a + 22
                Else
                    a = a + 15
                End If
                b = b + 1

            ElseIf Strings.Left(st, 1) = "$" Then
                ' $...$ span: drop the opening marker, take the text before the closing marker as
                ' r, then cut r and append r.Length + 2 spaces. The closing marker stays first and
                ' is removed at the end of the pass. Example: "$ab$c" becomes "$c" followed by
                ' seven spaces, so a later pass sees c.
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("$")
                r = Strings.Left(st, e)
                s = ""
                For j = 1 To r.Length + 2
                    s = s + " "
                Next j
                st = st.Remove(0, e) + s
                g.DrawString(r, fnti, Brushes.Black, xx + a + 3, yy)
                a = a + r.Length * 32
                b = b + r.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 raised 12 pixels, as exponents.
                g.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1

            ElseIf Strings.Left(st, 1) = "~" Then
                ' ~ and ¡ draw a small 3 or 4 at the normal offset rather than raised.
                g.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1

            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1

            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Bracket markers clear the scratch bitmap, draw the glyph into it, and stretch it
                ' from 50x100 to 50x200, giving a bracket twice as tall. The white background is
                ' copied as well, so it paints over that 50x200 area.
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ' The negative x offset pulls the glyph toward the bitmap's left edge; opening
                ' glyphs use -7 and closing ones -4.
                g1.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bm, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                b = b + 1

            ElseIf Strings.Left(st, 1) = "Ì" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bm, xx + a + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 pixels (14 - 5 + 3), opening ones 11.
                a = a + 14 - 5 + 3
                b = b + 1

            ElseIf Strings.Left(st, 1) = "Ú" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bm, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                b = b + 1

            ElseIf Strings.Left(st, 1) = "Ù" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bm, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                b = b + 1

            ElseIf Strings.Left(st, 1) = "&" Then
                ' &...& root span: extract the radicand r as in the $ span, draw √, and record in
                ' o where the radicand starts so the overline can run from o to the final a.
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("&")
                r = Strings.Left(st, e)
                s = ""
                For m = 1 To r.Length + 2
                    s = s + " "
                Next m
                st = st.Remove(0, e) + s
                g.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
                a = a + 22
                o = a
                ' Each pass draws and then removes the first character of r, so r is empty after
                ' r.Length passes.
                For j = 1 To r.Length
                    If (Strings.Left(r, 1) >= "a") And (Strings.Left(r, idx) < "{") Then
                        g.DrawString(Strings.Left(r, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 2)
                        If Strings.Left(r, 1) = "m" Or Strings.Left(r, 1) = "w" Then
                            a = a + 22
                        Else
                            a = a + 15
                        End If
                        b = b + 1

                    ElseIf Strings.Left(r, 1) = "^" Then
                        ' Inside a root, ^ becomes a small 2 at the normal offset.
                        g.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy)
                        a = a + 12
                        b = b + 1

                    Else
                        g.DrawString(Strings.Left(r, 1), fnt, Brushes.Black, xx + a, yy)
                        If Strings.Left(r, 1) >= "(" And Strings.Left(r, idx) < ":" Then
                            a = a + 14
                            b = b + 1
                        Else
                            a = a + 28
                            b = b + 1
                        End If

                    End If
                    r = r.Remove(0, 1)
                Next j
                ' The overline runs along the top of the radicand at yy + 1, from its start o to
                ' the x reached after its last character.
                g.DrawLine(pen1b, xx + o, yy + 1, xx + a, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                ' @...@ span: the whole text is drawn in one call with the main font and advances
                ' 16 pixels per character.
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("@")
                r = Strings.Left(st, e)
                s = ""
                For j = 1 To r.Length + 2
                    s = s + " "
                Next j
                st = st.Remove(0, e) + s
                g.DrawString(r, fnt, Brushes.Black, xx + a + 3, yy)
                a = a + r.Length * 16
                b = b + r.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                ' ¢...¢ span: draws the text with an arc over it; the arc is 24 pixels wide for
                ' exactly two characters and 36 otherwise, and it starts 8 pixels in.
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("¢")
                r = Strings.Left(st, e)
                s = ""
                For j = 1 To r.Length + 2
                    s = s + " "
                Next j
                st = st.Remove(0, e) + s
                g.DrawString(r, fnt, Brushes.Black, xx + a + 3, yy)
                If r.Length = 2 Then
                    g.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                End If
                a = a + r.Length * 16
                b = b + r.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks + above - to form a plus-minus sign 17 pixels wide.
                g.DrawString("+", fnt, Brushes.Black, xx + a + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + a + 3, yy + 8)
                a = a + 17
                b = b + 1

            ElseIf Strings.Left(st, 1) = "^" Then
                ' ^ draws a small 2 at the normal offset, not raised.
                g.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1

            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                ' #p/q# fraction: p is the text before the slash and q the text up to the closing
                ' #. After each cut, st gets a fixed run of blanks so the passes still due have
                ' characters to remove.
                st = st.Remove(0, 1) + "  "
                e = st.IndexOf("/")

                p = Strings.Left(st, e)
                st = st.Remove(0, e + 1) + "                   　  "
                e = st.IndexOf("#")

                q = Strings.Left(st, e)
                st = st.Remove(0, e) + "                    　 "
                a = a + 2

                ' A numerator of "0" draws just 0, and a denominator of "1" draws p inline;
                ' neither draws a bar.
                If p = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + a, yy)
                    a = a + 15
                    b = b + 1

                ElseIf q = "1" Then
                    g.DrawString(p, fnt, Brushes.Black, xx + a, yy)
                    a = a + p.Length * 15
                    b = b + p.ToString.Length

                ElseIf p.ToString.Length < q.ToString.Length Then
                    ' For a shorter numerator, f centres p over q by shifting it half of a
                    ' 14-pixel cell per extra denominator character. For p = "1" and q = "12", f =
                    ' 7.
                    f = (q.ToString.Length - p.ToString.Length) * 7
                    i = xx + a + 5
                    j = 0
                    k = 0
                    l = 0
                    n = 0
                    m = 0
                    For ip As Integer = 0 To p.Length - 1
                        ' A root in the numerator records in xx2 where its overline starts, and e
                        ' counts the characters from √ to the end of p for the default overline
                        ' length of 15 * e - 7.
                        If p.Substring(ip, 1) = "√" Then
                            g.DrawString("√", fnt, Brushes.Black, i + f, yy - 12)
                            k = i + 15 + 5
                            i = i + 15 + 2
                            j = 6
                            n = 2
                            xx2 = i
                            e = p.Length - p.IndexOf("√")
                        ElseIf p.Substring(ip, 1) = "Æ" Then
                            g.DrawString("+", fnt, Brushes.Black, i + f, yy - 14)
                            g.DrawString("-", fnt, Brushes.Black, i + f, yy - 4)
                            i = i + 14
                        ElseIf p.Substring(ip, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, i + f + 4, yy - 12)
                            i = i + 10
                        Else
                            If p.Substring(ip, 1) >= "a" And p.Substring(ip, 1) <= "z" Then
                                g.DrawString(p.Substring(ip, 1), fntcc, Brushes.Black, i + f, yy - 12 - 5 + 2)
                            Else
                                g.DrawString(p.Substring(ip, 1), fnt, Brushes.Black, i + f, yy - 12)
                            End If
                            i = i + 14
                        End If
                        ' After a root (j = 6), each + or - sets m to 5 pixels past that sign's
                        ' left edge, so the overline stops at the last sign instead of covering
                        ' the rest of p.
                        If j = 6 Then
                            If p.Substring(ip, 1) = "+" Or p.Substring(ip, 1) = "-" Then
                                m = i + 5 - 14
                            End If
                        End If
                    Next ip
                    If p.IndexOf("√") >= 0 Then
                        ' The overline ends at m when a sign followed the root and at the default
                        ' length otherwise, both shifted by f like the numerator.
                        g.DrawLine(pen1b, xx2 + f, yy - 11, If(m > 0, m + f, xx2 + f + 15 * e - 7), yy - 11)
                    End If

                    ' The denominator row sits 23 pixels below the numerator row, one 15-pixel
                    ' cell per character, starting at xx + a + 5.
                    For i = 0 To q.Length - 1
                        If q.Substring(i, 1) >= "a" And q.Substring(i, 1) <= "z" Then
                            g.DrawString(q.Substring(i, 1), fntcc, Brushes.Black, xx + a + 5 + 15 * i, 23 + yy - 12 - 5 + 2)
                        ElseIf q.Substring(i, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, xx + a + 5 + 15 * i, 23 + yy - 12 + 2)
                        ElseIf q.Substring(i, 1) = "ß" Then
                            g.DrawString("√", fnt, Brushes.Black, xx + a + 5 + 15 * i, 23 + yy - 8)
                            japanf = True
                            g.DrawLine(pen1b, xx + a + 15 + 15 * (i + 1), 25 + yy - 9, xx + a + 15 + 15 * (i + 1) + 10, 25 + yy - 9)
                        ElseIf q.Substring(i, 1) = "á" Then
                            g.DrawString("√", fnt, Brushes.Black, xx + a + 5 + 15 * i, 23 + yy - 8)
                            japanf = True
                            g.DrawLine(pen1b, xx + a + 15 + 15 * (i + 1), 25 + yy - 9, xx + a + 15 + 15 * (i + 1) + 25, 25 + yy - 9)
                        Else
                            If japanf = False Then
                                g.DrawString(q.Substring(i, 1), fnt, Brushes.Black, xx + a + 5 + 15 * i, 23 + yy - 12)
                            Else
                                g.DrawString(q.Substring(i, 1), fnt, Brushes.Black, xx + a + 5 + 15 * i, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' The bar length follows q. For q = "12", h = 31, so the bar runs from xx + a
                    ' + 5 to xx + a + 44 and a advances 43.
                    h = q.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + h + 13, 25 + yy - 12)
                    a = a + h + 7 + 5
                    ' A fraction counts its denominator length plus one unit toward wrapping.
                    b = b + q.ToString.Length + 1

                Else

                    ' When the numerator is at least as long, f shifts the denominator right to
                    ' centre it, and n adds 2 more pixels when p holds a root.
                    f = (p.ToString.Length - q.ToString.Length) * 7
                    i = xx + a + 5
                    j = 0
                    k = 0
                    l = 0
                    n = 0
                    m = 0
                    For ip As Integer = 0 To p.Length - 1
                        If p.Substring(ip, 1) = "√" Then
                            g.DrawString("√", fnt, Brushes.Black, i, yy - 12)
                            k = i + 15 + 5
                            i = i + 15 + 2
                            j = 6
                            n = 2
                        ElseIf p.Substring(ip, 1) = "Æ" Then
                            g.DrawString("+", fnt, Brushes.Black, i, yy - 14)
                            g.DrawString("-", fnt, Brushes.Black, i, yy - 4)
                            i = i + 14
                        ElseIf p.Substring(ip, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, i + 4, yy - 12)
                            i = i + 10
                        Else
                            If p.Substring(ip, 1) >= "a" And p.Substring(ip, 1) <= "z" Then
                                g.DrawString(p.Substring(ip, 1), fntcc, Brushes.Black, i, yy - 12 - 5)
                            Else
                                g.DrawString(p.Substring(ip, 1), fnt, Brushes.Black, i, yy - 12)
                            End If
                            i = i + 14
                        End If
                        If j = 6 Then
                            If p.Substring(ip, 1) = "+" Or p.Substring(ip, 1) = "-" Then
                                m = i + 5 - 14
                            End If
                        End If
                    Next ip
                    ' The overline runs from k, just after √, to the last sign m if one lies
                    ' before the end l; otherwise it runs to l.
                    If j = 6 Then
                        l = i + 5
                        If l > m And m > 0 Then
                            g.DrawLine(pen1b, k, yy - 11, m, yy - 11)
                        Else
                            g.DrawLine(pen1b, k, yy - 11, l, yy - 11)
                        End If
                    End If

                    For i = 0 To q.Length - 1
                        If q.Substring(i, 1) >= "a" And q.Substring(i, 1) <= "z" Then
                            g.DrawString(q.Substring(i, 1), fntcc, Brushes.Black, xx + a + 5 + f + n + 15 * i, 23 + yy - 12 - 5 + 2)
                        ElseIf q.Substring(i, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, xx + a + 5 + f + n + 15 * i, 23 + yy - 12 + 2)
                        ElseIf q.Substring(i, 1) = "ß" Then
                            g.DrawString("√", fnt, Brushes.Black, xx + a + 5 + f + n + 15 * i, 23 + yy - 8)
                            japanf = True
                            g.DrawLine(pen1b, xx + a + 15 + f + n + 15 * (i + 1), 25 + yy - 9, xx + a + 15 + f + n + 15 * (i + 1) + 10, 25 + yy - 9)
                        ElseIf q.Substring(i, 1) = "á" Then
                            g.DrawString("√", fnt, Brushes.Black, xx + a + 5 + f + n + 15 * i, 23 + yy - 8)
                            japanf = True
                            g.DrawLine(pen1b, xx + a + 15 + f + n + 15 * (i + 1), 25 + yy - 9, xx + a + 15 + f + n + 15 * (i + 1) + 25, 25 + yy - 9)
                        Else
                            If japanf = False Then
                                g.DrawString(q.Substring(i, 1), fnt, Brushes.Black, xx + a + 5 + f + n + 15 * i, 23 + yy - 12)
                            Else
                                g.DrawString(q.Substring(i, 1), fnt, Brushes.Black, xx + a + 5 + f + n + 15 * i, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' The bar follows p, with j adding 6 pixels for a root. For p = "12" and q =
                    ' "3", f = 7 and h = 33, so the bar ends at xx + a + 40 and a advances 40.
                    h = p.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + h + 7 + j, 25 + yy - 12)
                    a = a + h + 7 + 5 + j - 5
                    b = b + p.ToString.Length + 1

                End If
            Else : g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + a, yy)
                ' A character whose LenB equals its Length advances 14 and counts one unit; any
                ' other advances 28 and counts two, so 2 * su units fill a line.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    a = a + 14
                    b = b + 1
                Else
                    ' ° advances only 12 pixels but still counts two units.
                    If Strings.Left(st, 1) = "°" Then
                        a = a + 12
                    Else
                        a = a + 28
                    End If
                    b = b + 2
                End If

            End If
            ' Wrap once the unit count reaches 2 * su or the width passes 27 pixels per su.
            If b >= su * 2 Or a > 27 * su Then
                ' If the next character is 。，, or ｡, it is drawn at the end of this line and
                ' dropped, so no line begins with it. Appending a space first keeps the length in
                ' step with the loop count.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + a, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                d = a
                b = 0
                ' The next line starts c (40) pixels lower at offset 0 with a fresh count.
                yy = yy + c
                a = 0
            End If
            ' Drop the character this pass handled; span rules left their closing marker here.
            st = st.Remove(0, 1)

        Next
        ' Release the scratch graphics and bitmap used for the stretched brackets.
        g1.Dispose()
        bm.Dispose()

    End Sub
End Class
