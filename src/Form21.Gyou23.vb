' Renders a string with inline markup onto the class's shared g3 surface, starting at (xx, yy) and
' wrapping onto new lines, and also computes least common multiples. Gyou23 walks the string one
' character at a time and picks a font, position and advance for each character or for each
' delimited block. It draws with the class members g3, fnt, fntt, fntcc, fnti and pen1b. Two
' counters drive wrapping: x, the pixel offset in the current line, and x3, a width count in which
' double-width characters count two. Smallbai does not depend on the drawing code and finds its
' common divisor by trial division.
Partial Public Class Form21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws st with its left edge at xx, where su is the line width in full-width characters. Þ
    ''' and Ý switch flgg on and off. $…$, &amp;…&amp;, @…@, ¢…¢ and #num/den# are blocks consumed
    ''' in one iteration, and the other markers draw single glyphs.
    ''' </summary>
    Sub Gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim x1, x2, x3, x As Integer
        Dim i, j, k, l, m, n, um As Integer
        Dim cnt, pm As Integer
        Dim bunsi, bunbo As String
        Dim kari, karia As String
        ' Scratch bitmap for the tall brackets. It is refilled white before each use and disposed
        ' after the loop.
        Dim bmp7 As New Bitmap(50, 100)
        Dim g7 As Graphics = Graphics.FromImage(bmp7)
        ' When True, plain denominator characters of later fractions are drawn 4 pixels lower. Þ
        ' or a root in a denominator sets it, only Ý clears it, and it carries over from one
        ' fraction to the next.
        Dim flgg As Boolean

        ' x2 is the line height of 40 pixels. yy moves down 12 so that fraction numerators, drawn
        ' at yy - 12, sit on the caller's y and denominators fall below it.
        x2 = 40 : yy = 12 + yy : x3 = 0 : x = 0

        ' st.Length is read once, so the loop runs once per original character. Each iteration
        ' removes one character at its end, and blocks that consume more pad st with spaces so it
        ' keeps enough characters for the remaining iterations; the padding draws as blank
        ' advances.
        For cnt = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                flgg = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                flgg = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, cnt) < "{" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If

                x3 = x3 + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' The text between two $ signs is drawn in one call in the fnti font. It advances 32
                ' pixels per character.
                st = st.Remove(0, 1) & "   "
                i = st.IndexOf("$")
                kari = Strings.Left(st, i)
                karia = ""
                For um = 1 To kari.Length + 2
                    karia = karia & " "
                Next
                ' Cutting the block leaves the closing $ at the front for the removal at the end
                ' of the iteration, and kari.Length + 2 spaces replace the consumed text. For
                ' "$ab$x", st becomes "$x" followed by seven spaces.
                st = st.Remove(0, i) & karia
                g3.DrawString(kari, fnti, Brushes.Black, xx + x + 3, yy)
                x = x + kari.Length * 32
                x3 = x3 + kari.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw 2 and 3 in fntt raised 12 pixels, while ~ and ¡ draw 3 and 4 at the
                ' baseline.
                g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                x3 = x3 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                x3 = x3 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                x3 = x3 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                x3 = x3 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Brackets are drawn into bmp7 and stretched from 50x100 to 50x200, which gives
                ' double-height glyphs; the white background of bmp7 is copied onto g3 along with
                ' them.
                g7.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g7.DrawString("(", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bmp7, xx + x + 5, yy - 12, 50, 200)
                x = x + 11 : x3 = x3 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g7.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g7.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bmp7, xx + x + 3, yy - 12, 50, 200)
                ' Closing brackets advance 14 - 5 + 3 = 12 pixels, one more than opening ones.
                x = x + 14 - 5 + 3 : x3 = x3 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g7.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g7.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(bmp7, xx + x + 5, yy - 12, 50, 200)
                x = x + 11 : x3 = x3 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g7.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g7.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(bmp7, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3 : x3 = x3 + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                i = st.IndexOf("&")
                kari = Strings.Left(st, i)
                karia = ""
                For um = 1 To kari.Length + 2
                    karia = karia & " "
                Next
                st = st.Remove(0, i) & karia
                ' An & block draws √ followed by its contents, each character drawn separately,
                ' with a line over them from just after the √ (saved in k) to the final x.
                g3.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                x = x + 22 : k = x
                For j = 1 To kari.Length
                    If Strings.Left(kari, 1) >= "a" And Strings.Left(kari, cnt) < "{" Then
                        g3.DrawString(Strings.Left(kari, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 2)
                        If Strings.Left(kari, 1) = "m" Or Strings.Left(kari, 1) = "w" Then
                            x = x + 22
                        Else
                            x = x + 15
                        End If
                        x3 = x3 + 1
                    ElseIf Strings.Left(kari, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                        x = x + 12 : x3 = x3 + 1
                    Else
                        g3.DrawString(Strings.Left(kari, 1), fnt, Brushes.Black, xx + x, yy)
                        ' Characters in the "(" to "9" range advance 14 pixels, and anything else
                        ' is treated as wide and advances 28.
                        If Strings.Left(kari, 1) >= "(" And Strings.Left(kari, cnt) < ":" Then
                            x = x + 14
                            x3 = x3 + 1
                        Else
                            x = x + 28
                            x3 = x3 + 1
                        End If
                    End If
                    kari = kari.Remove(0, 1)
                Next
                ' The overline sits at yy + 1 and spans from k, after the √, to the end of the
                ' contents.
                g3.DrawLine(pen1b, xx + k, yy + 1, xx + x, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                i = st.IndexOf("@")
                kari = Strings.Left(st, i)
                karia = ""
                For um = 1 To kari.Length + 2
                    karia = karia & " "
                Next
                st = st.Remove(0, i) & karia
                ' An @ block draws its text in one call in fnt, advancing 16 pixels and one width
                ' unit per character.
                g3.DrawString(kari, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + kari.Length * 16
                x3 = x3 + kari.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                i = st.IndexOf("¢")
                kari = Strings.Left(st, i)
                karia = ""
                For um = 1 To kari.Length + 2
                    karia = karia & " "
                Next
                st = st.Remove(0, i) & karia
                g3.DrawString(kari, fnt, Brushes.Black, xx + x + 3, yy)
                ' A ¢ block draws its text in fnt with an arc above it, 24 pixels wide for two
                ' characters and 36 otherwise. The arc sweeps 170 degrees from 185, so it bows
                ' upward over the text.
                If kari.Length = 2 Then
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)
                End If
                x = x + kari.Length * 16
                x3 = x3 + kari.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ draws + above - to form a ±, advancing 17.
                g3.DrawString("+", fnt, Brushes.Black, xx + x + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                x3 = x3 + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                x3 = x3 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                x3 = x3 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                x3 = x3 + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' A # block has the form #numerator/denominator#: bunsi is the text before /, and
                ' bunbo is the text up to the closing #. The long space padding keeps st long
                ' enough for the remaining iterations.
                st = st.Remove(0, 1) & "  "
                i = st.IndexOf("/")
                bunsi = Strings.Left(st, i)
                st = st.Remove(0, i + 1) & "                                       　  "
                i = st.IndexOf("#")
                bunbo = Strings.Left(st, i)
                st = st.Remove(0, i) & "                                    　 "
                x = x + 2
                ' A numerator of "0" draws just 0, and a denominator of "1" draws the numerator
                ' inline, so neither case gets a fraction bar.
                If bunsi = "0" Then 'Hennsann
                    g3.DrawString("0", fnt, Brushes.Black, xx + x, yy)
                    x = x + 15
                    x3 = x3 + 1
                ElseIf bunbo = "1" Then
                    g3.DrawString(bunsi, fnt, Brushes.Black, xx + x, yy)
                    x = x + bunsi.Length * 15
                    x3 = x3 + bunsi.ToString.Length
                ElseIf bunsi.ToString.Length < bunbo.ToString.Length Then
                    k = (bunbo.ToString.Length - bunsi.ToString.Length) * 7
                    j = xx + x + 5
                    pm = 0 : l = 0 : m = 0 : um = 0 : n = 0
                    For i = 0 To bunsi.Length - 1
                        If bunsi.Substring(i, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, j + k, yy - 12)
                            ' After a √ in the numerator, m marks where its overbar starts, um = 6
                            ' widens the fraction bar and the advance, and n = 2 shifts the
                            ' denominator in the longer-numerator layout.
                            m = j + k + 15 + 5
                            j = j + 15 + 2
                            um = 6 : n = 2

                        ElseIf bunsi.Substring(i, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, j + k, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, j + k, yy - 4)
                            j = j + 14
                        ElseIf bunsi.Substring(i, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, j + k + 4, yy - 12 + 2)
                            j = j + 10
                        ElseIf bunsi.Substring(i, 1) >= "a" And bunsi.Substring(i, 1) <= "z" Then
                            g3.DrawString(bunsi.Substring(i, 1), fntcc, Brushes.Black, j + k, yy - 12 - 5 + 2)  'ONEsisu
                            j = j + 14
                        Else
                            g3.DrawString(bunsi.Substring(i, 1), fnt, Brushes.Black, j + k, yy - 12)
                            j = j + 14
                        End If
                        ' While a root is open, each + or - sets pm to five pixels past where that
                        ' sign starts, so the overbar stops at the last sign instead of covering
                        ' the rest.
                        If um = 6 Then
                            If bunsi.Substring(i, 1) = "+" Or bunsi.Substring(i, 1) = "-" Then
                                pm = j + 5 - 14
                            End If
                        End If
                    Next
                    ' With no + or - after the root, pm stays 0 and the overbar runs to l, five
                    ' pixels past the last numerator character.
                    If um = 6 Then
                        l = j + k + 5
                        If l > pm + k And pm > 0 Then
                            g3.DrawLine(pen1b, m, yy - 12 + 1, pm + k, yy - 12 + 1)
                        Else
                            g3.DrawLine(pen1b, m, yy - 12 + 1, l, yy - 12 + 1)
                        End If
                    End If
                    ' Denominator characters sit 23 pixels below the numerator on a fixed 15-pixel
                    ' pitch. Lowercase letters use fntcc, and ^ draws a 2.
                    For i = 0 To bunbo.Length - 1
                        If bunbo.Substring(i, 1) >= "a" And bunbo.Substring(i, 1) <= "z" Then
                            g3.DrawString(bunbo.Substring(i, 1), fntcc, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12 - 5 + 2)  'ONEBAI
                        ElseIf bunbo.Substring(i, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12 + 2)
                        ElseIf bunbo.Substring(i, 1) = "ß" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12 + 4)
                            flgg = True
                            g3.DrawLine(pen1b, xx + x + 15 + 15 * (i + 1), 25 + yy - 9, xx + x + 15 + 15 * (i + 1) + 10, 25 + yy - 9)
                        ElseIf bunbo.Substring(i, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12 + 4)
                            flgg = True
                            g3.DrawLine(pen1b, xx + x + 15 + 15 * (i + 1), 25 + yy - 9, xx + x + 15 + 15 * (i + 1) + 25, 25 + yy - 9)
                        Else
                            If flgg = False Then
                                g3.DrawString(bunbo.Substring(i, 1), fnt, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12)
                            Else
                                g3.DrawString(bunbo.Substring(i, 1), fnt, Brushes.Black, xx + x + 5 + 15 * i, 23 + yy - 12 + 4)
                            End If
                        End If
                    Next
                    ' Bar and advance follow the denominator. For 1/12, l = 2 * 13 + 5 = 31, the
                    ' bar spans xx + x + 5 to xx + x + 44, and x grows by 43; each grows 6 more if
                    ' the numerator holds a root. x3 grows by the denominator length plus 1.
                    l = bunbo.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + l + 5 + 8 + um, 25 + yy - 12)
                    x = x + l + 7 + 5 + um
                    x3 = x3 + bunbo.ToString.Length + 1
                Else
                    ' When the numerator is at least as long, it starts at the left edge and the
                    ' denominator is shifted right by k + n. For 123/4, k = 14.
                    k = (bunsi.ToString.Length - bunbo.ToString.Length) * 7
                    j = xx + x + 5
                    pm = 0 : l = 0 : m = 0 : um = 0 : n = 0
                    For i = 0 To bunsi.Length - 1
                        If bunsi.Substring(i, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, j, yy - 12)
                            m = j + 15 + 5
                            j = j + 15 + 2
                            um = 6 : n = 2

                        ElseIf bunsi.Substring(i, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, j, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, j, yy - 4)
                            j = j + 14
                        ElseIf bunsi.Substring(i, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, j + 4, yy - 12)
                            j = j + 10
                        ElseIf bunsi.Substring(i, 1) >= "a" And bunsi.Substring(i, 1) <= "z" Then
                            g3.DrawString(bunsi.Substring(i, 1), fntcc, Brushes.Black, j, yy - 12 - 5 + 2)  'ONEbai
                            j = j + 14
                        Else
                            g3.DrawString(bunsi.Substring(i, 1), fnt, Brushes.Black, j, yy - 12)
                            j = j + 14
                        End If
                        If um = 6 Then
                            If bunsi.Substring(i, 1) = "+" Or bunsi.Substring(i, 1) = "-" Then
                                pm = j + 5 - 14
                            End If

                        End If
                    Next
                    If um = 6 Then
                        l = j + 5
                        If l > pm And pm > 0 Then
                            g3.DrawLine(pen1b, m, yy - 12 + 1, pm, yy - 12 + 1)
                        Else
                            g3.DrawLine(pen1b, m, yy - 12 + 1, l, yy - 12 + 1)
                        End If
                    End If
                    For i = 0 To bunbo.Length - 1
                        If bunbo.Substring(i, 1) >= "a" And bunbo.Substring(i, 1) <= "z" Then
                            g3.DrawString(bunbo.Substring(i, 1), fntcc, Brushes.Black, xx + x + 5 + k + n + 15 * i, 23 + yy - 12 - 5 + 2)  'ONEBAI
                        ElseIf bunbo.Substring(i, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, xx + x + 5 + k + n + 15 * i, 23 + yy - 12 + 2)
                        ElseIf bunbo.Substring(i, 1) = "ß" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + x + 5 + k + n + 15 * i, 23 + yy - 12 + 4)
                            flgg = True
                            g3.DrawLine(pen1b, xx + x + 15 + k + n + 15 * (i + 1), 25 + yy - 9, xx + x + 15 + 15 * (i + 1) + k + n + 10, 25 + yy - 9)
                        ElseIf bunbo.Substring(i, 1) = "á" Then
                            g3.DrawString("√", fnt, Brushes.Black, xx + x + 5 + k + n + 15 * i, 23 + yy - 12 + 4)
                            flgg = True
                            g3.DrawLine(pen1b, xx + x + 15 + k + n + 15 * (i + 1), 25 + yy - 9, xx + x + 15 + 15 * (i + 1) + k + n + 25, 25 + yy - 9)
                        Else
                            If flgg = False Then
                                g3.DrawString(bunbo.Substring(i, 1), fnt, Brushes.Black, xx + x + 5 + k + n + 15 * i, 23 + yy - 12)
                            Else
                                g3.DrawString(bunbo.Substring(i, 1), fnt, Brushes.Black, xx + x + 5 + k + n + 15 * i, 23 + yy - 12 + 4)
                            End If
                        End If
                    Next
                    ' Here bar and advance follow the numerator. For 123/4, l = 3 * 14 + 5 = 47,
                    ' the bar ends at xx + x + 54, x grows by 54, and um is added to both.
                    l = bunsi.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + l + 7 + um, 25 + yy - 12)
                    x = x + l + 7 + 5 + um - 5
                    x3 = x3 + bunsi.ToString.Length + 1

                End If
            Else
                ' Any other character is drawn in fnt at the baseline.
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x, yy)
                ' A character is single-width when LenB gives the same count as Length, and takes
                ' 14 pixels and one unit. Otherwise it is double-width and takes 28 pixels (12 for
                ' °) and two units, so su*2 units hold su of them.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 14 : x3 = x3 + 1

                Else
                    If Strings.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If
                    x3 = x3 + 2
                End If
            End If
            ' Wrap test after each character. If the next character is a closing punctuation mark,
            ' it is drawn at the end of this line and dropped from st, so the new line does not
            ' start with it.
            If x3 >= (su * 2) Or x > (27 * su) Then
                ' st & " " followed by Remove(0,1) drops the current character. The removal at the
                ' end of the iteration then drops the punctuation, and the added space keeps the
                ' length.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then 'golo
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                x1 = x
                x3 = 0
                ' The new line starts 40 pixels lower, with x and x3 reset.
                yy = yy + x2
                x = 0
            End If
            ' Drops the character just handled; for a block this is its closing marker.
            st = st.Remove(0, 1)
        Next
        g7.Dispose()
        bmp7.Dispose()
    End Sub

    ''' <summary>
    ''' Least common multiple. j is the largest common divisor found, and the result is (aa / j)
    ''' * (bb / j) * j. For 4 and 6: j = 2, giving 2 * 3 * 2 = 12. If both inputs are zero, j ends
    ''' at 200 and the result is 0.
    ''' </summary>
    Function Smallbai(aa As Integer, bb As Integer) As Integer
        Dim i, j As Integer
        ' Runs to at least 200 and to the smaller magnitude, so every candidate divisor is tried.
        ' Since i = 1 divides everything, j is at least 1.
        For i = 1 To Math.Max(200, Math.Min(Math.Abs(aa), Math.Abs(bb)))
            If aa Mod i = 0 And bb Mod i = 0 Then
                j = i
            End If
        Next
        ' The divisions are exact because j divides both inputs. For -4 and 6, j = 2 and the
        ' result is -2 * 3 * 2 = -12, and with one input 0 the result is 0.
        aa = aa / j : bb = bb / j
        Smallbai = aa * bb * j
    End Function

End Class
