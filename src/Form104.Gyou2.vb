' Draws a marked-up math string one character at a time, keeping a running pixel offset and a
' width count that decide where each glyph lands and when to wrap to a new line. Marker characters
' switch the drawing mode: paired markers enclose roots, fractions, wide runs and arc-marked runs,
' and single markers stand for stretched brackets, small digits and a plus-over-minus sign. A
' paired token is cut out of the string and replaced by trailing spaces, which the later loop
' iterations consume. The fonts and pen are read but never assigned in this code, so they must
' already hold a Font and a Pen before Gyou2 runs.
Partial Public Class Form104
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' From how they are used: fnt draws ordinary characters, brackets and root signs, fntcc draws
    ''' lowercase letters, fntt draws the small digits, and fnti draws $-delimited runs.
    ''' </summary>
    Dim fnt, fnti, fntcc, fntt As Font
    ''' <summary>
    ''' Pen for fraction bars, root overlines and the arc over ¢-delimited runs.
    ''' </summary>
    Dim pen1b As Pen

    ''' <summary>
    ''' Draws st from origin (xx, yy). su sets the line length: a line wraps once l reaches su*2
    ''' width units or k passes 27*su pixels, so su = 10 wraps at 20 units or past 270 px.
    ''' </summary>
    Public Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim i, j, k, l, m, o As Integer
        Dim sta1, sta2, sta3 As String, wst1, wst2 As Integer
        ' This is a 50x100 scratch bitmap drawn into a 50x200 area, so brackets come out twice as
        ' tall to span stacked fractions. The negative x offsets pull the glyph to the left edge
        ' of the bitmap.
        ' An empty string, or Nothing, which VB compares as equal to "", draws nothing.
        If st = "" Then Exit Sub
        Dim barrayA As New System.Drawing.Bitmap(50, 100)
        Dim g_barrayA As System.Drawing.Graphics
        g_barrayA = Graphics.FromImage(barrayA)
        ' Vertical distance in pixels between wrapped lines.
        Dim ichigyou As Integer = 40
        ' Moves the baseline down 12 px. Fraction numerators are drawn at yy - 12, so they land at
        ' the caller's y.
        yy = 12 + yy
        ' k is the pixel offset from xx along the current line.
        k = 0
        ' l counts width units on the current line: one per narrow character and two per wide one.
        l = 0
        Dim getx, getsu As Integer
        Dim bunsu, bunshi As Integer
        Dim jushi As Integer
        ' Set by Þ and cleared by Ý. It is also set by the ß and á denominator roots, and it is
        ' read only when drawing plain denominator characters, which it drops 4 px lower. It is
        ' not reset between fractions.
        Dim ijo As Boolean = False
        ' The count is fixed at the starting length. Each pass handles the first character of st
        ' and removes it at the bottom, so st is consumed from the front.
        For i = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then      '大字開始
                ijo = True
            Else
                If Strings.Left(st, 1) = "Ý" Then  '大字終了
                    ijo = False
                Else
                    ' Lowercase letters use fntcc, raised 4 px above the baseline. m and w advance
                    ' 22 px, every other letter 15.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                        g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, CSng(xx + k), CSng(yy - 6 + 2))
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            k = k + 22
                        Else
                            k = k + 15
                        End If
                        l = l + 1
                    ElseIf Strings.Left(st, 1) = "$" Then   '英数字漢字個
                        st = st.Remove(0, 1) + "   "
                        bunsu = st.IndexOf("$")
                        sta2 = Strings.Left(st, bunsu)
                        sta3 = ""
                        For sp1 As Integer = 1 To sta2.Length + 2
                            sta3 += " "
                        Next
                        st = st.Remove(0, bunsu) + sta3
                        g.DrawString(sta2, fnti, Brushes.Black, CSng(xx + k + 3), CSng(yy))
                        ' For example, "ab" advances k by 64 px and l by 2.
                        k = k + sta2.Length * 32
                        l = l + sta2.Length
                    ElseIf Strings.Left(st, 1) = "Ò" Then
                        ' Ò and Ó draw a small 2 or 3 at yy - 12. ~ and ¡ draw a 3 or 4 at the
                        ' baseline. All four advance 12 px and one unit.
                        g.DrawString("2", fntt, Brushes.Black, CSng(xx + k + 3), CSng(yy - 12))
                        k = k + 12
                        l = l + 1
                    ElseIf Strings.Left(st, 1) = "Ó" Then
                        g.DrawString("3", fntt, Brushes.Black, CSng(xx + k + 3), CSng(yy - 12))
                        k = k + 12
                        l = l + 1
                    ElseIf Strings.Left(st, 1) = "~" Then
                        g.DrawString("3", fntt, Brushes.Black, CSng(xx + k + 3), CSng(yy))
                        k = k + 12
                        l = l + 1
                    ElseIf Strings.Left(st, 1) = "¡" Then
                        g.DrawString("4", fntt, Brushes.Black, CSng(xx + k + 3), CSng(yy))
                        k = k + 12
                        l = l + 1

                    ElseIf Strings.Left(st, 1) = "Í" Then      '開きかっこ
                        ' The scratch bitmap is cleared to white each time so that the previous
                        ' bracket glyph does not show through the new one.
                        g_barrayA.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        g_barrayA.DrawString("(", fnt, Brushes.Black, -7, 0)
                        g.DrawImage(barrayA, xx + k + 5, yy - 12, 50, 200)
                        ' Opening brackets advance 11 px. Closing brackets advance 14 - 5 + 3 = 12
                        ' px.
                        k = k + 11
                        l = l + 1
                    ElseIf Strings.Left(st, 1) = "Ì" Then    '閉じかっこ
                        g_barrayA.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        g_barrayA.DrawString(")", fnt, Brushes.Black, -4, 0)
                        g.DrawImage(barrayA, xx + k + 3, yy - 12, 50, 200)
                        k = k + 14 - 5 + 3
                        l = l + 1
                    ElseIf Strings.Left(st, 1) = "Ú" Then      '中開きかっこ
                        g_barrayA.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        g_barrayA.DrawString("{", fnt, Brushes.Black, -7, 0)
                        g.DrawImage(barrayA, xx + k + 5, yy - 12, 50, 200)
                        k = k + 11
                        l = l + 1
                    ElseIf Strings.Left(st, 1) = "Ù" Then    '中閉じかっこ
                        g_barrayA.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        g_barrayA.DrawString("}", fnt, Brushes.Black, -4, 0)
                        g.DrawImage(barrayA, xx + k + 3, yy - 12, 50, 200)
                        k = k + 14 - 5 + 3
                        l = l + 1
                    ElseIf Strings.Left(st, 1) = "&" Then   'ルートの文字
                        st = st.Remove(0, 1) + "   "
                        bunsu = st.IndexOf("&")
                        sta2 = Strings.Left(st, bunsu)
                        sta3 = ""
                        For sp1 As Integer = 1 To sta2.Length + 2
                            sta3 += " "
                        Next
                        st = st.Remove(0, bunsu) + sta3
                        g.DrawString("√", fnt, Brushes.Black, CSng(xx + k + 3), CSng(yy))
                        k = k + 22
                        ' Records where the radicand starts, so the overline runs from just after
                        ' the √ to the final k.
                        bunshi = k
                        For as1 As Integer = 1 To sta2.Length
                            If Strings.Left(sta2, 1) >= "a" And Strings.Left(sta2, i) < "{" Then
                                g.DrawString(Strings.Left(sta2, 1), fntcc, Brushes.Black, CSng(xx + k), CSng(yy - 6 + 2))
                                If Strings.Left(sta2, 1) = "m" Or Strings.Left(sta2, 1) = "w" Then
                                    k = k + 22
                                Else
                                    k = k + 15
                                End If
                                l = l + 1
                            ElseIf Strings.Left(sta2, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, CSng(xx + k + 3), CSng(yy))
                                k = k + 12
                                l = l + 1
                            Else
                                ' Characters from "(" up to "9" advance 14 px. Any other character
                                ' advances 28 px and counts as one unit.
                                g.DrawString(Strings.Left(sta2, 1), fnt, Brushes.Black, CSng(xx + k), CSng(yy))
                                If Strings.Left(sta2, 1) >= "(" And Strings.Left(sta2, i) < ":" Then
                                    k = k + 14
                                    l = l + 1
                                Else
                                    k = k + 28
                                    l = l + 1
                                End If
                            End If
                            sta2 = sta2.Remove(0, 1)
                        Next
                        ' Overline at yy + 1 spanning the whole radicand, for example 15 + 15 = 30
                        ' px for two lowercase letters.
                        g.DrawLine(pen1b, xx + bunshi, yy + 1, xx + k, yy + 1)
                    ElseIf Strings.Left(st, 1) = "@" Then   '約分の文字２
                        st = st.Remove(0, 1) + "   "
                        bunsu = st.IndexOf("@")
                        sta2 = Strings.Left(st, bunsu)
                        sta3 = ""
                        For sp1 As Integer = 1 To sta2.Length + 2
                            sta3 += " "
                        Next
                        st = st.Remove(0, bunsu) + sta3
                        g.DrawString(sta2, fnt, Brushes.Black, CSng(xx + k + 3), CSng(yy))
                        k = k + sta2.Length * 16
                        l = l + sta2.Length
                    ElseIf Strings.Left(st, 1) = "¢" Then   '約分の文字２
                        st = st.Remove(0, 1) + "   "
                        bunsu = st.IndexOf("¢")
                        sta2 = Strings.Left(st, bunsu)
                        sta3 = ""
                        For sp1 As Integer = 1 To sta2.Length + 2
                            sta3 += " "
                        Next
                        st = st.Remove(0, bunsu) + sta3
                        g.DrawString(sta2, fnt, Brushes.Black, CSng(xx + k + 3), CSng(yy))
                        ' A two-character run gets a 24 px-wide arc. Any other length gets 36 px.
                        If sta2.Length = 2 Then
                            g.DrawArc(pen1b, xx + k + 8, yy - 2, 24, 10, 185, 170)
                        Else
                            g.DrawArc(pen1b, xx + k + 8, yy - 2, 36, 10, 185, 170)
                        End If
                        k = k + sta2.Length * 16
                        l = l + sta2.Length


                    ElseIf Strings.Left(st, 1) = "Æ" Then   '正負の複合記号
                        ' Plus over minus, 10 px apart, advancing 17 px.
                        g.DrawString("+", fnt, Brushes.Black, CSng(xx + k + 3), CSng(yy - 2))
                        g.DrawString("-", fnt, Brushes.Black, CSng(xx + k + 3), CSng(yy + 8))
                        k = k + 17
                        l = l + 1
                    ElseIf Strings.Left(st, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, CSng(xx + k + 3), CSng(yy))
                        k = k + 12
                        l = l + 1
                    ElseIf Strings.Left(st, 1) = "Ò" Then
                        g.DrawString("2", fntt, Brushes.Black, CSng(xx + k + 3), CSng(yy - 12))
                        k = k + 12
                        l = l + 1
                    ElseIf Strings.Left(st, 1) = "Ó" Then
                        g.DrawString("3", fntt, Brushes.Black, CSng(xx + k + 3), CSng(yy - 12))
                        k = k + 12
                        l = l + 1
                    ElseIf Strings.Left(st, 1) = "#" Then
                        st = st.Remove(0, 1) + "  "
                        bunsu = st.IndexOf("/")
                        sta1 = Strings.Left(st, bunsu)
                        st = st.Remove(0, bunsu + 1) + "                   　  "
                        bunsu = st.IndexOf("#")
                        sta2 = Strings.Left(st, bunsu)
                        st = st.Remove(0, bunsu) + "                    　 "
                        k = k + 2
                        ' A numerator of exactly "0" draws a lone 0 and ignores the denominator.
                        If sta1 = "0" Then
                            g.DrawString("0", fnt, Brushes.Black, CSng(xx + k), CSng(yy))
                            k = k + 15
                            l = l + 1
                        ElseIf sta2 = "1" Then
                            g.DrawString(sta1, fnt, Brushes.Black, CSng(xx + k), CSng(yy))
                            k = k + sta1.Length * 15
                            l = l + sta1.ToString.Length
                        Else
                            ' The shorter part is centred by shifting it m = 7 px per character of
                            ' length difference. For example, 1/12 gives m = 7.
                            If sta1.ToString.Length < sta2.ToString.Length Then
                                m = (sta2.ToString.Length - sta1.ToString.Length) * 7
                                Dim naname As Integer = xx + k + 5
                                j = 0
                                getx = 0
                                Dim width As Integer = 0
                                Dim cnt As Integer = 0
                                Dim cnt2 As Integer = 0
                                ' Numerator pass at yy - 12. naname is the running x; letters
                                ' advance 14 px, ^ advances 10, and √ advances 17.
                                For a As Integer = 0 To sta1.Length - 1
                                    If sta1.Substring(a, 1) = "√" Then
                                        g.DrawString("√", fnt, Brushes.Black, CSng(naname + m), CSng(yy - 12))
                                        getx = naname + 15 + 5
                                        naname = naname + 15 + 2
                                        j = 6
                                        cnt2 = 2
                                        getsu = naname
                                        ' jushi is the number of characters from the √ to the end
                                        ' of the numerator. It sets the default overline length.
                                        jushi = sta1.Length - sta1.IndexOf("√")
                                    ElseIf sta1.Substring(a, 1) = "Æ" Then
                                        g.DrawString("+", fnt, Brushes.Black, CSng(naname + m), CSng(yy - 14))
                                        g.DrawString("-", fnt, Brushes.Black, CSng(naname + m), CSng(yy - 4))
                                        naname = naname + 14
                                    ElseIf sta1.Substring(a, 1) = "^" Then
                                        g.DrawString("2", fntt, Brushes.Black, CSng(naname + m + 4), CSng(yy - 12))
                                        naname = naname + 10
                                    ElseIf sta1.Substring(a, 1) >= "a" And sta1.Substring(a, 1) <= "z" Then
                                        g.DrawString(sta1.Substring(a, 1), fntcc, Brushes.Black, CSng(naname + m), CSng(yy - 12 - 5 + 2))
                                        naname = naname + 14
                                    Else
                                        g.DrawString(sta1.Substring(a, 1), fnt, Brushes.Black, CSng(naname + m), CSng(yy - 12))
                                        naname = naname + 14
                                    End If
                                    ' After a root has been seen (j = 6), a + or - records in cnt
                                    ' where the overline should stop, so the sign is not covered.
                                    If j = 6 Then
                                        If sta1.Substring(a, 1) = "+" Or sta1.Substring(a, 1) = "-" Then
                                            cnt = naname + 5 - 14
                                        End If
                                    End If
                                Next a
                                If sta1.IndexOf("√") >= 0 Then
                                    ' The overline runs from just after the √ to cnt when a sign
                                    ' was found. Otherwise it runs 15 px per character in jushi,
                                    ' minus 7: for √3, jushi = 2, giving 23 px. Both ends are
                                    ' shifted by m.
                                    g.DrawLine(pen1b, getsu + m, yy - 11, If(cnt > 0, cnt + m, getsu + m + 15 * jushi - 7), yy - 11)
                                End If
                                ' Denominator pass 23 px below the numerator, at 15 px per
                                ' character from xx + k + 5.
                                For b As Integer = 0 To sta2.Length - 1
                                    If sta2.Substring(b, 1) >= "a" And sta2.Substring(b, 1) <= "z" Then
                                        g.DrawString(sta2.Substring(b, 1), fntcc, Brushes.Black, CSng(xx + k + 5 + 15 * b), CSng(23 + yy - 12 - 5 + 2))
                                    ElseIf sta2.Substring(b, 1) = "^" Then
                                        g.DrawString("2", fntt, Brushes.Black, CSng(xx + k + 5 + 15 * b), CSng(23 + yy - 12 + 2))
                                    ElseIf sta2.Substring(b, 1) = "ß" Then
                                        g.DrawString("√", fnt, Brushes.Black, CSng(xx + k + 5 + 15 * b), CSng(23 + yy - 8))
                                        ijo = True
                                        g.DrawLine(pen1b, xx + k + 15 + 15 * (b + 1), 25 + yy - 9, xx + k + 15 + 15 * (b + 1) + 10, 25 + yy - 9)
                                    ElseIf sta2.Substring(b, 1) = "á" Then
                                        g.DrawString("√", fnt, Brushes.Black, CSng(xx + k + 5 + 15 * b), CSng(23 + yy - 8))
                                        ijo = True
                                        g.DrawLine(pen1b, xx + k + 15 + 15 * (b + 1), 25 + yy - 9, xx + k + 15 + 15 * (b + 1) + 25, 25 + yy - 9)
                                    Else
                                        If ijo = False Then
                                            g.DrawString(sta2.Substring(b, 1), fnt, Brushes.Black, CSng(xx + k + 5 + 15 * b), CSng(23 + yy - 12))
                                        Else
                                            g.DrawString(sta2.Substring(b, 1), fnt, Brushes.Black, CSng(xx + k + 5 + 15 * b), CSng(23 + yy - 8))
                                        End If
                                    End If
                                Next b
                                ' Bar length scales with the longer denominator. For "12", wst2 =
                                ' 31, the bar spans xx + k + 5 to xx + k + 44, and k advances 43.
                                wst2 = (sta2.ToString.Length * 13 + 5)
                                g.DrawLine(pen1b, xx + k + 5, 25 + yy - 12, xx + k + wst2 + 13, 25 + yy - 12)
                                k = k + wst2 + 7 + 5
                                ' The fraction adds one width unit beyond its denominator length.
                                l = l + sta2.ToString.Length + 1
                            Else
                                ' The numerator is at least as long as the denominator, so it is
                                ' drawn unshifted and the denominator moves right by m.
                                m = (sta1.ToString.Length - sta2.ToString.Length) * 7
                                Dim naname As Integer = xx + k + 5
                                j = 0
                                getx = 0
                                Dim width As Integer = 0
                                Dim cnt As Integer = 0
                                Dim cnt2 As Integer = 0
                                ' Same numerator pass as above without the m shift. Here the
                                ' lowercase letters sit 2 px higher than in the other branch.
                                For a As Integer = 0 To sta1.Length - 1
                                    If sta1.Substring(a, 1) = "√" Then
                                        g.DrawString("√", fnt, Brushes.Black, CSng(naname), CSng(yy - 12))
                                        getx = naname + 15 + 5
                                        naname = naname + 15 + 2
                                        j = 6
                                        cnt2 = 2
                                    ElseIf sta1.Substring(a, 1) = "Æ" Then
                                        g.DrawString("+", fnt, Brushes.Black, CSng(naname), CSng(yy - 14))
                                        g.DrawString("-", fnt, Brushes.Black, CSng(naname), CSng(yy - 4))
                                        naname = naname + 14
                                    ElseIf sta1.Substring(a, 1) = "^" Then
                                        g.DrawString("2", fntt, Brushes.Black, CSng(naname + 4), CSng(yy - 12))
                                        naname = naname + 10
                                    ElseIf sta1.Substring(a, 1) >= "a" And sta1.Substring(a, 1) <= "z" Then
                                        g.DrawString(sta1.Substring(a, 1), fntcc, Brushes.Black, CSng(naname), CSng(yy - 12 - 5))
                                        naname = naname + 14
                                    Else
                                        g.DrawString(sta1.Substring(a, 1), fnt, Brushes.Black, CSng(naname), CSng(yy - 12))
                                        naname = naname + 14
                                    End If
                                    If j = 6 Then
                                        If sta1.Substring(a, 1) = "+" Or sta1.Substring(a, 1) = "-" Then
                                            cnt = naname + 5 - 14
                                        End If
                                    End If
                                Next a
                                ' With a root, the overline runs from getx to cnt when a sign was
                                ' recorded before the end. Otherwise it runs to 5 px past the last
                                ' character.
                                If j = 6 Then
                                    width = naname + 5
                                    If width > cnt And cnt > 0 Then
                                        g.DrawLine(pen1b, getx, yy - 11, cnt, yy - 11)
                                    Else
                                        g.DrawLine(pen1b, getx, yy - 11, width, yy - 11)
                                    End If
                                End If
                                ' cnt2 is 2 when the numerator contains a root, which nudges the
                                ' denominator 2 px further right.
                                For b As Integer = 0 To sta2.Length - 1
                                    If sta2.Substring(b, 1) >= "a" And sta2.Substring(b, 1) <= "z" Then
                                        g.DrawString(sta2.Substring(b, 1), fntcc, Brushes.Black, CSng(xx + k + 5 + m + cnt2 + 15 * b), CSng(23 + yy - 12 - 5 + 2))
                                    ElseIf sta2.Substring(b, 1) = "^" Then
                                        g.DrawString("2", fntt, Brushes.Black, CSng(xx + k + 5 + m + cnt2 + 15 * b), CSng(23 + yy - 12 + 2))
                                    ElseIf sta2.Substring(b, 1) = "ß" Then
                                        g.DrawString("√", fnt, Brushes.Black, CSng(xx + k + 5 + m + cnt2 + 15 * b), CSng(23 + yy - 8))
                                        ijo = True
                                        g.DrawLine(pen1b, xx + k + 15 + m + cnt2 + 15 * (b + 1), 25 + yy - 9, xx + k + 15 + m + cnt2 + 15 * (b + 1) + 10, 25 + yy - 9)
                                    ElseIf sta2.Substring(b, 1) = "á" Then
                                        g.DrawString("√", fnt, Brushes.Black, CSng(xx + k + 5 + m + cnt2 + 15 * b), CSng(23 + yy - 8))
                                        ijo = True
                                        g.DrawLine(pen1b, xx + k + 15 + m + cnt2 + 15 * (b + 1), 25 + yy - 9, xx + k + 15 + m + cnt2 + 15 * (b + 1) + 25, 25 + yy - 9)
                                    Else
                                        If ijo = False Then
                                            g.DrawString(sta2.Substring(b, 1), fnt, Brushes.Black, CSng(xx + k + 5 + m + cnt2 + 15 * b), CSng(23 + yy - 12))
                                        Else
                                            g.DrawString(sta2.Substring(b, 1), fnt, Brushes.Black, CSng(xx + k + 5 + m + cnt2 + 15 * b), CSng(23 + yy - 8))
                                        End If
                                    End If
                                Next b
                                ' Bar length scales with the numerator: 14 px per character plus
                                ' 5, plus 7, plus j (6 when a root is present). For "123", wst1 =
                                ' 47, the bar ends at xx + k + 54, and k advances 54.
                                wst1 = (sta1.ToString.Length * 14 + 5)
                                g.DrawLine(pen1b, xx + k + 5, 25 + yy - 12, xx + k + wst1 + 7 + j, 25 + yy - 12)
                                k = k + wst1 + 7 + 5 + j - 5
                                l = l + sta1.ToString.Length + 1
                            End If
                        End If
                    Else
                        ' Default case: any other character is drawn in fnt at the baseline.
                        g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, CSng(xx + k), CSng(yy))
                        ' When LenB of the character equals its length, the character is narrow
                        ' and takes 14 px and one unit. Otherwise it takes 28 px, or 12 for °, and
                        ' two units.
                        If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                            k = k + 14
                            l = l + 1
                        Else
                            If Strings.Left(st, 1) = "°" Then
                                k = k + 12
                            Else
                                k = k + 28
                            End If
                            l = l + 2
                        End If
                    End If
                End If
            End If

            ' The wrap test runs after every character, including after whole fraction or root
            ' tokens, so a token is never split across lines.
            If l >= su * 2 Or k > 27 * su Then
                ' If the next character is 。 ， , or ｡, it is drawn at the end of this line instead
                ' of starting the next one.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, CSng(xx + k), CSng(yy))
                    st += " "
                    ' Drops the current character while the padding space keeps the length. The
                    ' removal at the bottom of the loop then drops the punctuation that was just
                    ' drawn.
                    st = st.Remove(0, 1)
                End If
                o = k
                ' The new line starts 40 px lower with k and l reset to 0.
                l = 0
                yy = yy + ichigyou
                k = 0
            End If
            ' Consumes the character handled in this pass. For tokens, this is the closing marker
            ' left at the front.
            st = st.Remove(0, 1)
        Next
        ' The scratch bitmap and its Graphics are created on each call and released here. The
        ' early exit on an empty string happens before they are made.
        g_barrayA.Dispose()
        barrayA.Dispose()

    End Sub

End Class
