' Lays out a marked-up line of mathematical text on the form's `g` surface and wraps it onto
' further lines when it grows too wide. `Gyou2` walks the string one character at a time. Special
' marker characters switch it into drawing superscripts, tall brackets, radicals, arcs, stacked
' plus/minus signs or `#a/b#` fractions, and all other characters are drawn as plain text. Two
' running counters track the layout: `v` is the pixel offset along the current line and `w` is a
' width count in half-width units. `LenB` supplies a Shift_JIS byte count so that full-width
' characters advance twice as far as narrow ones.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Partial Public Class Form51
    Inherits Form

    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS, where ASCII and half-width katakana use one
    ''' byte and most full-width characters use two. `Gyou2` compares this with the character count
    ''' to tell narrow characters from wide ones.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").
                                           GetByteCount(stTarget)

    End Function
    ''' <summary>
    ''' Draws `st` starting at (`xx`, `yy`). `su` sets the line width: a line breaks once `w`
    ''' reaches `su*2` half-width units or `v` passes `27*su` pixels. For example, with `su` = 10,
    ''' ten full-width characters give `w` = 20 and `v` = 280, so the line breaks after the tenth
    ''' one.
    ''' </summary>
    Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim i, j, k, r, s, t, u, v, w, x, y, kk, ss, juu, dom As Integer
        Dim cnt, sp As Integer
        Dim ans, a1, a2 As String
        ' Scratch bitmap for the tall bracket glyphs. It is disposed on the empty-string exit and
        ' again after the loop.
        Dim bmp8 As New Bitmap(50, 100)
        Dim g8 As Graphics = Graphics.FromImage(bmp8)
        If st = "" Then g8.Dispose() : bmp8.Dispose() : Exit Sub
        ' Set by the `Þ` marker and cleared by `Ý`. The `ß` and `á` roots in a fraction
        ' denominator also set it, and it stays set for the rest of the call. It is read only when
        ' drawing denominator characters, where it lowers them by 4 pixels.
        Dim fra As Boolean = False
        ' Vertical distance in pixels between wrapped lines.
        ss = 40
        ' Moves the baseline down 12 pixels so that superscripts drawn at `yy - 12` land on the
        ' caller's original `yy`.
        yy = 12 + yy
        v = 0
        w = 0
        ' The loop count is fixed from the starting length. Every iteration drops at least the
        ' first character at the end of the loop. The segment branches append spaces so the string
        ' keeps enough characters for the remaining passes, and those spaces are then drawn by the
        ' final plain-text branch.
        For cnt = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                fra = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                fra = False
            ElseIf (Strings.Left(st, 1) >= "a" And Strings.Left(st, cnt) < "{") Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + v, yy - 6 + 2)
                ' Wide letters `m` and `w` advance 22 pixels; other letters advance 15.
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    v = v + 22
                Else
                    v = v + 15
                End If
                w = w + 1

            ElseIf Strings.Left(st, 1) = "$" Then
                ' The text between a pair of `$` markers is consumed in one pass. For `$ab$c`,
                ' `ans` becomes `"ab"` and `st` becomes `"$c"` plus padding, and the closing `$`
                ' is dropped at the end of the loop. A `$` with no later `$` gives `kk` = -1,
                ' which makes the `Left` call fail.
                st = st.Remove(0, 1) + "   "
                kk = st.IndexOf("$")
                ans = Strings.Left(st, kk)
                a1 = ""
                For sp = 1 To ans.Length + 2
                    a1 = a1 + " "
                Next sp
                st = st.Remove(0, kk) + a1
                ' The segment is drawn in `fnti` and advances 32 pixels per character.
                g.DrawString(ans, fnti, Brushes.Black, xx + v + 3, yy)
                v = v + ans.Length * 32
                w = w + ans.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + v + 3, yy - 12)
                v = v + 12
                w = w + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + v + 3, yy - 12)
                v = v + 12
                w = w + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + v + 3, yy)
                v = v + 12
                w = w + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, Brushes.Black, xx + v + 3, yy)
                v = v + 12
                w = w + 1

            ElseIf Strings.Left(st, 1) = "Í" Then
                ' The bracket is drawn into the 50x100 bitmap on a white fill and then stretched
                ' to 50x200, which doubles its height. The white fill covers whatever was already
                ' drawn under that area.
                g8.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g8.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bmp8, xx + v + 5, yy - 12, 50, 200)
                v = v + 11
                w = w + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g8.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g8.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bmp8, xx + v + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 pixels (14 - 5 + 3), one more than opening ones.
                v = v + 14 - 5 + 3
                w = w + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g8.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g8.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bmp8, xx + v + 5, yy - 12, 50, 200)
                v = v + 11
                w = w + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g8.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g8.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bmp8, xx + v + 3, yy - 12, 50, 200)
                v = v + 14 - 5 + 3
                w = w + 1

            ElseIf Strings.Left(st, 1) = "&" Then
                ' `&...&` draws a root sign followed by its contents, then an overbar that runs
                ' from `u`, just after the sign, to the final `v`.
                st = st.Remove(0, 1) + "   "
                kk = st.IndexOf("&")
                ans = Strings.Left(st, kk)
                a1 = ""
                For sp = 1 To ans.Length + 2
                    a1 = a1 + " "
                Next sp
                st = st.Remove(0, kk) + a1
                g.DrawString("√", fnt, Brushes.Black, xx + v + 3, yy)
                v = v + 22
                u = v
                For sp = 1 To ans.Length
                    If (Strings.Left(ans, 1) >= "a" And Strings.Left(ans, cnt) < "{") Then
                        g.DrawString(Strings.Left(ans, 1), fntcc, Brushes.Black, xx + v, yy - 6 + 2)
                        If Strings.Left(ans, 1) = "m" Or Strings.Left(ans, 1) = "w" Then
                            v = v + 22
                        Else
                            v = v + 15
                        End If
                        w = w + 1
                    ElseIf Strings.Left(ans, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + v + 3, yy)
                        v = v + 12
                        w = w + 1
                    Else
                        g.DrawString(Strings.Left(ans, 1), fnt, Brushes.Black, xx + v, yy)
                        ' Characters from `(` through `9` are treated as narrow (14 pixels);
                        ' anything else inside the root is treated as wide (28 pixels).
                        If Strings.Left(ans, 1) >= "(" And Strings.Left(ans, cnt) < ":" Then
                            v = v + 14
                            w = w + 1
                        Else
                            v = v + 28
                            w = w + 1
                        End If
                    End If
                    ans = ans.Remove(0, 1)
                Next sp
                ' The overbar sits 1 pixel below the baseline, so it spans the contents drawn
                ' between `u` and `v`.
                g.DrawLine(pen1b, xx + u, yy + 1, xx + v, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                kk = st.IndexOf("@")
                ans = Strings.Left(st, kk)
                a1 = ""
                For sp = 1 To ans.Length + 2
                    a1 = a1 + " "
                Next sp
                st = st.Remove(0, kk) + a1
                ' `@...@` draws the segment in `fnt` at 16 pixels per character.
                g.DrawString(ans, fnt, Brushes.Black, xx + v + 3, yy)
                v = v + ans.Length * 16
                w = w + ans.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                kk = st.IndexOf("¢")
                ans = Strings.Left(st, kk)
                a1 = ""
                For sp = 1 To ans.Length + 2
                    a1 = a1 + " "
                Next sp
                st = st.Remove(0, kk) + a1
                g.DrawString(ans, fnt, Brushes.Black, xx + v + 3, yy)
                If ans.Length = 2 Then
                    ' The arc runs from 185 to 355 degrees, which places it across the top of the
                    ' text. It is 24 pixels wide for two characters and 36 pixels otherwise.
                    g.DrawArc(pen1b, xx + v + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + v + 8, yy - 2, 36, 10, 185, 170)
                End If
                v = v + ans.Length * 16
                w = w + ans.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Stacks `+` above `-` in a single 17-pixel cell.
                g.DrawString("+", fnt, Brushes.Black, xx + v + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + v + 3, yy + 8)
                v = v + 17
                w = w + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + v + 3, yy)
                v = v + 12
                w = w + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + v + 3, yy - 12)
                v = v + 12
                w = w + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + v + 3, yy - 12)
                v = v + 12
                w = w + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' Parses `#numerator/denominator#` into `a1` and `a2`. A `/` or closing `#` must
                ' follow, or `IndexOf` gives -1 and the `Left` call fails.
                st = st.Remove(0, 1) + "  "
                kk = st.IndexOf("/")
                a1 = Strings.Left(st, kk)
                st = st.Remove(0, kk + 1) + "                   　  "
                kk = st.IndexOf("#")
                a2 = Strings.Left(st, kk)
                st = st.Remove(0, kk) + "                    　 "
                v = v + 2
                ' A numerator of `"0"` is drawn alone, and a denominator of `"1"` shows only the
                ' numerator, so neither draws a fraction bar.
                If a1 = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + v, yy)
                    v = v + 15
                    w = w + 1
                ElseIf a2 = "1" Then
                    g.DrawString(a1, fnt, Brushes.Black, xx + v, yy)
                    v = v + a1.Length * 15
                    w = w + a1.ToString.Length
                ElseIf a1.ToString.Length < a2.ToString.Length Then
                    ' When the numerator is shorter, it is shifted right by 7 pixels per character
                    ' of difference to centre it. For `a1` = `"1"` and `a2` = `"12"`, `kk` = 7.
                    kk = (a2.ToString.Length - a1.ToString.Length) * 7
                    i = xx + v + 5
                    s = 0
                    t = 0
                    r = 0
                    u = 0
                    y = 0
                    For j = 0 To a1.Length - 1
                        If a1.Substring(j, 1) = "√" Then
                            g.DrawString("√", fnt, Brushes.Black, i + kk, yy - 12)
                            t = i + 15 + 5
                            i = i + 15 + 2
                            s = 6
                            u = 2
                            x = i
                            ' `juu` counts the characters from the first root sign to the end of
                            ' the numerator. It sets the overbar length to `15*juu - 7`, so `"√3"`
                            ' gets a 23-pixel bar.
                            juu = a1.Length - a1.IndexOf("√")
                        ElseIf a1.Substring(j, 1) = "Æ" Then
                            g.DrawString("+", fnt, Brushes.Black, i + kk, yy - 14)
                            g.DrawString("-", fnt, Brushes.Black, i + kk, yy - 4)
                            i = i + 14
                        ElseIf a1.Substring(j, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, i + kk + 4, yy - 12)
                            i = i + 10
                        ElseIf a1.Substring(j, 1) = "~" Then
                            g.DrawString("3", fntt, Brushes.Black, i + kk + 4, yy - 12)
                            i = i + 10
                        ElseIf a1.Substring(j, 1) >= "a" And a1.Substring(j, 1) <= "z" Then
                            g.DrawString(a1.Substring(j, 1), fntcc, Brushes.Black, i + kk, yy - 12 - 5 + 2)
                            i = i + 14
                        Else
                            g.DrawString(a1.Substring(j, 1), fnt, Brushes.Black, i + kk, yy - 12)
                            i = i + 14
                        End If
                        ' After a root sign, each `+` or `-` records in `y` its position plus 5,
                        ' so the overbar in the longer-numerator branch can stop before the sign.
                        If s = 6 Then
                            If a1.Substring(j, 1) = "+" Or a1.Substring(j, 1) = "-" Then
                                y = i + 5 - 14
                            End If
                        End If
                    Next
                    If a1.IndexOf("√") >= 0 Then
                        g.DrawLine(pen1b, x + kk, yy - 11, x + kk + 15 * juu - 7, yy - 11)
                    End If
                    For j = 0 To a2.Length - 1
                        If a2.Substring(j, 1) >= "a" And a2.Substring(j, 1) <= "z" Then
                            g.DrawString(a2.Substring(j, 1), fntcc, Brushes.Black, xx + v + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                        ElseIf a2.Substring(j, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, xx + v + 5 + 15 * j, 23 + yy - 12 + 2)
                        ElseIf a2.Substring(j, 1) = "~" Then
                            g.DrawString("3", fntt, Brushes.Black, xx + v + 5 + 15 * j, 23 + yy - 12 + 2)
                        ElseIf a2.Substring(j, 1) = "ß" Then
                            ' `ß` and `á` draw a root in the denominator with a 10- or 25-pixel
                            ' overbar, and they set `fra` so that the following characters are
                            ' drawn 4 pixels lower.
                            g.DrawString("√", fnt, Brushes.Black, xx + v + 5 + 15 * j, 23 + yy - 8)
                            fra = True
                            g.DrawLine(pen1b, xx + v + 15 + 15 * (j + 1), 25 + yy - 9, xx + v + 15 + 15 * (j + 1) + 10, 25 + yy - 9)
                        ElseIf a2.Substring(j, 1) = "á" Then
                            g.DrawString("√", fnt, Brushes.Black, xx + v + 5 + 15 * j, 23 + yy - 8)
                            fra = True
                            g.DrawLine(pen1b, xx + v + 15 + 15 * (j + 1), 25 + yy - 9, xx + v + 15 + 15 * (j + 1) + 25, 25 + yy - 9)
                        Else
                            If fra = False Then
                                g.DrawString(a2.Substring(j, 1), fnt, Brushes.Black, xx + v + 5 + 15 * j, 23 + yy - 12)
                            Else
                                g.DrawString(a2.Substring(j, 1), fnt, Brushes.Black, xx + v + 5 + 15 * j, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' The bar width is 13 pixels per denominator character plus 5. For a
                    ' two-character denominator, `dom` = 31, the bar runs from `v + 5` to `v +
                    ' 44`, and `v` advances 43.
                    dom = a2.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + v + 5, 25 + yy - 12, xx + v + dom + 13, 25 + yy - 12)
                    v = v + dom + 7 + 5
                    w = w + a2.ToString.Length + 1
                Else
                    ' When the numerator is at least as long as the denominator, the denominator
                    ' is shifted right instead, by 7 pixels per character of difference plus `u`.
                    ' `u` is 2 when the numerator contains a root.
                    kk = (a1.ToString.Length - a2.ToString.Length) * 7
                    i = xx + v + 5
                    s = 0
                    t = 0
                    r = 0
                    u = 0
                    y = 0
                    For j = 0 To a1.Length - 1
                        If a1.Substring(j, 1) = "√" Then
                            g.DrawString("√", fnt, Brushes.Black, i, yy - 12)
                            t = i + 15 + 5
                            i = i + 15 + 2
                            s = 6
                            u = 2
                        ElseIf a1.Substring(j, 1) = "Æ" Then
                            g.DrawString("+", fnt, Brushes.Black, i, yy - 14)
                            g.DrawString("-", fnt, Brushes.Black, i, yy - 4)
                            i = i + 14
                        ElseIf a1.Substring(j, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, i + 4, yy - 12)
                            i = i + 10
                        ElseIf a1.Substring(j, 1) = "~" Then
                            g.DrawString("3", fntt, Brushes.Black, i + 4, yy - 12)
                            i = i + 10
                        ElseIf a1.Substring(j, 1) >= "a" And a1.Substring(j, 1) <= "z" Then
                            g.DrawString(a1.Substring(j, 1), fntcc, Brushes.Black, i, yy - 12 - 5)
                            i = i + 14
                        Else
                            g.DrawString(a1.Substring(j, 1), fnt, Brushes.Black, i, yy - 12)
                            i = i + 14
                        End If
                        If s = 6 Then
                            If a1.Substring(j, 1) = "+" Or a1.Substring(j, 1) = "-" Then
                                y = i + 5 - 14
                            End If
                        End If
                    Next
                    If s = 6 Then
                        r = i + 5
                        ' The overbar ends at `y`, just before the last sign after the root, if
                        ' such a sign was seen. Otherwise it ends at `r`, 5 pixels past the
                        ' numerator.
                        If r > y And y > 0 Then g.DrawLine(pen1b, t, yy - 11, y, yy - 11) Else g.DrawLine(pen1b, t, yy - 11, r, yy - 11)
                    End If
                    For j = 0 To a2.Length - 1
                        If a2.Substring(j, 1) >= "a" And a2.Substring(j, 1) <= "z" Then
                            g.DrawString(a2.Substring(j, 1), fntcc, Brushes.Black, xx + v + 5 + kk + u + 15 * j, 23 + yy - 12 - 5 + 2)
                        ElseIf a2.Substring(j, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, xx + v + 5 + kk + u + 15 * j, 23 + yy - 12 + 2)
                        ElseIf a2.Substring(j, 1) = "~" Then
                            g.DrawString("3", fntt, Brushes.Black, xx + v + 5 + kk + u + 15 * j, 23 + yy - 12 + 2)
                        ElseIf a2.Substring(j, 1) = "ß" Then
                            g.DrawString("√", fnt, Brushes.Black, xx + v + 5 + kk + u + 15 * j, 23 + yy - 8)
                            fra = True
                            g.DrawLine(pen1b, xx + v + 15 + kk + u + 15 * (j + 1), 25 + yy - 9, xx + v + 15 + kk + u + 15 * (j + 1) + 10, 25 + yy - 9)
                        ElseIf a2.Substring(j, 1) = "á" Then
                            g.DrawString("√", fnt, Brushes.Black, xx + v + 5 + kk + u + 15 * j, 23 + yy - 8)
                            fra = True
                            g.DrawLine(pen1b, xx + v + 15 + kk + u + 15 * (j + 1), 25 + yy - 9, xx + v + 15 + kk + u + 15 * (j + 1) + 25, 25 + yy - 9)
                        Else
                            If fra = False Then
                                g.DrawString(a2.Substring(j, 1), fnt, Brushes.Black, xx + v + 5 + kk + u + 15 * j, 23 + yy - 12)
                            Else
                                g.DrawString(a2.Substring(j, 1), fnt, Brushes.Black, xx + v + 5 + kk + u + 15 * j, 23 + yy - 8)
                            End If
                        End If
                    Next
                    ' Here the bar is sized from the numerator at 14 pixels per character, plus 6
                    ' more (`s`) when the numerator has a root.
                    dom = a1.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + v + 5, 25 + yy - 12, xx + v + dom + 7 + s, 25 + yy - 12)
                    v = v + dom + 7 + 5 + s - 5
                    w = w + a1.ToString.Length + 1
                End If
            Else
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + v, yy)
                ' A character whose Shift_JIS byte count equals its length is narrow: it advances
                ' 14 pixels and counts 1. A wide character advances 28 pixels and counts 2, except
                ' `°`, which advances only 12.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    v = v + 14
                    w = w + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        v = v + 12

                    Else
                        v = v + 28
                    End If
                    w = w + 2
                End If
            End If
            ' Before breaking the line, a following `。`, `，`, `,` or `｡` is drawn at the end of
            ' the current line so it does not start the next one. The extra space keeps the length
            ' while both the current character and the punctuation are removed.
            If w >= su * 2 Or v > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + v, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                k = v
                w = 0
                ' A new line starts 40 pixels lower, with both the pixel offset and the width
                ' count reset to zero.
                yy = yy + ss
                v = 0
            End If
            ' Drops the character just handled. In the segment branches this is the closing
            ' marker.
            st = st.Remove(0, 1)
        Next
        g8.Dispose()
        bmp8.Dispose()
    End Sub
End Class
