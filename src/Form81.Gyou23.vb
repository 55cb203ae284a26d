' Lays out text with inline markup on g3, and computes least common multiples. Gyou23 handles the
' first character of st on each loop pass and then removes it. Marker branches that pull out a
' delimited segment must therefore pad st with spaces, so the fixed pass count never runs past its
' end. Horizontal position xxx and a width count xxs grow with each drawn item, and together they
' decide when a row wraps 40 pixels lower. Smallbai does not depend on the drawing code.
Option Strict Off
Option Explicit On
Partial Public Class Form81
    Inherits System.Windows.Forms.Form
    ' フォント定義
    ' グラフィクス
    ' ペン 

    ''' <summary>
    ''' Draws st at (xx, yy) on g3. It reads st as markup: marker
    ''' characters start fractions, roots, powers, brackets and runs, and everything else is drawn
    ''' as text. su is the line width in full-width characters.
    ''' </summary>
    Public Sub Gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' The Þ and Ý markers set and clear swi, and the ß and á denominator markers also set it.
        ' While it is True, plain denominator characters are drawn 4 pixels lower. It is not reset
        ' between fractions, so it stays set until a Ý appears.
        Dim swi As Boolean
        Dim b3 As Bitmap
        Dim g33 As Graphics
        ' Scratch bitmap for bracket glyphs. Each bracket is drawn into it and then stretched from
        ' 50×100 to 50×200, which doubles its height. It is disposed when the method ends.
        b3 = New Bitmap(50, 100)
        g33 = Graphics.FromImage(b3)
        Dim gyouf As Integer
        Dim ryoul As Integer
        Dim ryour As Integer
        Dim gyoe As Integer
        Dim cvf As String
        Dim baib As Integer
        Dim uryour As Integer
        Dim mojiL As Integer
        Dim mojiR As Integer
        Dim ans As Integer
        Dim forL As String
        Dim forR As String
        Dim cv As String
        Dim cv2 As Integer
        Dim mojic As Integer
        Dim xxx As Integer
        Dim xxs As Integer
        Dim syori As Integer
        ' Row pitch: each wrap moves yy down 40 pixels.
        gyouf = 40
        ' Shifts the baseline down 12, so parts drawn raised at yy - 12 start at the caller's yy.
        yy = 12 + yy
        xxx = 0
        xxs = 0
        ' The bound is st.Length at loop entry and is evaluated only once. Each pass removes one
        ' character at its end, so branches that cut out segments append spaces to keep st from
        ' running short. Those padding spaces are then drawn as ordinary narrow characters.
        For moji = 1 To st.Length
            ' Þ and Ý draw nothing and do not advance; they only set or clear swi.
            If Strings.Left(st, 1) = "Þ" Then
                swi = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                swi = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, moji) < "{" Then
                ' Lowercase letters are drawn in fntcc, 4 pixels above the baseline. m and w take
                ' 22 pixels and other letters take 15.
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + xxx, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xxx = xxx + 22
                Else
                    xxx = xxx + 15
                End If
                xxs = xxs + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' $…$ segment: the text between the markers is cut out as forL, and forL.Length +
                ' 2 spaces are appended. The closing $ is left first in st and is removed at the
                ' end of the pass. A missing closing marker makes IndexOf return -1, which
                ' Strings.Left rejects with an exception.
                st = st.Remove(0, 1)
                st = st + "   "
                ryoul = st.IndexOf("$")
                forL = Strings.Left(st, ryoul)
                forR = ""
                For hh = 1 To forL.Length + 2
                    forR = forR + " "
                Next
                st = st.Remove(0, ryoul) + forR
                ' Drawn in fnti, with each character counted as 32 pixels and one unit of xxs.
                g3.DrawString(forL, fnti, Brushes.Black, xx + xxx + 3, yy)
                xxx = xxx + forL.Length * 32
                xxs = xxs + forL.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 raised 12 pixels. ~ and ¡ draw a small 3 and 4 on
                ' the baseline. All four take 12 pixels.
                g3.DrawString("2", fntt, Brushes.Black, xx + xxx + 3, yy - 12)
                xxx = xxx + 12
                xxs = xxs + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + xxx + 3, yy - 12)
                xxx = xxx + 12
                xxs = xxs + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + xxx + 3, yy)
                xxx = xxx + 12
                xxs = xxs + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fntt, Brushes.Black, xx + xxx + 3, yy)
                xxx = xxx + 12
                xxs = xxs + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Clears the scratch bitmap so the previous bracket does not show through. The
                ' stretched image is opaque, so it paints white over anything already inside its
                ' 50×200 box on g3.
                g33.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g33.DrawString("(", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(b3, xx + xxx + 5, yy - 12, 50, 200)
                xxx = xxx + 11
                xxs = xxs + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g33.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g33.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(b3, xx + xxx + 3, yy - 12, 50, 200)
                ' Closing brackets advance 12 pixels (14 - 5 + 3), against 11 for opening ones.
                xxx = xxx + 14 - 5 + 3
                xxs = xxs + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g33.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g33.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(b3, xx + xxx + 5, yy - 12, 50, 200)
                xxx = xxx + 11
                xxs = xxs + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g33.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g33.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(b3, xx + xxx + 3, yy - 12, 50, 200)
                xxx = xxx + 14 - 5 + 3
                xxs = xxs + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' &…& segment: the same cut-and-pad step as $. Then a radical sign is drawn,
                ' followed by each radicand character one by one with its own spacing.
                st = st.Remove(0, 1)
                st = st + "   "
                ryoul = st.IndexOf("&")
                forL = Strings.Left(st, ryoul)
                forR = ""
                For ht = 1 To forL.Length + 2
                    forR = forR + " "
                Next
                st = st.Remove(0, ryoul) + forR
                g3.DrawString("√", fnt, Brushes.Black, xx + xxx + 3, yy)
                xxx = xxx + 22
                ' baib keeps the x where the radicand starts, so the overline can span from there
                ' to the final xxx.
                baib = xxx
                For tt = 1 To forL.Length

                    If Strings.Left(forL, 1) >= "a" And Strings.Left(forL, moji) < "{" Then
                        g3.DrawString(Strings.Left(forL, 1), fntcc, Brushes.Black, xx + xxx, yy - 6 + 2)
                        If Strings.Left(forL, 1) = "m" Or Strings.Left(forL, 1) = "w" Then
                            xxx = xxx + 22
                        Else
                            xxx = xxx + 15
                        End If
                        xxs = xxs + 1
                    ElseIf Strings.Left(forL, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + xxx + 3, yy)
                        xxx = xxx + 12
                        xxs = xxs + 1
                    Else
                        g3.DrawString(Strings.Left(forL, 1), fnt, Brushes.Black, xx + xxx, yy)
                        If Strings.Left(forL, 1) >= "(" And Strings.Left(forL, moji) < ":" Then
                            xxx = xxx + 14
                            xxs = xxs + 1
                        Else
                            xxx = xxx + 28
                            xxs = xxs + 1
                        End If
                    End If

                    ' Consumes forL from the front, so the checks above always look at its first
                    ' character.
                    forL = forL.Remove(0, 1)
                Next
                ' The overline sits one pixel below the text top. It runs from the radicand start
                ' to the point where the last character ended.
                g3.DrawLine(pen1b, xx + baib, yy + 1, xx + xxx, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                ' @…@ segment: plain text in fnt, counted at 16 pixels per character.
                st = st.Remove(0, 1)
                st = st + "   "
                ryoul = st.IndexOf("@")
                forL = Strings.Left(st, ryoul)
                forR = ""
                For hh = 1 To forL.Length + 2
                    forR = forR + " "
                Next
                st = st.Remove(0, ryoul) + forR
                g3.DrawString(forL, fnt, Brushes.Black, xx + xxx + 3, yy)
                xxx = xxx + forL.Length * 16
                xxs = xxs + forL.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1)
                st = st + "   "
                ryoul = st.IndexOf("¢")
                forL = Strings.Left(st, ryoul)
                forR = ""
                For hh = 1 To forL.Length + 2
                    forR = forR + " "
                Next
                st = st.Remove(0, ryoul) + forR
                g3.DrawString(forL, fnt, Brushes.Black, xx + xxx + 3, yy)
                ' Adds an arc over the text that starts at 185° and sweeps 170°, so it bows over
                ' the top. It is 24 pixels wide for two characters and 36 for any other length.
                If forL.Length = 2 Then
                    g3.DrawArc(pen1b, xx + xxx + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + xxx + 8, yy - 2, 36, 10, 185, 170)
                End If
                xxx = xxx + forL.Length * 16
                xxs = xxs + forL.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks + over - ten pixels apart in one 17-pixel slot.
                g3.DrawString("+", fnt, Brushes.Black, xx + xxx + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + xxx + 3, yy + 8)
                xxx = xxx + 17
                xxs = xxs + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ' ^ draws a small 2 on the baseline, unlike Ò, which raises it.
                g3.DrawString("2", fntt, Brushes.Black, xx + xxx + 3, yy)
                xxx = xxx + 12
                xxs = xxs + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + xxx + 3, yy - 12)
                xxx = xxx + 12
                xxs = xxs + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + xxx + 3, yy - 12)
                xxx = xxx + 12
                xxs = xxs + 1
            ElseIf Strings.Left(st, 1) = "#" Then

                '分数やルート記号における文字列調整
                st = st.Remove(0, 1) + "  "
                ' #num/den#: cvf takes the text before /, and cv takes the text up to the closing
                ' #. Each cut appends spaces so the pass count stays covered.
                ryoul = st.IndexOf("/")
                cvf = Strings.Left(st, ryoul)
                st = st.Remove(0, ryoul + 1) + "                                       " + "　  "
                ryoul = st.IndexOf("#")
                cv = Strings.Left(st, ryoul)
                st = st.Remove(0, ryoul) + "                                    　 "
                ' Leaves a 2-pixel gap before the fraction.
                xxx = xxx + 2
                ' A numerator of exactly "0" draws a single 0 and ignores the denominator. A
                ' denominator of exactly "1" draws the numerator inline at 15 pixels per
                ' character, with no bar.
                If cvf = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + xxx, yy)
                    xxx = xxx + 15
                    xxs = xxs + 1
                ElseIf cv = "1" Then
                    g3.DrawString(cvf, fnt, Brushes.Black, xx + xxx, yy)
                    xxx = xxx + cvf.Length * 15
                    xxs = xxs + cvf.ToString.Length
                Else
                    ' Otherwise the shorter part is centred against the longer one. mojic is 7
                    ' pixels per character of length difference, which is half of a 14-pixel slot.
                    If cvf.ToString.Length < cv.ToString.Length Then

                        '例 3/75 の場合

                        mojic = (cv.ToString.Length - cvf.ToString.Length) * 7
                        ' For 3/75, mojic = (2 - 1) * 7 = 7, so the 3 is drawn 7 pixels right,
                        ' over the 75. The numerator row is 12 pixels above the baseline.
                        mojiL = xx + xxx + 5
                        syori = 0
                        mojiR = 0
                        uryour = 0
                        ans = 0
                        ryour = 0
                        For tt = 0 To cvf.Length - 1
                            ' A radical in the numerator marks where its overline starts (mojiR).
                            ' syori = 6 flags the root, and ans = 2 is an offset used only when
                            ' the numerator is longer.
                            If cvf.Substring(tt, 1) = "√" Then
                                g3.DrawString("√", fnt, Brushes.Black, mojiL + mojic, yy - 12)
                                mojiR = mojiL + mojic + 15 + 5
                                mojiL = mojiL + 15 + 2
                                syori = 6
                                ans = 2
                            ElseIf cvf.Substring(tt, 1) = "Æ" Then
                                g3.DrawString("+", fnt, Brushes.Black, mojiL + mojic, yy - 14)
                                g3.DrawString("-", fnt, Brushes.Black, mojiL + mojic, yy - 4)
                                mojiL = mojiL + 14
                            ElseIf cvf.Substring(tt, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, mojiL + mojic + 4, yy - 12 + 2)
                                mojiL = mojiL + 10
                            ElseIf cvf.Substring(tt, 1) >= "a" And cvf.Substring(tt, 1) <= "z" Then
                                g3.DrawString(cvf.Substring(tt, 1), fntcc, Brushes.Black, mojiL + mojic, yy - 12 - 5 + 2)
                                mojiL = mojiL + 14
                            Else
                                g3.DrawString(cvf.Substring(tt, 1), fnt, Brushes.Black, mojiL + mojic, yy - 12)
                                mojiL = mojiL + 14
                            End If
                            ' After a root, each + or - records ryour as the left edge of that
                            ' sign plus 5, and the last one wins. This lets the overline stop
                            ' before a trailing term.
                            If syori = 6 Then
                                If cvf.Substring(tt, 1) = "+" Or cvf.Substring(tt, 1) = "-" Then
                                    ryour = mojiL + 5 - 14
                                End If
                            End If
                        Next
                        ' The overline ends at the last sign found after the root if there is one
                        ' before the numerator's end. Otherwise it runs to 5 pixels past the last
                        ' numerator character.
                        If syori = 6 Then
                            uryour = mojiL + mojic + 5
                            If uryour > ryour + mojic And ryour > 0 Then
                                g3.DrawLine(pen1b, mojiR, yy - 11, ryour + mojic, yy - 11)
                            Else
                                g3.DrawLine(pen1b, mojiR, yy - 11, uryour, yy - 11)
                            End If
                        End If
                        ' Denominator characters sit in 15-pixel slots on the row 11 pixels below
                        ' the baseline.
                        For tt = 0 To cv.Length - 1
                            If cv.Substring(tt, 1) >= "a" And cv.Substring(tt, 1) <= "z" Then
                                g3.DrawString(cv.Substring(tt, 1), fntcc, Brushes.Black, xx + xxx + 5 + 15 * tt, 23 + yy - 12 - 5 + 2)
                            ElseIf cv.Substring(tt, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, xx + xxx + 5 + 15 * tt, 23 + yy - 12 + 2)
                            ElseIf cv.Substring(tt, 1) = "ß" Then
                                ' ß and á draw a radical and then a short overline starting one
                                ' slot later: 10 pixels long for ß and 25 for á.
                                g3.DrawString("√", fnt, Brushes.Black, xx + xxx + 5 + 15 * tt, 23 + yy - 8)
                                swi = True
                                g3.DrawLine(pen1b, xx + xxx + 15 + 15 * (tt + 1), 25 + yy - 9, xx + xxx + 15 + 15 * (tt + 1) + 10, 25 + yy - 9)
                            ElseIf cv.Substring(tt, 1) = "á" Then
                                g3.DrawString("√", fnt, Brushes.Black, xx + xxx + 5 + 15 * tt, 23 + yy - 8)
                                swi = True
                                g3.DrawLine(pen1b, xx + xxx + 15 + 15 * (tt + 1), 25 + yy - 9, xx + xxx + 15 + 15 * (tt + 1) + 25, 25 + yy - 9)
                            Else
                                If swi = False Then
                                    g3.DrawString(cv.Substring(tt, 1), fnt, Brushes.Black, xx + xxx + 5 + 15 * tt, 23 + yy - 12)
                                Else
                                    g3.DrawString(cv.Substring(tt, 1), fnt, Brushes.Black, xx + xxx + 5 + 15 * tt, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' For 3/75, cv2 = 2 * 13 + 5 = 31. The bar runs from 5 to 44 pixels past
                        ' xxx, and xxx then advances 31 + 7 + 5 = 43.
                        cv2 = cv.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + xxx + 5, 25 + yy - 12, xx + xxx + cv2 + 13, 25 + yy - 12)
                        xxx = xxx + cv2 + 7 + 5
                        ' Counts the denominator's characters plus one toward the row width.
                        xxs = xxs + cv.ToString.Length + 1
                    Else

                        '例 25/3 の場合

                        mojic = (cvf.ToString.Length - cv.ToString.Length) * 7
                        mojiL = xx + xxx + 5
                        syori = 0
                        mojiR = 0
                        uryour = 0
                        ans = 0
                        ryour = 0
                        For tt = 0 To cvf.Length - 1
                            If cvf.Substring(tt, 1) = "√" Then
                                g3.DrawString("√", fnt, Brushes.Black, mojiL, yy - 12)
                                mojiR = mojiL + 15 + 5
                                mojiL = mojiL + 15 + 2
                                syori = 6
                                ans = 2
                            ElseIf cvf.Substring(tt, 1) = "Æ" Then
                                g3.DrawString("+", fnt, Brushes.Black, mojiL, yy - 14)
                                g3.DrawString("-", fnt, Brushes.Black, mojiL, yy - 4)
                                mojiL = mojiL + 14
                            ElseIf cvf.Substring(tt, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, mojiL + 4, yy - 12)
                                mojiL = mojiL + 10
                            ElseIf cvf.Substring(tt, 1) >= "a" And cvf.Substring(tt, 1) <= "z" Then
                                g3.DrawString(cvf.Substring(tt, 1), fntcc, Brushes.Black, mojiL, yy - 12 - 5 + 2)
                                mojiL = mojiL + 14
                            Else
                                g3.DrawString(cvf.Substring(tt, 1), fnt, Brushes.Black, mojiL, yy - 12)
                                mojiL = mojiL + 14
                            End If
                            If syori = 6 Then
                                If cvf.Substring(tt, 1) = "+" Or cvf.Substring(tt, 1) = "-" Then
                                    ryour = mojiL + 5 - 14
                                End If
                            End If
                        Next
                        If syori = 6 Then
                            uryour = mojiL + 5
                            If uryour > ryour And ryour > 0 Then
                                g3.DrawLine(pen1b, mojiR, yy - 11, ryour, yy - 11)
                            Else
                                g3.DrawLine(pen1b, mojiR, yy - 11, uryour, yy - 11)
                            End If
                        End If
                        ' The denominator is also moved 2 pixels further right when the numerator
                        ' held a radical.
                        For tt = 0 To cv.Length - 1
                            If cv.Substring(tt, 1) >= "a" And cv.Substring(tt, 1) <= "z" Then
                                g3.DrawString(cv.Substring(tt, 1), fntcc, Brushes.Black, xx + xxx + 5 + mojic + ans + 15 * tt, 23 + yy - 12 - 5 + 2)
                            ElseIf cv.Substring(tt, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, xx + xxx + 5 + mojic + ans + 15 * tt, 23 + yy - 12 + 2)
                            ElseIf cv.Substring(tt, 1) = "ß" Then
                                g3.DrawString("√", fnt, Brushes.Black, xx + xxx + 5 + mojic + ans + 15 * tt, 23 + yy - 8)
                                swi = True
                                g3.DrawLine(pen1b, xx + xxx + 15 + mojic + ans + 15 * (tt + 1), 25 + yy - 9, xx + xxx + 15 + mojic + ans + 15 * (tt + 1) + 10, 25 + yy - 9)
                            ElseIf cv.Substring(tt, 1) = "á" Then
                                g3.DrawString("√", fnt, Brushes.Black, xx + xxx + 5 + mojic + ans + 15 * tt, 23 + yy - 8)
                                swi = True
                                g3.DrawLine(pen1b, xx + xxx + 15 + mojic + ans + 15 * (tt + 1), 25 + yy - 9, xx + xxx + 15 + mojic + ans + 15 * (tt + 1) + 25, 25 + yy - 9)
                            Else
                                If swi = False Then
                                    g3.DrawString(cv.Substring(tt, 1), fnt, Brushes.Black, xx + xxx + 5 + mojic + ans + 15 * tt, 23 + yy - 12)
                                Else
                                    g3.DrawString(cv.Substring(tt, 1), fnt, Brushes.Black, xx + xxx + 5 + mojic + ans + 15 * tt, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' For 25/3 with no root, cv2 = 2 * 14 + 5 = 33. The bar ends 40 pixels
                        ' past xxx, and xxx advances 33 + 7 + 5 + 0 - 5 = 40. A root in the
                        ' numerator adds syori = 6 to both.
                        cv2 = cvf.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + xxx + 5, 25 + yy - 12, xx + xxx + cv2 + 7 + syori, 25 + yy - 12)
                        xxx = xxx + cv2 + 7 + 5 + syori - 5
                        xxs = xxs + cvf.ToString.Length + 1
                    End If
                End If
            Else
                ' Any other character is drawn in fnt on the baseline.
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + xxx, yy)
                ' When the character's Length equals its LenB, it counts as narrow: 14 pixels and
                ' one unit. Otherwise it takes 28 pixels and two units, except °, which takes 12
                ' pixels.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    xxx = xxx + 14
                    xxs = xxs + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        xxx = xxx + 12
                    Else
                        xxx = xxx + 28
                    End If
                    xxs = xxs + 2
                End If
            End If
            ' Wraps on either width measure. For su = 20, a row ends once xxs reaches 40 or xxx
            ' passes 540.
            If xxs >= su * 2 Or xxx > 27 * su Then
                ' A full-width or half-width period or comma that would start the next row is
                ' drawn at the end of this row instead.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + xxx, yy)
                    ' Appending a space before dropping the current character keeps the length
                    ' unchanged. The removal at the end of the pass then drops the punctuation
                    ' mark itself.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                gyoe = xxx
                xxs = 0
                yy = yy + gyouf
                xxx = 0
            End If
            st = st.Remove(0, 1)
        Next moji
        ' Frees the scratch bitmap and its Graphics once every character is drawn.
        g33.Dispose()
        b3.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the least common multiple of aa and bb. ans ends as the largest common divisor. For
    ''' 4 and 6, ans = 2 and the result is 2 * 3 * 2 = 12.
    ''' </summary>
    Function Smallbai(aa As Integer, bb As Integer) As Integer
        Dim su10 As Integer
        Dim ans As Integer
        ' Checks every candidate from 1 up to the smaller magnitude, but always at least up to
        ' 200, and keeps the last one that divides both. For 12 and 18, ans ends at 6. If both
        ' inputs are 0, every candidate divides, ans ends at 200, and the result is 0.
        For su10 = 1 To Math.Max(200, Math.Min(Math.Abs(aa), Math.Abs(bb)))
            If aa Mod su10 = 0 And bb Mod su10 = 0 Then
                ans = su10
            End If
        Next su10
        ' Both divisions are exact because ans divides both values, so converting the Double
        ' quotient back to Integer loses nothing.
        aa = aa / ans
        bb = bb / ans
        ' For 12 and 18, this gives 2 * 3 * 6 = 36. A product beyond Integer range raises an
        ' OverflowException.
        Smallbai = aa * bb * ans
        Exit Function
    End Function

End Class
