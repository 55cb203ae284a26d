Imports System.Drawing.Color
Partial Public Class Form105
    Inherits Form

    ''' <summary>
    ''' xx and yy give the start point on g3, and yy is moved down 12 px before drawing. st is the
    ''' marked-up text and su sets the line length. A line breaks once n reaches 2*su or m exceeds
    ''' 27*su; for example, su = 10 breaks at 20 units or past 270 px.
    ''' </summary>
    Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim m, x, y, sj, n, i, j, v, vv, kk, k, suu, txt2, ll, vn As Integer
        Dim p1, p2, st2, st3 As String
        ' Scratch bitmap for tall brackets: each bracket is drawn here at normal size, then
        ' stretched to twice the height when copied onto g3. It is filled with opaque white every
        ' time, so each copied 50×200 block covers whatever g3 already holds in that area.
        Dim bmp As New Bitmap(50, 100)
        Dim g4 As Graphics
        g4 = Graphics.FromImage(bmp)
        Dim hab As Boolean
        ' sj is the line pitch, so each wrap moves yy down 40 px. m is the horizontal offset from
        ' xx and n the character count on the current line; both go back to 0 on a wrap.
        sj = 40
        yy = 12 + yy
        m = 0
        n = 0
        ' The For bound is taken from the starting length, so each pass must leave exactly one
        ' character for the Remove at the bottom to drop. Tokens that swallow several characters
        ' re-pad st with spaces for that reason, and any padding reached before the loop ends is
        ' drawn as ordinary 14 px spaces.
        For i = 1 To st.Length
            ' Þ and Ý only set hab. It decides whether later plain denominator characters sit at
            ' yy+11 (False) or 4 px lower at yy+15 (True). They draw nothing and leave m and n
            ' unchanged.
            If Strings.Left(st, 1) = "Þ" Then '←'回転
                hab = True
                GoTo jump
            End If
            If Strings.Left(st, 1) = "Ý" Then '→'回転
                hab = False
                GoTo jump
            End If
            ' Characters passing this test are drawn in fntcc, 4 px above the baseline. m and w
            ' take 22 px and other letters 15 px, and each counts 1 in n.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + m, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then '英小文字
                    m = m + 22
                Else
                    m = m + 15
                End If

                n = n + 1
                GoTo jump
            End If
            ' $text$ is drawn on g3 in fnti at 32 px per character. The closing $ must be present:
            ' without it IndexOf returns -1 and Left raises an error.
            If Strings.Left(st, 1) = "$" Then 'VL,2√,n√
                ' The opening $ is dropped and three spaces are appended, then everything before
                ' the closing $ becomes st2. Example: "$ab$c" gives st2 = "ab", and st becomes
                ' "$c" plus seven spaces. The Remove at the bottom then drops that $, so the next
                ' pass starts at c.
                st = st.Remove(0, 1) & "   "
                x = st.IndexOf("$")
                st2 = Strings.Left(st, x)
                suu = st2.Length + 2
                st3 = ""
                For j = 1 To suu
                    st3 = st3 & " "
                Next
                st = st.Remove(0, x) & st3
                g3.DrawString(st2, fnti, Brushes.Black, xx + m + 3, yy)
                m = m + st2.Length * 32
                n = n + st2.Length
                GoTo jump
            End If
            ' These two superscripts are drawn on g3, 12 px above the baseline.
            If Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + m + 3, yy - 12)
                m = m + 12
                n = n + 1
                GoTo jump
            End If
            If Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + m + 3, yy - 12)
                m = m + 12
                n = n + 1
                GoTo jump
            End If
            ' ~ and ¡ draw a small 3 or 4 in fntt on the baseline rather than raised, each
            ' advancing 12 px.
            If Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + m + 3, yy)
                m = m + 12
                n = n + 1
                GoTo jump
            End If
            If Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fntt, Brushes.Black, xx + m + 3, yy)
                m = m + 12
                n = n + 1
                GoTo jump
            End If
            ' Í and Ú draw a tall ( or { through the scratch bitmap, 12 px above the baseline, and
            ' advance 11 px. Ì and Ù do the same for ) and }, advancing 12 px (14 - 5 + 3).
            If Strings.Left(st, 1) = "Í" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bmp, xx + m + 5, yy - 12, 50, 200)
                m = m + 11
                n = n + 1
                GoTo jump
            End If
            If Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bmp, xx + m + 3, yy - 12, 50, 200)
                m = m + 14 - 5 + 3
                n = n + 1
                GoTo jump
            End If
            If Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bmp, xx + m + 5, yy - 12, 50, 200)
                m = m + 11
                n = n + 1
                GoTo jump
            End If
            If Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bmp, xx + m + 3, yy - 12, 50, 200)
                m = m + 14 - 5 + 3
                n = n + 1
                GoTo jump
            End If
            ' &...& is a square root. The radicand between the markers is cut out the same way as
            ' $ text, and a √ is drawn. kk records where the radicand begins, so the overbar can
            ' run from there to the final pen position.
            If Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                x = st.IndexOf("&")
                st2 = Strings.Left(st, x)
                suu = st2.Length + 2
                st3 = ""
                For j = 1 To suu
                    st3 = st3 & " "
                Next
                st = st.Remove(0, x) & st3
                g3.DrawString("√", fnt, Brushes.Black, xx + m + 3, yy)
                m = m + 22
                kk = m
                ' Radicand characters are measured much like top-level text, but ^ becomes a
                ' baseline 2, characters in the ( to 9 range take 14 px and others take 28 px. st2
                ' loses its first character each pass, so Left(st2, 1) is always the current one.
                For j = 1 To st2.Length
                    If Strings.Left(st2, 1) >= "a" And Strings.Left(st2, i) < "{" Then
                        g3.DrawString(Strings.Left(st2, 1), fntcc, Brushes.Black, xx + m, yy - 6 + 2)
                        If Strings.Left(st2, 1) = "m" Or Strings.Left(st2, 1) = "w" Then '英小文字
                            m = m + 22
                        Else
                            m = m + 15
                        End If

                        n = n + 1
                    Else
                        If Strings.Left(st2, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + m + 3, yy)
                            m = m + 12
                            n = n + 1
                        Else
                            g3.DrawString(Strings.Left(st2, 1), fnt, Brushes.Black, xx + m, yy)
                            If Strings.Left(st2, 1) >= "(" And Strings.Left(st2, i) < ":" Then
                                m = m + 14
                                n = n + 1
                            Else
                                m = m + 28
                                n = n + 1
                            End If
                        End If
                    End If
                    st2 = st2.Remove(0, 1)
                Next
                ' The overbar runs one pixel below yy, from where the radicand starts to where it
                ' ends.
                g3.DrawLine(pen1b, xx + kk, yy + 1, xx + m, yy + 1)
                GoTo jump
            End If

            ' @...@ draws the enclosed text in fnt at a fixed 16 px per character, counting each
            ' character once in n.
            If Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                x = st.IndexOf("@")
                st2 = Strings.Left(st, x)
                suu = st2.Length + 2
                st3 = ""
                For j = 1 To suu
                    st3 = st3 & " "
                Next
                st = st.Remove(0, x) & st3
                g3.DrawString(st2, fnt, Brushes.Black, xx + m + 3, yy)
                m = m + st2.Length * 16
                n = n + st2.Length
                GoTo jump
            End If
            ' ¢...¢ draws the enclosed text with a half-arc over it. Start angle 185° and sweep
            ' 170° keep the arc on the upper side of its 10 px-high box. The box is 24 px wide for
            ' two characters and 36 px otherwise, and the advance is 16 px per character.
            If Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                x = st.IndexOf("¢")
                st2 = Strings.Left(st, x)
                suu = st2.Length + 2
                st3 = ""
                For j = 1 To suu
                    st3 = st3 & " "
                Next
                st = st.Remove(0, x) & st3
                g3.DrawString(st2, fnt, Brushes.Black, xx + m + 3, yy)
                If st2.Length = 2 Then
                    g3.DrawArc(pen1b, xx + m + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + m + 8, yy - 2, 36, 10, 185, 170)
                End If
                m = m + st2.Length * 16
                n = n + st2.Length
                GoTo jump
            End If
            ' Æ stacks + over -, 10 px apart, to form ±, advancing 17 px.
            If Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + m + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + m + 3, yy + 8)
                m = m + 17
                n = n + 1
                GoTo jump
            End If

            ' ^ outside a fraction gives a small 2 on the baseline.
            If Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + m + 3, yy)
                m = m + 12
                n = n + 1
                GoTo jump
            End If
            If Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + m + 3, yy - 12)
                m = m + 12
                n = n + 1
                GoTo jump
            End If
            If Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + m + 3, yy - 12)
                m = m + 12
                n = n + 1
                GoTo jump
            End If
            ' #num/den# is a stacked fraction. The first / splits numerator st2 from denominator
            ' st3, and the next # closes it. st is padded generously at each cut so the rest of
            ' the loop still has characters. Example: "#12/3#" gives st2 = "12" and st3 = "3".
            If Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & "  "
                x = st.IndexOf("/")
                st2 = Strings.Left(st, x)
                st = st.Remove(0, x + 1) & "                                       　  "
                x = st.IndexOf("#")
                st3 = Strings.Left(st, x)
                st = st.Remove(0, x) & "                                    　 "
                m = m + 2

                ' A zero numerator draws a single 0, and a denominator of 1 draws the numerator
                ' inline, so neither case gets a fraction bar.
                If st2 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + m, yy)
                    m = m + 15
                    n = n + 1
                    GoTo jump
                End If
                If st3 = "1" Then
                    g3.DrawString(st2, fnt, Brushes.Black, xx + m, yy)
                    m = m + st2.Length * 15
                    n = n + st2.ToString.Length
                    GoTo jump
                End If
                ' For a narrower numerator, vv = 7 px per missing character shifts the numerator
                ' right, centring it over the denominator. Numerator glyphs sit near yy-12,
                ' denominator glyphs near yy+11 and the bar at yy+13. Example: "#1/12#" gives vv =
                ' 7.
                If st2.ToString.Length < st3.ToString.Length Then
                    vv = (st3.ToString.Length - st2.ToString.Length) * 7
                    txt2 = xx + m + 5
                    v = 0
                    kk = 0
                    ll = 0
                    k = 0
                    vn = 0
                    For j = 0 To st2.Length - 1
                        ' A √ in the numerator starts an overbar at kk, which already includes vv,
                        ' and sets v = 6 and vn = 2. Each later + or - moves k to 5 px into that
                        ' sign. The bar therefore stops at the last sign after the root, or at the
                        ' numerator end ll when there is none.
                        If st2.Substring(j, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, txt2 + vv, yy - 12)
                            kk = txt2 + vv + 15 + 5
                            txt2 = txt2 + 15 + 2
                            v = 6
                            vn = 2
                        Else
                            If st2.Substring(j, 1) = "Æ" Then
                                g3.DrawString("+", fnt, Brushes.Black, txt2 + vv, yy - 14)
                                g3.DrawString("-", fnt, Brushes.Black, txt2 + vv, yy - 4)
                                txt2 = txt2 + 14
                            Else
                                If st2.Substring(j, 1) = "^" Then
                                    g3.DrawString("2", fntt, Brushes.Black, txt2 + vv + 4, yy - 12 + 2)
                                    txt2 = txt2 + 10
                                Else
                                    If st2.Substring(j, 1) >= "a" And st2.Substring(j, 1) <= "z" Then
                                        g3.DrawString(st2.Substring(j, 1), fntcc, Brushes.Black, txt2 + vv, yy - 12 - 5 + 2)
                                    Else
                                        g3.DrawString(st2.Substring(j, 1), fnt, Brushes.Black, txt2 + vv, yy - 12)
                                    End If
                                    txt2 = txt2 + 14
                                End If
                            End If
                        End If
                        If v = 6 Then
                            If st2.Substring(j, 1) = "+" Or st2.Substring(j, 1) = "-" Then
                                k = txt2 + 5 - 14
                            End If
                        End If
                    Next
                    ' k and ll were measured without vv, so vv is added here to match the shifted
                    ' glyphs.
                    If v = 6 Then
                        ll = txt2 + 5
                        If ll > k And k > 0 Then
                            g3.DrawLine(pen1b, kk, yy - 11, k + vv, yy - 11)
                        Else
                            g3.DrawLine(pen1b, kk, yy - 11, ll + vv, yy - 11)
                        End If
                    End If
                    ' Denominator glyphs step 15 px each from xx+m+5. ß and á draw a √ with an
                    ' overbar 10 or 25 px long, starting 25 px to its right. They also set hab to
                    ' True, so the remaining plain denominator characters, here and in later
                    ' fractions, drop 4 px.
                    For j = 0 To st3.Length - 1
                        If st3.Substring(j, 1) >= "a" And st3.Substring(j, 1) <= "z" Then
                            g3.DrawString(st3.Substring(j, 1), fntcc, Brushes.Black, xx + m + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                        Else
                            If st3.Substring(j, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, xx + m + 5 + 15 * j, 23 + yy - 12 + 2)
                            Else
                                If st3.Substring(j, 1) = "ß" Then
                                    g3.DrawString("√", fnt, Brushes.Black, xx + m + 5 + 15 * j, 23 + yy - 8)
                                    hab = True
                                    g3.DrawLine(pen1b, xx + m + 15 + 15 * (j + 1), 25 + yy - 9, xx + m + 15 + 15 * (j + 1) + 10, 25 + yy - 9)
                                Else
                                    If st3.Substring(j, 1) = "á" Then
                                        g3.DrawString("√", fnt, Brushes.Black, xx + m + 5 + 15 * j, 23 + yy - 8)
                                        hab = True
                                        g3.DrawLine(pen1b, xx + m + 15 + 15 * (j + 1), 25 + yy - 9, xx + m + 15 + 15 * (j + 1) + 25, 25 + yy - 9)
                                    Else
                                        If hab = False Then
                                            g3.DrawString(st3.Substring(j, 1), fnt, Brushes.Black, xx + m + 5 + 15 * j, 23 + yy - 12)
                                        Else
                                            g3.DrawString(st3.Substring(j, 1), fnt, Brushes.Black, xx + m + 5 + 15 * j, 23 + yy - 8)
                                        End If
                                    End If
                                End If

                            End If
                        End If


                    Next
                    ' The bar and the advance use the denominator width at 13 px per character
                    ' plus 5. For "#1/12#", y = 31, the bar runs from xx+m+5 to xx+m+44 and m
                    ' grows by 43, while n grows by the denominator length plus 1.
                    y = st3.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + m + 5, 25 + yy - 12, xx + m + y + 13, 25 + yy - 12)
                    m = m + y + 7 + 5
                    n = n + st3.ToString.Length + 1
                    GoTo jump
                End If

                ' When the numerator is at least as wide, vv = 7 px per extra character shifts the
                ' denominator right instead, and vn adds 2 more when the numerator holds a root.
                ' The numerator starts unshifted at xx+m+5, so kk, k and ll are used as measured.
                vv = (st2.ToString.Length - st3.ToString.Length) * 7
                txt2 = xx + m + 5
                v = 0
                kk = 0
                ll = 0
                k = 0
                vn = 0
                For j = 0 To st2.Length - 1
                    If st2.Substring(j, 1) = "√" Then
                        g3.DrawString("√", fnt, Brushes.Black, txt2, yy - 12)
                        kk = txt2 + 15 + 5
                        txt2 = txt2 + 15 + 2
                        v = 6
                        vn = 2
                    Else
                        If st2.Substring(j, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, txt2, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, txt2, yy - 4)
                            txt2 = txt2 + 14
                        Else
                            If st2.Substring(j, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, txt2 + 4, yy - 12)
                                txt2 = txt2 + 10
                            Else
                                If st2.Substring(j, 1) >= "a" And st2.Substring(j, 1) <= "z" Then
                                    g3.DrawString(st2.Substring(j, 1), fntcc, Brushes.Black, txt2, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(st2.Substring(j, 1), fnt, Brushes.Black, txt2, yy - 12)
                                End If
                                txt2 = txt2 + 14
                            End If
                        End If
                    End If
                    If v = 6 Then
                        If st2.Substring(j, 1) = "+" Or st2.Substring(j, 1) = "-" Then
                            k = txt2 + 5 - 14
                        End If
                    End If
                Next
                If v = 6 Then
                    ll = txt2 + 5
                    If ll > k And k > 0 Then
                        g3.DrawLine(pen1b, kk, yy - 11, k, yy - 11)
                    Else
                        g3.DrawLine(pen1b, kk, yy - 11, ll, yy - 11)
                    End If
                End If
                For j = 0 To st3.Length - 1
                    If st3.Substring(j, 1) >= "a" And st3.Substring(j, 1) <= "z" Then
                        g3.DrawString(st3.Substring(j, 1), fntcc, Brushes.Black, xx + m + 5 + vv + vn + 15 * j, 23 + yy - 12 - 5 + 2)
                    Else
                        If st3.Substring(j, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + m + 5 + vv + vn + 15 * j, 23 + yy - 12 + 2)
                        Else
                            If st3.Substring(j, 1) = "ß" Then
                                g3.DrawString("√", fnt, Brushes.Black, xx + m + 5 + vv + vn + 15 * j, 23 + yy - 8)
                                hab = True
                                g3.DrawLine(pen1b, xx + m + 15 + vv + vn + 15 * (j + 1), 25 + yy - 9, xx + m + 15 + vv + vn + 15 * (j + 1) + 10, 25 + yy - 9)
                            Else
                                If st3.Substring(j, 1) = "á" Then
                                    g3.DrawString("√", fnt, Brushes.Black, xx + m + 5 + vv + vn + 15 * j, 23 + yy - 8)
                                    hab = True
                                    g3.DrawLine(pen1b, xx + m + 15 + vv + vn + 15 * (j + 1), 25 + yy - 9, xx + m + 15 + vv + vn + 15 * (j + 1) + 25, 25 + yy - 9)
                                Else
                                    If hab = False Then
                                        g3.DrawString(st3.Substring(j, 1), fnt, Brushes.Black, xx + m + 5 + vv + vn + 15 * j, 23 + yy - 12)
                                    Else
                                        g3.DrawString(st3.Substring(j, 1), fnt, Brushes.Black, xx + m + 5 + vv + vn + 15 * j, 23 + yy - 8)

                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                ' The bar length comes from the numerator at 14 px per character, plus v = 6 when
                ' a root is present. For "#12/3#", x = 33, the bar spans xx+m+5 to xx+m+40 and m
                ' advances 40 (33 + 7 + 5 + 0 - 5). The 3 sits at xx+m+12.
                x = st2.ToString.Length * 14 + 5
                g3.DrawLine(pen1b, xx + m + 5, 25 + yy - 12, xx + m + x + 7 + v, 25 + yy - 12)
                m = m + x + 7 + 5 + v - 5
                n = n + st2.ToString.Length + 1
                GoTo jump
            End If
            ' Any other character is drawn in fnt. When LenB matches its length it advances 14 px
            ' and counts 1. Otherwise it takes 28 px (12 px for °) and counts 2, so su such
            ' characters fill a line.
            g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + m, yy)
            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                m = m + 14
                n = n + 1
            Else
                If Strings.Left(st, 1) = "°" Then
                    m = m + 12
                Else
                    m = m + 28
                End If
                n = n + 2
            End If
jump:
            ' The wrap check runs after every token, including markers that draw nothing. If the
            ' next waiting character is one of the listed commas or stops, it is drawn at the end
            ' of the current line rather than opening the next one. Appending a space before the
            ' extra Remove means both characters go in this pass while st still shrinks by only
            ' one.
            If (n >= su * 2 Or m > 27 * su) Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or
                     Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + m, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                x = m
                n = 0
                yy = yy + sj
                m = 0
            End If
            st = st.Remove(0, 1)
        Next
        ' Only the scratch bitmap and its Graphics are released here; g3 is left open.
        g4.Dispose()
        bmp.Dispose()
    End Sub
    ''' <summary>
    ''' Returns the least common multiple, using the largest common divisor.
    ''' Example: 12 and 18 give ret = 6, then 2 * 3 * 6 = 36. ret is at least 1, since 1 divides
    ''' everything.
    ''' </summary>
    Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer
        ' ret ends as the largest i dividing both inputs. For any nonzero input every divisor is
        ' at most its absolute value, so raising the bound to 200 only adds failing passes. When
        ' both inputs are 0, every i divides them, ret ends at 200 and the result is 0.
        Dim ret As Integer
        For i As Integer = 1 To Math.Max(200, Math.Max(Math.Abs(aa), Math.Abs(bb)))
            If aa Mod i = 0 And bb Mod i = 0 Then
                ret = i
            End If
        Next
        ' ret divides both exactly, so the Double from / converts back to Integer without
        ' rounding. With 0 and 5, ret = 5 and the result is 0.
        aa = aa / ret
        bb = bb / ret
        ' The sign is negative when exactly one input is: -4 and 6 give ret = 2 and -2 * 3 * 2 =
        ' -12. A product beyond the Integer range raises OverflowException under default overflow
        ' checking.
        Return aa * bb * ret
    End Function

End Class
