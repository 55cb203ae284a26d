' Draws a coded formula string onto g3 one character at a time, moving a horizontal pen position
' and starting a new 40-pixel row when the current row gets too long. Single marker characters
' pick special glyphs: raised or baseline digits, stretched brackets, or a stacked plus-minus.
' Paired markers ($, &, @, ¢, #) enclose a run that is drawn as one unit: plain text, a square
' root with an overline, text under an arc, or a stacked fraction. Each run is cut from the front
' of st and made up for with trailing spaces, because the main loop's count is fixed when it
' starts. Smallbai derives a least common multiple from a brute-force greatest common divisor
' search.
Partial Public Class Form51
    Inherits System.Windows.Forms.Form

    'ｘｘ計算式（３行24字）
    Public Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' bX is the pen offset from xx within the current row. bY1 counts the row's width in
        ' half-width units, one per ASCII-like character and two per full-width one. Both go back
        ' to 0 on every wrap.
        Dim bX As Integer, bY1 As Integer, bY As Integer, bx2 As Integer
        Dim ｘ As Integer, ｃ As Integer, cx As Integer, cy As Integer, ty As Integer, HS1 As Integer
        Dim sThaa1 As String, sThaa2 As String, sWork As String, HS As Integer
        Dim ls As Integer, ｘｘｘ As Integer, i As Integer
        Dim betu As Boolean
        Dim g2 As System.Drawing.Graphics
        ' Scratch canvas for brackets: a glyph drawn here at normal size is stretched to double
        ' height when it is copied onto g3. The canvas is created and disposed on every call.
        Dim myBitmap As New Bitmap(50, 100)
        g2 = Graphics.FromImage(myBitmap)
        ' Row pitch, in pixels, added to yy on each wrap.
        bY = 40
        ' Moving the base down 12 px leaves room above yy for raised digits, fraction numerators
        ' and root signs, which are drawn 10 to 15 px above it.
        yy = 12 + yy
        bX = 0
        bY1 = 0
        ' VB evaluates st.Length once, so the loop makes one pass per character of the original
        ' string however st changes later. Every pass drops the front character at the end of its
        ' body, so st must not run empty before the last pass. This is why the branches that
        ' consume several characters append spaces.
        For ｘ = 1 To st.Length
            ' Þ and Ý draw nothing. They switch betu on and off, and betu lowers the plain
            ' denominator characters of later fractions by 4 px. They jump straight to the wrap
            ' check, so they use up one pass without moving the pen.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                betu = True
                GoTo ok
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                betu = False
                GoTo ok
            End If

            ' Lowercase a to z ("{" is the character after "z") are drawn in fntcc, 4 px above the
            ' baseline.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, ｘ) < "{" Then '半角１文字
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, bX + xx, -6 + yy + 2)
                ' m and w advance 22 px and other lowercase letters 15 px. Each counts as one
                ' half-width unit.
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    bX = bX + 22
                Else
                    bX = bX + 15
                End If

                bY1 = bY1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then ''英文計算
                ' Text between the $ markers is drawn in fnti on g3 at 32 px per character. The
                ' padding makes up for the characters consumed here.
                st = st.Remove(0, 1) + "   "
                ｃ = st.IndexOf("$")
                ' The run is the text up to the closing $. Without a closing $, IndexOf returns -1
                ' and Left throws, so every $ must be paired.
                sThaa1 = Microsoft.VisualBasic.Left(st, ｃ)
                sThaa2 = ""
                For idx = 1 To sThaa1.Length + 2
                    sThaa2 += " "
                Next
                ' After this step st starts with the closing $, which the end-of-pass removal
                ' drops. Example: "$ab$c" (5 passes) becomes "ab$c" plus 3 spaces, then "$c" plus
                ' 7 spaces. The pass ends with "c" plus 7 spaces, leaving 4 passes; the spare
                ' spaces are drawn by the fallback branch.
                st = st.Remove(0, ｃ) + sThaa2
                g3.DrawString(sThaa1, fnti, Brushes.Black, bX + xx + 3, yy)
                ' fnti text advances 32 px per character and counts one unit per character.
                bX = bX + sThaa1.Length * 32
                bY1 = bY1 + sThaa1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw 2 and 3 raised 12 px on g3. ~ and ¡ draw 3 and 4 at the baseline on
                ' g3.
                g3.DrawString("2", fntt, Brushes.Black, bX + xx + 3, -12 + yy)
                bX = bX + 12
                bY1 = bY1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, bX + xx + 3, -12 + yy)
                bX = bX + 12
                bY1 = bY1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, bX + xx + 3, yy)
                bX = bX + 12
                bY1 = bY1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g3.DrawString("4", fntt, Brushes.Black, bX + xx + 3, yy)
                bX = bX + 12
                bY1 = bY1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then ''(
                ' The white fill makes the scratch bitmap opaque, so the copy paints a white
                ' 50×200 block on g3 over anything already drawn in that area.
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("(", fnt, Brushes.Black, -7, 0)
                ' Drawing the 50×100 bitmap into a 50×200 rectangle doubles its height, giving a
                ' bracket twice the normal size that starts 12 px above the base.
                g3.DrawImage(myBitmap, bX + xx + 5, -12 + yy, 50, 200)
                bX = bX + 11
                bY1 = bY1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then '')
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString(")", fnt, Brushes.Black, 7 - 11, 0)
                g3.DrawImage(myBitmap, bX + xx + 2 + 1, -12 + yy, 50, 200)
                ' 14 − 5 + 3 gives a 12 px advance for closing brackets, one more than for opening
                ' ones.
                bX = bX + 14 - 5 + 3
                bY1 = bY1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then ''{
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(myBitmap, bX + xx + 5, -12 + yy, 50, 200)
                bX = bX + 11
                bY1 = bY1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then ''}
                g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g2.DrawString("}", fnt, Brushes.Black, 7 - 11, 0)
                g3.DrawImage(myBitmap, bX + xx + 2 + 1, -12 + yy, 50, 200)
                bX = bX + 14 - 5 + 3
                bY1 = bY1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                ' This uses the same cut-and-pad parsing as the $ run, with & as both opener and
                ' closer. The enclosed text becomes the radicand.
                st = st.Remove(0, 1) + "   "
                ｃ = st.IndexOf("&")
                sThaa1 = Microsoft.VisualBasic.Left(st, ｃ)
                sThaa2 = ""
                For idx = 1 To sThaa1.Length + 2
                    sThaa2 += " "
                Next
                st = st.Remove(0, ｃ) + sThaa2
                g3.DrawString("√", fnt, Brushes.Black, bX + xx + 3, yy)
                bX = bX + 22
                ' bx2 records where the radicand starts, so the overline begins after the 22 px
                ' root sign.
                bx2 = bX
                For ls = 1 To sThaa1.Length
                    ' Radicand characters mostly follow the main-text rules. The difference is
                    ' that ^ gives a baseline "2" here, and every character counts as one unit.
                    If Microsoft.VisualBasic.Left(sThaa1, 1) >= "a" And Microsoft.VisualBasic.Left(sThaa1, ｘ) < "{" Then '半角１文字
                        g3.DrawString(Microsoft.VisualBasic.Left(sThaa1, 1), fntcc, Brushes.Black, bX + xx, -6 + yy + 2)
                        If Microsoft.VisualBasic.Left(sThaa1, 1) = "m" Or Microsoft.VisualBasic.Left(sThaa1, 1) = "w" Then
                            bX = bX + 22
                        Else
                            bX = bX + 15
                        End If
                        bY1 = bY1 + 1
                    ElseIf Microsoft.VisualBasic.Left(sThaa1, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, bX + xx + 3, yy)
                        bX = bX + 12
                        bY1 = bY1 + 1
                    Else
                        g3.DrawString(Microsoft.VisualBasic.Left(sThaa1, 1), fnt, Brushes.Black, bX + xx, yy)
                        ' Characters in the "(" to "9" range (below ":") advance 14 px, and the
                        ' others 28 px.
                        If Microsoft.VisualBasic.Left(sThaa1, 1) >= "(" And Microsoft.VisualBasic.Left(sThaa1, ｘ) < ":" Then '半角１文字
                            bX = bX + 14
                            bY1 = bY1 + 1
                        Else
                            bX = bX + 28
                            bY1 = bY1 + 1
                        End If

                    End If
                    ' Drops the character just drawn so that Left(sThaa1, 1) sees the next one.
                    ' The loop count was taken from the original radicand length.
                    sThaa1 = sThaa1.Remove(0, 1)
                Next
                ' The overline sits at yy+1, the top edge of the text row, and runs from the
                ' radicand start to the final pen position.
                g3.DrawLine(pen1b, bx2 + xx, 1 + yy, bX + xx, 1 + yy)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                ｃ = st.IndexOf("@")
                sThaa1 = Microsoft.VisualBasic.Left(st, ｃ)
                sThaa2 = ""
                For idx = 1 To sThaa1.Length + 2
                    sThaa2 += " "
                Next
                st = st.Remove(0, ｃ) + sThaa2
                ' The @ run is drawn in fnt and advances 16 px per character.
                g3.DrawString(sThaa1, fnt, Brushes.Black, bX + xx + 3, yy)
                bX = bX + sThaa1.Length * 16
                bY1 = bY1 + sThaa1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                ｃ = st.IndexOf("¢")
                sThaa1 = Microsoft.VisualBasic.Left(st, ｃ)
                sThaa2 = ""
                For idx = 1 To sThaa1.Length + 2
                    sThaa2 += " "
                Next
                st = st.Remove(0, ｃ) + sThaa2
                g3.DrawString(sThaa1, fnt, Brushes.Black, bX + xx + 3, yy)
                ' The arc is 24 px wide for a two-character run and 36 px for any other length.
                ' Starting at 185° and sweeping 170°, it traces the upper part of a 10 px-high
                ' ellipse, so it bows above the text.
                If sThaa1.Length = 2 Then
                    g3.DrawArc(pen1b, bX + xx + 8, yy - 2, 12 * 2, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, bX + xx + 8, yy - 2, 12 * 3, 10, 185, 170)
                End If
                bX = bX + sThaa1.Length * 16
                bY1 = bY1 + sThaa1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then ''+ー
                ' The plus sits 2 px above yy and the minus 8 px below it, stacked in one cell
                ' that advances 17 px.
                g3.DrawString("+", fnt, Brushes.Black, bX + xx + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, bX + xx + 3, yy + 8)
                bX = bX + 7 + 7 + 3 '20-3
                bY1 = bY1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                ' Outside a root or fraction, ^ draws a "2" in fntt at the baseline and advances
                ' 12 px.
                g3.DrawString("2", fntt, Brushes.Black, bX + xx + 3, yy)
                bX = bX + 12
                bY1 = bY1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, bX + xx + 3, -12 + yy)
                bX = bX + 12
                bY1 = bY1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, bX + xx + 3, -12 + yy)
                bX = bX + 12
                bY1 = bY1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then ''#0/6-1/2#（分数）
                ' Fraction syntax is #numerator/denominator#, and both the "/" and the closing "#"
                ' are required. The long space runs appended after each cut keep enough passes
                ' fed; after both cuts st starts with the closing #.
                st = st.Remove(0, 1) + "  "
                ｃ = st.IndexOf("/")
                sThaa1 = Microsoft.VisualBasic.Left(st, ｃ) '分子
                st = st.Remove(0, ｃ + 1) + "                                       　  "
                ｃ = st.IndexOf("#")
                sThaa2 = Microsoft.VisualBasic.Left(st, ｃ) '分母
                st = st.Remove(0, ｃ) + "                                    　 "     ';数字がなくなったら
                'Æは+ー
                bX = bX + 2
                ' A numerator of "0" draws only "0" in a 15 px cell, and the denominator is not
                ' drawn.
                If sThaa1 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, bX + xx, yy)
                    bX = bX + 15
                    bY1 = bY1 + 1
                Else
                    ' A denominator of "1" draws the numerator inline, 15 px per character.
                    If sThaa2 = "1" Then
                        g3.DrawString(sThaa1, fnt, Brushes.Black, bX + xx, yy)
                        bX = bX + sThaa1.Length * 15
                        bY1 = bY1 + sThaa1.ToString.Length
                    Else
                        ' Stacked case: numerator near yy−12, denominator at yy+11, bar at yy+13.
                        ' ｃ is the length difference times 7, half of a 14 px cell, and it centers
                        ' the shorter part. For "1" over "12", ｃ = 7 shifts the numerator right.
                        If sThaa1.ToString.Length < sThaa2.ToString.Length Then
                            ｃ = (sThaa2.ToString.Length - sThaa1.ToString.Length) * 7
                            ' cx is the absolute x of the next numerator character. ty becomes 6
                            ' once a root appears, cy holds where the root's overline starts, and
                            ' HS1 holds where it may stop early.
                            cx = xx + bX + 5
                            ty = 0 ''ー
                            cy = 0 'ルート
                            HS1 = 0 '+-
                            HS = 0 '加算
                            ls = 0
                            For ｘｘｘ = 0 To sThaa1.Length - 1
                                If sThaa1.Substring(ｘｘｘ, 1) = "√" Then
                                    g3.DrawString("√", fnt, Brushes.Black, cx + ｃ, -12 + yy)
                                    ' The root's overline starts 20 px past the root sign, and the
                                    ' pen moves 17 px.
                                    cy = cx + ｃ + 15 + 5
                                    cx = cx + 15 + 2
                                    ty = 6
                                    HS = 2
                                Else
                                    If sThaa1.Substring(ｘｘｘ, 1) = "Æ" Then ''+ー
                                        g3.DrawString("+", fnt, Brushes.Black, cx + ｃ, -14 + yy)
                                        g3.DrawString("-", fnt, Brushes.Black, cx + ｃ, -4 + yy)
                                        cx = cx + 14 '(7+7+3)-3
                                    ElseIf sThaa1.Substring(ｘｘｘ, 1) = "^" Then
                                        g3.DrawString("2", fntt, Brushes.Black, cx + ｃ + 4, -10 + yy)
                                        cx = cx + 10
                                    ElseIf sThaa1.Substring(ｘｘｘ, 1) >= "a" And sThaa1.Substring(ｘｘｘ, 1) <= "z" Then
                                        g3.DrawString(sThaa1.Substring(ｘｘｘ, 1), fntcc, Brushes.Black, cx + ｃ, -15 + yy)
                                        cx = cx + 14
                                    Else
                                        g3.DrawString(sThaa1.Substring(ｘｘｘ, 1), fnt, Brushes.Black, cx + ｃ, -12 + yy)
                                        cx = cx + 14
                                    End If
                                End If
                                ' After a root, each + or − sets HS1 to 5 px into that sign's
                                ' cell, so the overline ends before the last such sign. Example
                                ' with "√3+1" from X and ｃ = 0: cy = X+20. After "+", cx = X+45
                                ' and HS1 = X+36. The overline spans X+20 to X+36, covering only
                                ' the 3.
                                If ty = 6 Then
                                    If sThaa1.Substring(ｘｘｘ, 1) = "+" Or sThaa1.Substring(ｘｘｘ, 1) = "-" Then
                                        HS1 = cx + 5 - 14
                                    End If
                                End If
                            Next
                            If ty = 6 Then
                                ' If no sign followed the root, HS1 stays 0 and the overline runs
                                ' to 5 px past the last numerator character.
                                If cx + ｃ + 5 > HS1 + ｃ And HS1 > 0 Then
                                    g3.DrawLine(pen1b, cy, yy - 11, HS1 + ｃ, -11 + yy)
                                Else
                                    g3.DrawLine(pen1b, cy, yy - 11, cx + ｃ + 5, -11 + yy)
                                End If
                            End If

                            ' Denominator cells are 15 px apart starting 5 px past bX. No offset
                            ' is applied because this branch centers the numerator instead.
                            For ｘｘｘ = 0 To sThaa2.Length - 1
                                If sThaa2.Substring(ｘｘｘ, 1) >= "a" And sThaa2.Substring(ｘｘｘ, 1) <= "z" Then
                                    g3.DrawString(sThaa2.Substring(ｘｘｘ, 1), fntcc, Brushes.Black, xx + bX + 5 + 15 * ｘｘｘ, -15 + 23 + yy)
                                ElseIf sThaa2.Substring(ｘｘｘ, 1) = "^" Then
                                    g3.DrawString("2", fntt, Brushes.Black, xx + bX + 5 + 15 * ｘｘｘ, -10 + 23 + yy)
                                ElseIf sThaa2.Substring(ｘｘｘ, 1) = "ß" Then ''ー
                                    ' ß and á draw a root sign lowered 4 px and set betu. All
                                    ' later plain denominator characters, including those in later
                                    ' fractions until a Ý, then drop 4 px. The overline after the
                                    ' sign is 10 px long for ß and 25 px for á.
                                    g3.DrawString("√", fnt, Brushes.Black, xx + bX + 5 + 15 * ｘｘｘ, -12 + 23 + yy + 4)
                                    betu = True
                                    g3.DrawLine(pen1b, xx + bX + 15 + 15 * (ｘｘｘ + 1), 23 + yy - 10 + 2 + 1, xx + bX + 15 + 15 * (ｘｘｘ + 1) + 10, 23 + yy - 10 + 2 + 1)
                                ElseIf sThaa2.Substring(ｘｘｘ, 1) = "á" Then ''ー
                                    g3.DrawString("√", fnt, Brushes.Black, xx + bX + 5 + 15 * ｘｘｘ, -12 + 23 + yy + 4)
                                    betu = True
                                    g3.DrawLine(pen1b, xx + bX + 15 + 15 * (ｘｘｘ + 1), 23 + yy - 10 + 2 + 1, xx + bX + 15 + 15 * (ｘｘｘ + 1) + 10 + 15, 23 + yy - 10 + 2 + 1)
                                Else
                                    If betu = False Then
                                        g3.DrawString(sThaa2.Substring(ｘｘｘ, 1), fnt, Brushes.Black, xx + bX + 5 + 15 * ｘｘｘ, -12 + 23 + yy)
                                    Else
                                        g3.DrawString(sThaa2.Substring(ｘｘｘ, 1), fnt, Brushes.Black, xx + bX + 5 + 15 * ｘｘｘ, -12 + 23 + yy + 4)
                                    End If
                                End If
                            Next
                            ' The bar follows the denominator: 13 px per character plus 5. For
                            ' "12", ls = 31, the bar spans 5 to 44 px past bX, bX advances 43 and
                            ' bY1 grows by 3.
                            ls = sThaa2.ToString.Length * 13 + 5
                            g3.DrawLine(pen1b, xx + bX + 5, 25 + yy - 12, xx + bX + ls + 13, 25 + yy - 12)
                            bX = bX + ls + 7 + 5
                            bY1 = bY1 + sThaa2.ToString.Length + 1
                        Else
                            ｃ = (sThaa1.ToString.Length - sThaa2.ToString.Length) * 7
                            ' Numerator at least as long as the denominator: the numerator gets no
                            ' offset, and ｃ shifts the denominator right instead. Equal lengths
                            ' give ｃ = 0.
                            cx = xx + bX + 5
                            ty = 0 ''ー
                            cy = 0 'ルート
                            HS1 = 0 '+-
                            HS = 0 '加算
                            ' DaiX is the default right end of the overline, 5 px past the last
                            ' numerator character. It is used only when the numerator holds a
                            ' root.
                            Dim DaiX As Integer
                            DaiX = 0
                            For idx = 0 To sThaa1.Length - 1
                                If sThaa1.Substring(idx, 1) = "√" Then
                                    g3.DrawString("√", fnt, Brushes.Black, cx, -12 + yy)
                                    cy = cx + 15 + 5
                                    cx = cx + 15 + 2
                                    ty = 6
                                    HS = 2
                                Else
                                    If sThaa1.Substring(idx, 1) = "Æ" Then ''+ー
                                        g3.DrawString("+", fnt, Brushes.Black, cx, -14 + yy)
                                        g3.DrawString("-", fnt, Brushes.Black, cx, -4 + yy)
                                        cx = cx + 14 '(7+7+3)-3
                                    ElseIf sThaa1.Substring(idx, 1) = "^" Then
                                        g3.DrawString("2", fntt, Brushes.Black, cx + 4, -12 + yy)
                                        cx = cx + 10
                                    ElseIf sThaa1.Substring(idx, 1) >= "a" And sThaa1.Substring(idx, 1) <= "z" Then
                                        g3.DrawString(sThaa1.Substring(idx, 1), fntcc, Brushes.Black, cx, -15 + yy)
                                        cx = cx + 14
                                    Else
                                        g3.DrawString(sThaa1.Substring(idx, 1), fnt, Brushes.Black, cx, -12 + yy)
                                        cx = cx + 14
                                    End If
                                End If
                                If ty = 6 Then
                                    If sThaa1.Substring(idx, 1) = "+" Or sThaa1.Substring(idx, 1) = "-" Then
                                        HS1 = cx + 5 - 14
                                    End If
                                End If
                            Next
                            If ty = 6 Then
                                DaiX = cx + 5
                                ' This applies the same early-stop rule as the shorter-numerator
                                ' case, but without ｃ, because the numerator is not shifted here.
                                If DaiX > HS1 And HS1 > 0 Then
                                    g3.DrawLine(pen1b, cy, yy - 11, HS1, -11 + yy)
                                Else
                                    g3.DrawLine(pen1b, cy, yy - 11, DaiX, -11 + yy)
                                End If
                            End If
                            ' The denominator markers behave as in the shorter-numerator case, but
                            ' each cell is shifted by ｃ plus HS, which is 2 when the numerator
                            ' holds a root.
                            For idx = 0 To sThaa2.Length - 1
                                If sThaa2.Substring(idx, 1) >= "a" And sThaa2.Substring(idx, 1) <= "z" Then
                                    g3.DrawString(sThaa2.Substring(idx, 1), fntcc, Brushes.Black, xx + bX + 5 + ｃ + HS + 15 * idx, -15 + 23 + yy)
                                Else
                                    If sThaa2.Substring(idx, 1) = "^" Then
                                        g3.DrawString("2", fntt, Brushes.Black, xx + bX + 5 + ｃ + HS + 15 * idx, -10 + 23 + yy)
                                    ElseIf sThaa2.Substring(idx, 1) = "ß" Then ''ー
                                        g3.DrawString("√", fnt, Brushes.Black, xx + bX + 5 + ｃ + HS + 15 * idx, -12 + 23 + yy + 4)
                                        betu = True
                                        g3.DrawLine(pen1b, xx + bX + 5 + ｃ + HS + 10 + 15 * (idx + 1), 23 + yy - 10 + 2 + 1, xx + bX + 5 + ｃ + HS + 10 + 15 * (idx + 1) + 10, 23 + yy - 10 + 2 + 1)
                                    ElseIf sThaa2.Substring(idx, 1) = "á" Then ''ー
                                        g3.DrawString("√", fnt, Brushes.Black, xx + bX + 5 + ｃ + HS + 15 * idx, -12 + 23 + yy + 4)
                                        betu = True
                                        g3.DrawLine(pen1b, xx + bX + 5 + ｃ + HS + 10 + 15 * (idx + 1), 23 + yy - 10 + 2 + 1, xx + bX + 5 + ｃ + HS + 10 + 15 * (idx + 1) + 25, 23 + yy - 10 + 2 + 1)
                                    Else
                                        If betu = False Then
                                            g3.DrawString(sThaa2.Substring(idx, 1), fnt, Brushes.Black, xx + bX + 5 + ｃ + HS + 15 * idx, -12 + 23 + yy)
                                        Else
                                            g3.DrawString(sThaa2.Substring(idx, 1), fnt, Brushes.Black, xx + bX + 5 + ｃ + HS + 15 * idx, -12 + 23 + yy + 4)
                                        End If
                                    End If
                                End If
                            Next
                            ' The bar follows the numerator: 14 px per character plus 5,
                            ' lengthened by ty (6) when there is a root. For "√3+1", ls = 61, the
                            ' bar ends 74 px past bX, and bX advances 74.
                            ls = sThaa1.ToString.Length * 14 + 5
                            g3.DrawLine(pen1b, xx + bX + 5, 25 + yy - 12, xx + bX + ls + 7 + ty, 25 + yy - 12)
                            bX = bX + ls + 7 + 5 + ty - 5
                            ' bY1 grows by one unit per numerator character plus one.
                            bY1 = bY1 + sThaa1.ToString.Length + 1
                        End If
                    End If
                End If
            Else
                ' Any other character, including padding spaces, is drawn in fnt at the baseline.
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, bX + xx, yy)
                ' When LenB equals the character's length, the character is treated as half-width:
                ' 14 px and one unit. Otherwise it takes 28 px and two units, except ° which
                ' advances only 12 px.
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    bX = bX + 14
                    bY1 = bY1 + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        bX = bX + 12
                    Else
                        bX = bX + 28
                    End If
                    bY1 = bY1 + 2
                End If
            End If
ok:
            ' A row wraps once it holds su full-width characters' worth of units or the pen passes
            ' 27·su px. With su = 10, that is 20 units or beyond 270 px.
            If bY1 >= su * 2 Or bX > 27 * su Then '２つ以上だったら
                ' st still starts with the current character (or a closing marker), so Mid(st, 2,
                ' 1) is the next one. A following full stop or comma is drawn at the end of this
                ' row rather than starting the next.
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fnt, Brushes.Black, bX + xx, yy)
                    ' Appending a space before dropping the current character keeps st's length.
                    ' The end-of-pass removal then drops the punctuation, and later passes still
                    ' find characters.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                bx2 = bX
                bY1 = 0
                ' The next row starts 40 px lower with the pen at 0. yy keeps this value for the
                ' rest of the call.
                yy = yy + bY
                bX = 0
            End If

            ' Each pass consumes the front character. For runs, the body has already removed the
            ' run text, so this step drops the closing marker.
            st = st.Remove(0, 1)
        Next
        ' Only the scratch graphics and bitmap made by this call are released. g3 and the fonts
        ' stay in use.
        g2.Dispose()
        myBitmap.Dispose()
    End Sub


    '2en
    Function Smallbai(ByVal aa As Integer, ByVal bb As Integer) As Integer
        ' This gives the least common multiple through the greatest common divisor. For 12 and
        ' 18, small = 6 and the result is 2 * 3 * 6 = 36.
        Dim small As Integer
        ' ccc is the candidate divisor, equal to maxy on every pass. small keeps the last and
        ' largest candidate that divides both inputs.
        Dim ccc As Integer
        ccc = 1
        Dim maxy As Integer
        ' The bound is at least 200 and never below the smaller magnitude, so the true common
        ' divisor is always reached. With one zero input, every candidate divides 0: for 0 and 6,
        ' small = 6 and the result is 0.
        For maxy = 1 To Math.Max(200, Math.Min(Math.Abs(aa), Math.Abs(bb)))
            ' If both inputs are zero, small ends at 200 and the result is 0.
            If aa Mod ccc = 0 And bb Mod ccc = 0 Then '余り０どちらもになったとき
                small = ccc '小さい数を書き込む
            End If
            ccc = ccc + 1
        Next maxy
        ' small divides both values exactly, so VB's floating "/" produces a whole number, which
        ' is stored back into the Integer.
        aa = aa / small
        bb = bb / small
        Dim cc As Integer
        ' The result is (aa/gcd)·(bb/gcd)·gcd, which equals aa·bb/gcd but keeps the intermediate
        ' values smaller.
        cc = aa * bb * small
        Smallbai = cc

    End Function
End Class
