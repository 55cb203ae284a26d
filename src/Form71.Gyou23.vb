' Draws one line of marked-up text onto the form's Graphics g3, wrapping onto further lines as
' needed, and computes a least common multiple. The text can include italic letters, superscripts
' and subscripts, ±, stretched brackets, radicals, arcs and stacked fractions. Gyou23 reads st one
' leading character per pass. A marker character may consume a whole run up to its closing marker.
' Each pass advances a pixel offset and a width count, and these two values decide when to start a
' new line. The fonts, pen1b and g3 come from the form and must be set before the call, while flg3
' carries state across passes and fractions within one call. Smallbai uses no form state.
Partial Public Class Form71
    Inherits Form

    ''' <summary>
    ''' Draws st starting at (xx, yy) on g3. q1 is the pen offset
    ''' from xx and w1 the width count for wrapping. g3, fnt, fnti, fntcc, fntt and pen1b must be
    ''' assigned before the call. yy is passed ByVal, so wrapping does not change the caller's
    ''' value.
    ''' </summary>
    Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) 'su 改行
        'xx,yy座標

        Dim q1, w1, e1, w2, e2, w, x, i, ii, j, jj, jjj, jjjj, j2jj, j2jj2, j2jj3, j2jj4, k, kk, kk2, kk22, kk3, kkk, kkk2, kk4, u, z As Integer
        ' bb holds the text between a pair of run markers, bbb and bbb2 hold a fraction's
        ' numerator and denominator, and ca is the padding appended after a run is consumed.
        Dim bb, bbb, bbb2, b2bbb, b2bbb2, ca, an, t As String
        ' flg3 starts False. Þ turns it on and Ý turns it off, and ß or á inside a denominator
        ' also turn it on. It only changes how far fraction denominators are lowered, and nothing
        ' resets it between fractions in the same call.
        Dim flg3 As Boolean

        ' Scratch image for bracket glyphs: a bracket is drawn into this 50×100 bitmap at normal
        ' size, then the whole image is copied to g3 into a 50×200 rectangle, stretching the
        ' bracket to double height.
        Dim bit1 As New Bitmap(50, 100)
        Dim g31 As Graphics
        g31 = Graphics.FromImage(bit1)

        ' Vertical step added to yy at each wrap, so successive lines sit 40 px apart.
        j = 40 '改行の幅
        ' Shifting yy down 12 px lets items drawn at yy − 12 (Ò, Ó and fraction numerators) land
        ' at the y the caller passed, while ordinary text sits 12 px lower.
        yy = 12 + yy
        q1 = 0 'もじ行カウント
        w1 = 0 '文字数カウント

        ' The pass count is fixed from the starting length. A run that swallows several characters
        ' leaves its spare passes to the padding spaces appended to st, which are then handled as
        ' ordinary characters. For "a$bc$d" the six passes handle a, the whole $bc$ run, d, and
        ' three padding spaces.
        w = st.Length

        ' Each pass looks only at the first character of st. It draws that character or the run it
        ' opens, advances q1 in pixels and w1 in width units, tests for wrapping, and finally
        ' strips one character from the front.
        For x = 1 To w

            ' Þ and Ý draw nothing and leave q1 and w1 unchanged; they only switch flg3, which
            ' lowers later fraction denominators by 4 px.
            If Strings.Left(st, 1) = "Þ" Then '＊はじまり

                flg3 = True


            Else


                If Strings.Left(st, 1) = "Ý" Then   ''＊おわり

                    flg3 = False


                Else

                    ' Letters from "a" upward are drawn in fntcc 4 px above the text's y. m and w
                    ' take 22 px and other letters 15 px, and each counts as one width unit.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, x) < "{" Then 'かな＆斜体文字
                        g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + q1, yy - 6 + 2)

                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            q1 = q1 + 22
                        Else
                            q1 = q1 + 15
                        End If

                        w1 = w1 + 1

                    Else


                        ' Runs enclosed by a marker pair ($…$, &…&, @…@, ¢…¢) are parsed the same
                        ' way. The opening marker is dropped and the text before the next marker
                        ' is cut into bb. The closing marker is left in front so the removal at
                        ' the end of the pass discards it, and bb.Length + 2 spaces are appended.
                        ' A missing closing marker makes IndexOf return −1, and Strings.Left then
                        ' throws.
                        If Strings.Left(st, 1) = "$" Then '下線つき文字
                            st = st.Remove(0, 1)
                            ' This padding and the later ca keep st long enough that the fixed
                            ' number of Remove(0, 1) calls never reaches an empty string, where
                            ' Remove would throw.
                            st = st + "   "

                            e1 = st.IndexOf("$")

                            bb = Strings.Left(st, e1)

                            ca = ""
                            For i = 1 To bb.Length + 2
                                ca = ca & " "
                            Next

                            st = st.Remove(0, e1)
                            st = st + ca

                            ' This text is drawn on g3 in fnti, and advances 32 px per
                            ' character. Ò and Ó also draw on g3.
                            g3.DrawString(bb, fnti, Brushes.Black, xx + q1 + 3, yy)

                            q1 = q1 + bb.Length * 32

                            ' Width units grow by the run length, so "$ab$" adds 2 toward the su ×
                            ' 2 wrap limit while moving the pen 64 px.
                            w1 = w1 + bb.Length

                        Else

                            If Strings.Left(st, 1) = "Ò" Then ' 上付き文字２

                                ' Ò and Ó draw a small 2 or 3 in fntt 12 px above the text, which
                                ' is the caller's y on the first line. Each takes 12 px and one
                                ' width unit.
                                g3.DrawString("2", fntt, Brushes.Black, xx + q1 + 3, yy - 12)
                                q1 = q1 + 12
                                w1 = w1 + 1

                            Else

                                If Strings.Left(st, 1) = "Ó" Then ' 上付き文字３

                                    g3.DrawString("3", fntt, Brushes.Black, xx + q1 + 3, yy - 12)
                                    q1 = q1 + 12
                                    w1 = w1 + 1


                                Else

                                    ' ~ and ¡ draw 3 and 4 in fntt at the text's own y rather than
                                    ' above it, with the same 12 px advance.
                                    If Strings.Left(st, 1) = "~" Then ' 下付き文字３

                                        g3.DrawString("3", fntt, Brushes.Black, xx + q1 + 3, yy)
                                        q1 = q1 + 12
                                        w1 = w1 + 1


                                    Else

                                        If Strings.Left(st, 1) = "¡" Then ' 下付き文字４

                                            g3.DrawString("4", fntt, Brushes.Black, xx + q1 + 3, yy)
                                            q1 = q1 + 12
                                            w1 = w1 + 1

                                        Else


                                            If Strings.Left(st, 1) = "Í" Then '左大括弧

                                                ' The bitmap is cleared to white before each bracket
                                                ' so no earlier glyph remains in it. Left forms are
                                                ' drawn at x −7 inside it and right forms at −4.
                                                g31.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g31.DrawString("(", fnt, Brushes.Black, -7, 0)

                                                ' The white background is copied along with the
                                                ' glyph, so the 50×200 area starting 12 px above yy
                                                ' and 5 px right of the pen is painted white over
                                                ' anything already drawn there. Later drawing lands
                                                ' on top of it.
                                                g3.DrawImage(bit1, xx + q1 + 5, yy - 12, 50, 200)

                                                q1 = q1 + 11
                                                w1 = w1 + 1

                                            Else

                                                If Strings.Left(st, 1) = "Ì" Then '右大括弧

                                                    g31.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g31.DrawString(")", fnt, Brushes.Black, -4, 0)

                                                    g3.DrawImage(bit1, xx + q1 + 3, yy - 12, 50, 200)

                                                    ' Right forms advance 12 px, against 11 px for left
                                                    ' forms.
                                                    q1 = q1 + 14 - 5 + 3
                                                    w1 = w1 + 1

                                                Else

                                                    If Strings.Left(st, 1) = "Ú" Then '左カーブ括弧

                                                        g31.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                        g31.DrawString("{", fnt, Brushes.Black, -7, 0)

                                                        g3.DrawImage(bit1, xx + q1 + 5, yy - 12, 50, 200)

                                                        q1 = q1 + 11
                                                        w1 = w1 + 1

                                                    Else

                                                        If Strings.Left(st, 1) = "Ù" Then '右カーブ括弧

                                                            g31.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                            g31.DrawString("}", fnt, Brushes.Black, -4, 0)

                                                            g3.DrawImage(bit1, xx + q1 + 3, yy - 12, 50, 200)

                                                            q1 = q1 + 14 - 5 + 3
                                                            w1 = w1 + 1

                                                        Else

                                                            ' Square root: after the usual run parsing, √ is
                                                            ' drawn and the pen moves 22 px. The radicand bb is
                                                            ' then drawn character by character, and a bar joins
                                                            ' the radicand's start to the final pen position.
                                                            If Strings.Left(st, 1) = "&" Then 'up_ルート
                                                                st = st.Remove(0, 1)
                                                                st = st + "   "

                                                                e1 = st.IndexOf("&")

                                                                bb = Strings.Left(st, e1)

                                                                ca = ""
                                                                For i = 1 To bb.Length + 2
                                                                    ca = ca & " "
                                                                Next

                                                                st = st.Remove(0, e1)
                                                                st = st + ca

                                                                g3.DrawString("√", fnt, Brushes.Black, xx + q1 + 3, yy)
                                                                q1 = q1 + 22

                                                                ' k remembers where the radicand begins, so the bar
                                                                ' drawn afterwards spans exactly the radicand's
                                                                ' advances.
                                                                k = q1 'down側スタート
                                                                z = bb.Length
                                                                For ii = 1 To z

                                                                    ' Inside the radicand, letters use fntcc as in the
                                                                    ' main text, ^ becomes a 2 in fntt at the text's y,
                                                                    ' and other characters use fnt.
                                                                    If Strings.Left(bb, 1) >= "a" And Strings.Left(bb, x) < "{" Then
                                                                        g3.DrawString(Strings.Left(bb, 1), fntcc, Brushes.Black, xx + q1, yy - 6 + 2)

                                                                        If Strings.Left(bb, 1) = "m" Or Strings.Left(bb, 1) = "w" Then
                                                                            q1 = q1 + 22
                                                                        Else
                                                                            q1 = q1 + 15
                                                                        End If
                                                                        w1 = w1 + 1

                                                                    Else


                                                                        If Strings.Left(bb, 1) = "^" Then '上付き文字2
                                                                            g3.DrawString("2", fntt, Brushes.Black, xx + q1 + 3, yy)

                                                                            q1 = q1 + 12
                                                                            w1 = w1 + 1

                                                                        Else

                                                                            g3.DrawString(Strings.Left(bb, 1), fnt, Brushes.Black, xx + q1, yy)

                                                                            ' Characters sorting from "(" up to just before ":",
                                                                            ' digits among them, take 14 px and anything else
                                                                            ' takes 28 px. For "&2x&", √ moves the pen 22 px, 2
                                                                            ' adds 14 and x adds 15, so the bar is 29 px long.
                                                                            If Strings.Left(bb, 1) >= "(" And Strings.Left(bb, x) < ":" Then
                                                                                q1 = q1 + 14
                                                                                w1 = w1 + 1
                                                                            Else
                                                                                q1 = q1 + 28
                                                                                w1 = w1 + 1
                                                                            End If


                                                                        End If
                                                                    End If

                                                                    ' bb is consumed from the front so that
                                                                    ' Strings.Left(bb, 1) reads the next radicand
                                                                    ' character on each pass.
                                                                    bb = bb.Remove(0, 1)
                                                                Next

                                                                ' The bar is at yy + 1, just below the top of the
                                                                ' text's layout box, so it runs above the radicand.
                                                                g3.DrawLine(pen1b, xx + k, yy + 1, xx + q1, yy + 1)

                                                            Else


                                                                ' @ runs are drawn in the plain font as one string,
                                                                ' advancing 16 px and one width unit per character.
                                                                If Strings.Left(st, 1) = "@" Then '規定フォント
                                                                    st = st.Remove(0, 1)
                                                                    st = st + "   "

                                                                    e1 = st.IndexOf("@")

                                                                    bb = Strings.Left(st, e1)

                                                                    ca = ""
                                                                    For i = 1 To bb.Length + 2
                                                                        ca = ca & " "
                                                                    Next

                                                                    st = st.Remove(0, e1)
                                                                    st = st + ca

                                                                    g3.DrawString(bb, fnt, Brushes.Black, xx + q1 + 3, yy)

                                                                    q1 = q1 + bb.Length * 16

                                                                    w1 = w1 + bb.Length

                                                                Else


                                                                    ' ¢ runs draw the text with an arc over it: sweeping
                                                                    ' 170° from 185° passes through 270°, the top of the
                                                                    ' ellipse. A two-character run gets a 24 px wide arc
                                                                    ' and any other length a 36 px one, while the pen
                                                                    ' still moves 16 px per character.
                                                                    If Strings.Left(st, 1) = "¢" Then '＊丸
                                                                        st = st.Remove(0, 1)
                                                                        st = st + "   "

                                                                        e1 = st.IndexOf("¢")

                                                                        bb = Strings.Left(st, e1)

                                                                        ca = ""
                                                                        For i = 1 To bb.Length + 2
                                                                            ca = ca & " "
                                                                        Next

                                                                        st = st.Remove(0, e1)
                                                                        st = st + ca

                                                                        g3.DrawString(bb, fnt, Brushes.Black, xx + q1 + 3, yy)
                                                                        If bb.Length = 2 Then
                                                                            g3.DrawArc(pen1b, xx + q1 + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g3.DrawArc(pen1b, xx + q1 + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If

                                                                        q1 = q1 + bb.Length * 16

                                                                        w1 = w1 + bb.Length

                                                                    Else


                                                                        ' ± is built from + raised 2 px and - lowered 8 px,
                                                                        ' together taking 17 px and one width unit.
                                                                        If Strings.Left(st, 1) = "Æ" Then '±
                                                                            g3.DrawString("+", fnt, Brushes.Black, xx + q1 + 3, yy - 2)
                                                                            g3.DrawString("-", fnt, Brushes.Black, xx + q1 + 3, yy + 8)

                                                                            q1 = q1 + 17
                                                                            w1 = w1 + 1

                                                                        Else

                                                                            ' ^ outside a fraction draws a 2 in fntt at the
                                                                            ' text's own y, unlike Ò, which raises it 12 px.
                                                                            If Strings.Left(st, 1) = "^" Then '上付き文字2
                                                                                g3.DrawString("2", fntt, Brushes.Black, xx + q1 + 3, yy)

                                                                                q1 = q1 + 12
                                                                                w1 = w1 + 1

                                                                            Else

                                                                                If Strings.Left(st, 1) = "Ò" Then '上付き文字2
                                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + q1 + 3, yy - 12)
                                                                                    q1 = q1 + 12
                                                                                    w1 = w1 + 1

                                                                                Else

                                                                                    If Strings.Left(st, 1) = "Ó" Then '上付き文字3
                                                                                        g3.DrawString("3", fntt, Brushes.Black, xx + q1 + 3, yy - 12)
                                                                                        q1 = q1 + 12
                                                                                        w1 = w1 + 1

                                                                                    Else

                                                                                        ' Stacked fraction written
                                                                                        ' "#numerator/denominator#": the numerator ends at
                                                                                        ' the first / and the denominator at the next #.
                                                                                        ' That # stays in front for the removal at the end
                                                                                        ' of the pass. Padding is appended after each cut so
                                                                                        ' the later Remove calls stay within st.
                                                                                        If Strings.Left(st, 1) = "#" Then
                                                                                            st = st.Remove(0, 1)
                                                                                            st = st + "  "

                                                                                            ' The numerator must not contain / and the
                                                                                            ' denominator must not contain #. If either
                                                                                            ' terminator is missing, IndexOf returns −1 and
                                                                                            ' Strings.Left throws.
                                                                                            e1 = st.IndexOf("/")

                                                                                            bbb = Strings.Left(st, e1)
                                                                                            st = st.Remove(0, e1 + 1)
                                                                                            st = st + "                                       　  "

                                                                                            e1 = st.IndexOf("#")

                                                                                            bbb2 = Strings.Left(st, e1)
                                                                                            st = st.Remove(0, e1)
                                                                                            st = st + "                                    　 "

                                                                                            q1 = q1 + 2

                                                                                            ' A numerator of "0" prints only 0 and ignores the
                                                                                            ' denominator, and a denominator of "1" prints only
                                                                                            ' the numerator inline at 15 px per character. Any
                                                                                            ' other pair is stacked: numerator at yy − 12,
                                                                                            ' denominator at yy + 11, dividing bar at yy + 13.
                                                                                            If bbb = "0" Then '＊下線なし
                                                                                                g3.DrawString("0", fnt, Brushes.Black, xx + q1, yy)
                                                                                                q1 = q1 + 15
                                                                                                w1 = w1 + 1

                                                                                            Else

                                                                                                ' The test compares the whole denominator text, so
                                                                                                ' "1" prints inline but "11" is stacked.
                                                                                                If bbb2 = "1" Then '＊下線なし

                                                                                                    g3.DrawString(bbb, fnt, Brushes.Black, xx + q1, yy)
                                                                                                    q1 = q1 + bbb.Length * 15
                                                                                                    w1 = w1 + bbb.ToString.Length

                                                                                                Else


                                                                                                    ' The shorter numerator is centred over the
                                                                                                    ' denominator by shifting it 7 px per character of
                                                                                                    ' difference. For numerator "1" over "abc", w2 = 14.
                                                                                                    If bbb.ToString.Length < bbb2.ToString.Length Then
                                                                                                        w2 = (bbb2.ToString.Length - bbb.ToString.Length) * 7
                                                                                                        e1 = xx + q1 + 5
                                                                                                        u = 0
                                                                                                        jj = 0
                                                                                                        kk2 = 0
                                                                                                        kk22 = 0
                                                                                                        kk4 = 0

                                                                                                        ' e1 walks the numerator's x positions. A √ sets u =
                                                                                                        ' 6 to mark a root, stores in jj where its overline
                                                                                                        ' starts, and sets kk4, which only the other branch
                                                                                                        ' uses to shift the denominator.
                                                                                                        For i = 0 To bbb.Length - 1
                                                                                                            If bbb.Substring(i, 1) = "√" Then
                                                                                                                g3.DrawString("√", fnt, Brushes.Black, e1 + w2, yy - 12)
                                                                                                                jj = e1 + w2 + 15 + 5
                                                                                                                e1 = e1 + 15 + 2
                                                                                                                u = 6
                                                                                                                kk4 = 2

                                                                                                            Else

                                                                                                                If bbb.Substring(i, 1) = "Æ" Then
                                                                                                                    ' ± in a numerator draws + 2 px above and - 8 px
                                                                                                                    ' below the numerator line, taking 14 px.
                                                                                                                    g3.DrawString("+", fnt, Brushes.Black, e1 + w2, yy - 14)
                                                                                                                    g3.DrawString("-", fnt, Brushes.Black, e1 + w2, yy - 4)
                                                                                                                    e1 = e1 + 14
                                                                                                                Else

                                                                                                                    ' ^ becomes a raised 2 that takes 10 px. Lowercase
                                                                                                                    ' letters use fntcc 3 px higher than other
                                                                                                                    ' characters, and every non-^ character outside √
                                                                                                                    ' and ± advances 14 px.
                                                                                                                    If bbb.Substring(i, 1) = "^" Then

                                                                                                                        g3.DrawString("2", fntt, Brushes.Black, e1 + w2 + 4, yy - 12 + 2)
                                                                                                                        e1 = e1 + 10

                                                                                                                    Else

                                                                                                                        If bbb.Substring(i, 1) >= "a" And bbb.Substring(i, 1) <= "z" Then
                                                                                                                            g3.DrawString(bbb.Substring(i, 1), fntcc, Brushes.Black, e1 + w2, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g3.DrawString(bbb.Substring(i, 1), fnt, Brushes.Black, e1 + w2, yy - 12)
                                                                                                                        End If

                                                                                                                        e1 = e1 + 14

                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            ' After a root, each + or - moves kk22 to 5 px past
                                                                                                            ' that sign's left edge, so the overline stops just
                                                                                                            ' inside the last such sign instead of running to
                                                                                                            ' the end.
                                                                                                            If u = 6 Then
                                                                                                                If bbb.Substring(i, 1) = "+" Or bbb.Substring(i, 1) = "-" Then
                                                                                                                    kk22 = e1 + 5 - 14
                                                                                                                End If
                                                                                                            End If

                                                                                                        Next i
                                                                                                        ' kk2 is the numerator's end plus 5 px. The overline
                                                                                                        ' stops at kk22 when a sign was found before that
                                                                                                        ' end, and otherwise runs to kk2. For "√3+1" the bar
                                                                                                        ' covers 3 and ends 5 px into the +.
                                                                                                        If u = 6 Then
                                                                                                            kk2 = e1 + w2 + 5
                                                                                                            If kk2 > kk22 + w2 And kk22 > 0 Then
                                                                                                                g3.DrawLine(pen1b, jj, yy - 11, kk22 + w2, yy - 11)
                                                                                                            Else
                                                                                                                g3.DrawLine(pen1b, jj, yy - 11, kk2, yy - 11)
                                                                                                            End If
                                                                                                        End If

                                                                                                        ' Denominator characters sit on a fixed 15 px pitch.
                                                                                                        ' ß and á draw a lowered √ and an overline 10 or 25
                                                                                                        ' px long, starting 10 px into the next slot. They
                                                                                                        ' also set flg3, which lowers every later
                                                                                                        ' denominator character in this call by 4 px until a
                                                                                                        ' Ý.
                                                                                                        For i = 0 To bbb2.Length - 1

                                                                                                            If bbb2.Substring(i, 1) >= "a" And bbb2.Substring(i, 1) <= "z" Then
                                                                                                                g3.DrawString(bbb2.Substring(i, 1), fntcc, Brushes.Black, xx + q1 + 5 + 15 * i, 23 + yy - 12 - 5 + 2)
                                                                                                            Else


                                                                                                                If bbb2.Substring(i, 1) = "^" Then

                                                                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + q1 + 5 + 15 * i, 23 + yy - 12 + 2)

                                                                                                                Else


                                                                                                                    If bbb2.Substring(i, 1) = "ß" Then

                                                                                                                        g3.DrawString("√", fnt, Brushes.Black, xx + q1 + 5 + 15 * i, 23 + yy - 8)
                                                                                                                        flg3 = True
                                                                                                                        g3.DrawLine(pen1b, xx + q1 + 15 + 15 * (i + 1), 25 + yy - 9, xx + q1 + 15 + 15 * (i + 1) + 10, 25 + yy - 9)
                                                                                                                    Else


                                                                                                                        If bbb2.Substring(i, 1) = "á" Then

                                                                                                                            g3.DrawString("√", fnt, Brushes.Black, xx + q1 + 5 + 15 * i, 23 + yy - 8)
                                                                                                                            flg3 = True
                                                                                                                            g3.DrawLine(pen1b, xx + q1 + 15 + 15 * (i + 1), 25 + yy - 9, xx + q1 + 15 + 15 * (i + 1) + 25, 25 + yy - 9)

                                                                                                                        Else

                                                                                                                            If flg3 = False Then
                                                                                                                                g3.DrawString(bbb2.Substring(i, 1), fnt, Brushes.Black, xx + q1 + 5 + 15 * i, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g3.DrawString(bbb2.Substring(i, 1), fnt, Brushes.Black, xx + q1 + 5 + 15 * i, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If


                                                                                                                    End If

                                                                                                                End If

                                                                                                            End If


                                                                                                        Next i
                                                                                                        ' Here the bar length follows the denominator at 13
                                                                                                        ' px per character plus 5. For "abc", kkk2 = 44, the
                                                                                                        ' bar runs from 5 to 57 px past the pen, q1 grows by
                                                                                                        ' 56, and the fraction counts as its denominator
                                                                                                        ' length plus one width unit.
                                                                                                        kkk2 = bbb2.ToString.Length * 13 + 5
                                                                                                        g3.DrawLine(pen1b, xx + q1 + 5, 25 + yy - 12, xx + q1 + kkk2 + 13, 25 + yy - 12)
                                                                                                        q1 = q1 + kkk2 + 7 + 5
                                                                                                        w1 = w1 + bbb2.ToString.Length + 1
                                                                                                    Else

                                                                                                        ' The numerator is at least as long as the
                                                                                                        ' denominator, so the numerator starts at the left
                                                                                                        ' edge and the denominator is shifted right by w2
                                                                                                        ' plus kk4 (2 px when the numerator has a root).
                                                                                                        ' Equal lengths land here with w2 = 0.
                                                                                                        w2 = (bbb.ToString.Length - bbb2.ToString.Length) * 7
                                                                                                        e1 = xx + q1 + 5
                                                                                                        u = 0
                                                                                                        jj = 0
                                                                                                        kk2 = 0
                                                                                                        kk22 = 0
                                                                                                        kk4 = 0

                                                                                                        For i = 0 To bbb.Length - 1
                                                                                                            If bbb.Substring(i, 1) = "√" Then
                                                                                                                g3.DrawString("√", fnt, Brushes.Black, e1, yy - 12)
                                                                                                                jj = e1 + 15 + 5
                                                                                                                e1 = e1 + 15 + 2
                                                                                                                u = 6
                                                                                                                kk4 = 2

                                                                                                            Else

                                                                                                                If bbb.Substring(i, 1) = "Æ" Then
                                                                                                                    g3.DrawString("+", fnt, Brushes.Black, e1, yy - 14)
                                                                                                                    g3.DrawString("-", fnt, Brushes.Black, e1, yy - 4)
                                                                                                                    e1 = e1 + 14
                                                                                                                Else

                                                                                                                    ' ^ in this branch is drawn 2 px higher than in the
                                                                                                                    ' shorter-numerator branch.
                                                                                                                    If bbb.Substring(i, 1) = "^" Then

                                                                                                                        g3.DrawString("2", fntt, Brushes.Black, e1 + 4, yy - 12)
                                                                                                                        e1 = e1 + 10

                                                                                                                    Else

                                                                                                                        If bbb.Substring(i, 1) >= "a" And bbb.Substring(i, 1) <= "z" Then
                                                                                                                            g3.DrawString(bbb.Substring(i, 1), fntcc, Brushes.Black, e1, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g3.DrawString(bbb.Substring(i, 1), fnt, Brushes.Black, e1, yy - 12)
                                                                                                                        End If

                                                                                                                        e1 = e1 + 14

                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If

                                                                                                            If u = 6 Then
                                                                                                                If bbb.Substring(i, 1) = "+" Or bbb.Substring(i, 1) = "-" Then
                                                                                                                    kk22 = e1 + 5 - 14
                                                                                                                End If
                                                                                                            End If

                                                                                                        Next i


                                                                                                        ' Same overline rule as the shorter-numerator
                                                                                                        ' branch, without the w2 shift because the numerator
                                                                                                        ' is not shifted here.
                                                                                                        If u = 6 Then
                                                                                                            kk2 = e1 + 5
                                                                                                            If kk2 > kk22 And kk22 > 0 Then
                                                                                                                g3.DrawLine(pen1b, jj, yy - 11, kk22, yy - 11)
                                                                                                            Else
                                                                                                                g3.DrawLine(pen1b, jj, yy - 11, kk2, yy - 11)
                                                                                                            End If
                                                                                                        End If


                                                                                                        ' Same per-character rules as the other denominator
                                                                                                        ' loop, offset by w2 + kk4.
                                                                                                        For i = 0 To bbb2.Length - 1

                                                                                                            If bbb2.Substring(i, 1) >= "a" And bbb2.Substring(i, 1) <= "z" Then
                                                                                                                g3.DrawString(bbb2.Substring(i, 1), fntcc, Brushes.Black, xx + q1 + 5 + w2 + kk4 + 15 * i, 23 + yy - 12 - 5 + 2)
                                                                                                            Else


                                                                                                                If bbb2.Substring(i, 1) = "^" Then

                                                                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + q1 + 5 + w2 + kk4 + 15 * i, 23 + yy - 12 + 2)

                                                                                                                Else


                                                                                                                    If bbb2.Substring(i, 1) = "ß" Then

                                                                                                                        g3.DrawString("√", fnt, Brushes.Black, xx + q1 + 5 + w2 + kk4 + 15 * i, 23 + yy - 8)
                                                                                                                        flg3 = True
                                                                                                                        g3.DrawLine(pen1b, xx + q1 + 15 + w2 + kk4 + 15 * (i + 1), 25 + yy - 9, xx + q1 + 15 + w2 + kk4 + 15 * (i + 1) + 10, 25 + yy - 9)
                                                                                                                    Else


                                                                                                                        If bbb2.Substring(i, 1) = "á" Then

                                                                                                                            g3.DrawString("√", fnt, Brushes.Black, xx + q1 + 5 + w2 + kk4 + 15 * i, 23 + yy - 8)
                                                                                                                            flg3 = True
                                                                                                                            g3.DrawLine(pen1b, xx + q1 + 15 + w2 + kk4 + 15 * (i + 1), 25 + yy - 9, xx + q1 + 15 + w2 + kk4 + 15 * (i + 1) + 25, 25 + yy - 9)

                                                                                                                        Else

                                                                                                                            If flg3 = False Then
                                                                                                                                g3.DrawString(bbb2.Substring(i, 1), fnt, Brushes.Black, xx + q1 + 5 + w2 + kk4 + 15 * i, 23 + yy - 12)

                                                                                                                            Else
                                                                                                                                g3.DrawString(bbb2.Substring(i, 1), fnt, Brushes.Black, xx + q1 + 5 + w2 + kk4 + 15 * i, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If


                                                                                                                    End If

                                                                                                                End If

                                                                                                            End If


                                                                                                        Next i

                                                                                                        ' The bar length follows the numerator at 14 px per
                                                                                                        ' character plus 5, extended by u (6 px) when the
                                                                                                        ' numerator has a root. For "√3" over "2": kkk = 33,
                                                                                                        ' the bar ends 46 px past the pen and q1 grows by
                                                                                                        ' 46.
                                                                                                        kkk = bbb.ToString.Length * 14 + 5

                                                                                                        g3.DrawLine(pen1b, xx + q1 + 5, 25 + yy - 12, xx + q1 + kkk + 7 + u, 25 + yy - 12)
                                                                                                        q1 = q1 + kkk + 7 + 5 + u - 5
                                                                                                        ' The fraction counts as its numerator length plus
                                                                                                        ' one width unit.
                                                                                                        w1 = w1 + bbb.ToString.Length + 1

                                                                                                    End If

                                                                                                End If

                                                                                            End If
                                                                                        Else

                                                                                            ' Any other character, padding spaces included, is
                                                                                            ' drawn in fnt at the text's y. When its Length
                                                                                            ' equals LenB of it, it takes 14 px and one width
                                                                                            ' unit; otherwise it takes 28 px (12 px for °) and
                                                                                            ' two units.
                                                                                            g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + q1, yy)

                                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then

                                                                                                q1 = q1 + 14
                                                                                                w1 = w1 + 1
                                                                                            Else


                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    q1 = q1 + 12
                                                                                                Else
                                                                                                    q1 = q1 + 28
                                                                                                End If

                                                                                                w1 = w1 + 2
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

            ' Wrap when w1 reaches twice su or q1 exceeds 27 px per su. With su = 10 that is 20
            ' width units or more than 270 px. The test runs after every pass, including passes
            ' that only consumed a marker or padding.
            If w1 >= su * 2 Or q1 > 27 * su Then 'su_行数

                ' If the next character is a comma or full stop, it is drawn at the end of this
                ' line so the new line does not open with it. The current character is dropped
                ' here and the punctuation by the removal below, with one space appended to keep
                ' the length. After a run, the character tested is the one after its closing
                ' marker.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + q1, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                i = q1
                ' The next line starts 40 px lower at the left margin, with the width count
                ' cleared.
                w1 = 0
                yy = yy + j
                q1 = 0 '改行


            End If

            ' Removes the character just handled; after a run or fraction this is its closing
            ' marker.
            st = st.Remove(0, 1) '一文字消

        Next
        ' Only the scratch bitmap and its Graphics are released here; g3, the fonts and pen1b are
        ' left to the form.
        g31.Dispose()
        bit1.Dispose()
    End Sub


    ''' <summary>
    ''' Computes the least common multiple through the greatest common divisor, found by trying
    ''' every i from 1 to the smaller value (at least 200). For 12 and 18: aaa = 6, aa = 2, bb = 3,
    ''' and the result is 2 × 3 × 6 = 36. A zero argument is divisible by every i, so aaa becomes
    ''' the largest divisor of the other value up to 200.
    ''' </summary>
    Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer

        ' aaa ends at least 1 because i = 1 divides every integer, so the divisions below never
        ' divide by zero.
        Dim aaa As Integer
        ' Abs keeps the bound positive for negative inputs, and Mod by a positive i gives 0 for
        ' negative multiples too, so −4 and 6 give aaa = 2.
        For i = 1 To Math.Max(200, Math.Min(Math.Abs(aa), Math.Abs(bb)))
            If aa Mod i = 0 And bb Mod i = 0 Then
                aaa = i
            End If
        Next

        ' / yields a Double that is narrowed back to Integer. aaa divides both values, so no
        ' rounding occurs.
        aa = aa / aaa
        bb = bb / aaa
        ' The sign follows the inputs: −4 and 6 give −2 × 3 × 2 = −12. The product must fit in
        ' Integer.
        Smallbai = aa * bb * aaa

    End Function

End Class
