' Draws a string that mixes plain text with one-character control marks and paired delimiters,
' producing math-style output: lowercase variables, small digits, stretched brackets, square roots
' with overlines, arc-topped groups and stacked fractions. Gyou2 looks only at the leading
' character of the string on each pass, draws it, advances a pixel offset and a width count, and
' then trims one character off the front. Paired segments are cut out whole and replaced by
' trailing spaces, so the fixed number of passes still lines up with the text. The fonts and pen
' fields are read here but never set, so they must be ready before the call. Rows wrap 40 pixels
' down once the width count or the pixel offset passes limits derived from su.
Partial Public Class Form101
    Inherits Form

    ''' <summary>
    ''' Main font, used for plain text, tall brackets, roots, ± and most fraction characters.
    ''' </summary>
    Dim fnt As Font
    ''' <summary>
    ''' Font used only for the contents of $...$ segments.
    ''' </summary>
    Dim fnti As Font
    ''' <summary>
    ''' Font for the lowercase letters a to z, whether they appear in plain text, under a root or in
    ''' a fraction.
    ''' </summary>
    Dim fntcc As Font
    ''' <summary>
    ''' Font for the digits drawn by Ò, Ó, ~, ¡ and ^.
    ''' </summary>
    Dim fntt As Font
    ''' <summary>
    ''' Pen for every line and arc: root overlines, fraction bars and the arc over a ¢ group.
    ''' </summary>
    Dim pen1b As Pen

    ''' <summary>
    ''' xx and yy give the start point, st is the marked-up text and su sets the row capacity. A row
    ''' ends once l reaches su * 2 half-width units or xl exceeds 27 * su pixels. st is taken ByVal,
    ''' so consuming it from the front does not change the caller's string.
    ''' </summary>
    Sub Gyou2(xx As Integer, yy As Integer, st As String, su As Integer)

        ' Scratch 50×100 bitmap, used only by the tall bracket marks: a glyph is drawn into it and
        ' then copied at twice its height.
        Dim bitPen As New Bitmap(50, 100)
        Dim gPen As Graphics = Graphics.FromImage(bitPen)
        Dim l As Integer
        Dim xl As Integer
        ' Row pitch: each wrap moves yy down by this many pixels.
        Dim yl As Integer = 40
        Dim s, s1, s2, s3, sa As String
        Dim st2 As String
        Dim n2, nt, nt2, nl, n1, n, n3, xxx, ystr, cnt3 As Integer
        Dim cn As Integer
        ' Set by Þ, ß or á and cleared by Ý. While it is set, plain denominator characters in
        ' fractions sit 4 pixels lower (yy + 15 instead of yy + 11). It is not reset between
        ' fractions, so it stays on until a Ý appears or the call ends.
        Dim flg As Boolean
        Dim xx2, xxx1, xsai As Integer
        ' An empty string draws nothing; the scratch bitmap and its Graphics are released here,
        ' just as at the normal end.
        If st = "" Then gPen.Dispose() : bitPen.Dispose() : Exit Sub

        flg = False

        ' The baseline is moved down 12 pixels so that numerators and raised digits, which are
        ' drawn at yy - 12, start no higher than the yy the caller passed.
        yy = 12 + yy
        ' xl is the pixel offset from xx within the current row. l is a width count in half-width
        ' units, where wide characters add 2; together with xl it decides when to wrap.
        xl = 0
        l = 0
        Dim i As Integer

        ' The bound is read only once, so the loop runs exactly as many passes as st had
        ' characters at the start. Each pass reads only the first character of st and removes one
        ' character at the end. Branches that consume a whole delimited segment append spaces so
        ' st never runs short for the remaining passes; those spaces are later drawn as ordinary
        ' blanks.
        For i = 1 To st.Length
            ' Þ and Ý are pure switches. They draw nothing and leave xl and l unchanged, although
            ' the wrap test below still runs after them.
            If Strings.Left(st, 1) = "Þ" Then '下付け数字方向
                flg = True
            Else
                If Strings.Left(st, 1) = "Ý" Then '下付き文字終了
                    flg = False
                Else
                    ' Lowercase ASCII letters use fntcc and are drawn 4 pixels above the baseline
                    ' (yy - 6 + 2). m and w get 22 pixels, every other letter 15, and each counts
                    ' as one unit.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                        g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + xl, yy - 6 + 2)
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            xl = xl + 22
                        Else
                            xl = xl + 15
                        End If
                        l = l + 1
                    Else
                        ' A $...$ segment is drawn in one call with fnti, at 32 pixels per
                        ' character. Example: $ab$ advances xl by 64 and l by 2.
                        If Strings.Left(st, 1) = "$" Then '直後の半角文字
                            ' Dropping the opening $ and adding three spaces keeps st ahead of the
                            ' remaining passes. If the segment has no closing $, IndexOf returns
                            ' -1 and Strings.Left throws, so every $ must be paired.
                            st = st.Remove(0, 1) & "   "
                            cn = st.IndexOf("$")
                            s = Strings.Left(st, cn)
                            Dim sa1 As String = ""
                            ' Pads with s.Length + 2 spaces. Together with the three spaces added
                            ' above, st ends this pass 3 characters longer than it started,
                            ' although s.Length + 2 real characters were used up. Later passes
                            ' draw the extra blanks, and they can push xl toward a wrap.
                            For swk As Integer = 1 To s.Length + 2
                                sa1 += " "
                            Next
                            ' Cuts the content out and leaves the closing $ at the front, where
                            ' the common removal at the end of the pass drops it.
                            st = st.Remove(0, cn) & sa1
                            g.DrawString(s, fnti, Brushes.Black, xx + xl + 3, yy)
                            xl = xl + s.Length * 32
                            l = l + s.Length
                        Else
                            ' Ò and Ó draw a fntt digit raised 12 pixels. ~ and ¡ draw 3 and 4 in
                            ' the same font but on the baseline. Each of these advances 12 pixels
                            ' and one unit.
                            If Strings.Left(st, 1) = "Ò" Then '右上2
                                g.DrawString("2", fntt, Brushes.Black, xx + xl + 3, yy - 12)
                                xl = xl + 12
                                l = l + 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then '右上3
                                    g.DrawString("3", fntt, Brushes.Black, xx + xl + 3, yy - 12)
                                    xl = xl + 12
                                    l = l + 1
                                Else
                                    If Strings.Left(st, 1) = "~" Then '右上3（小文字）
                                        g.DrawString("3", fntt, Brushes.Black, xx + xl + 3, yy)
                                        xl = xl + 12
                                        l = l + 1
                                    Else
                                        If Strings.Left(st, 1) = "¡" Then '右上4（小文字）
                                            g.DrawString("4", fntt, Brushes.Black, xx + xl + 3, yy)
                                            xl = xl + 12
                                            l = l + 1
                                        Else
                                            ' The four bracket marks draw (, ), { or } into the
                                            ' scratch bitmap, then copy it stretched from 50×100
                                            ' to 50×200. The result is a bracket twice the normal
                                            ' height, starting 12 pixels above the baseline.
                                            If Strings.Left(st, 1) = "Í" Then '　（“大”の部分を表わす
                                                ' Clearing to white removes the previous bracket,
                                                ' because the bitmap is reused. The white background
                                                ' is copied as well, so the whole 50×200 target
                                                ' rectangle is painted white.
                                                gPen.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                ' The glyph is drawn 7 pixels left of the bitmap
                                                ' edge (4 for the closing marks). This offset,
                                                ' together with the target x of +5 or +3, sets where
                                                ' the bracket lands.
                                                gPen.DrawString("(", fnt, Brushes.Black, -7, 0)
                                                g.DrawImage(bitPen, xx + xl + 5, yy - 12, 50, 200)
                                                xl = xl + 11
                                                l = l + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then '　（“大”の部分を表わす
                                                    gPen.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    gPen.DrawString(")", fnt, Brushes.Black, -4, 0)
                                                    g.DrawImage(bitPen, xx + xl + 3, yy - 12, 50, 200)
                                                    ' Closing brackets advance 12 pixels (14 - 5 + 3);
                                                    ' opening brackets advance 11.
                                                    xl = xl + 14 - 5 + 3
                                                    l = l + 1
                                                Else
                                                    If Strings.Left(st, 1) = "Ú" Then '　（“大”の部分を表わす
                                                        gPen.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                        gPen.DrawString("{", fnt, Brushes.Black, -7, 0)
                                                        g.DrawImage(bitPen, xx + xl + 5, yy - 12, 50, 200)
                                                        xl = xl + 11
                                                        l = l + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then '　（“大”の部分を表わす
                                                            gPen.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                            gPen.DrawString("}", fnt, Brushes.Black, -4, 0)
                                                            g.DrawImage(bitPen, xx + xl + 3, yy - 12, 50, 200)
                                                            xl = xl + 14 - 5 + 3
                                                            l = l + 1
                                                        Else
                                                            ' &...& draws a square root: a √ in fnt, then the
                                                            ' content one character at a time, then an overline
                                                            ' from just after the √ to the end of the content.
                                                            ' The segment is cut out and padded the same way as
                                                            ' in the $ case, so a missing closing & makes
                                                            ' Strings.Left throw.
                                                            If Strings.Left(st, 1) = "&" Then 'ルート
                                                                st = st.Remove(0, 1) & "   "
                                                                cn = st.IndexOf("&")
                                                                s = Strings.Left(st, cn)
                                                                Dim sa1 As String = ""
                                                                For swk As Integer = 1 To s.Length + 2
                                                                    sa1 += " "
                                                                Next
                                                                st = st.Remove(0, cn) & sa1
                                                                g.DrawString("√", fnt, Brushes.Black, xx + xl + 3, yy)
                                                                xl = xl + 22
                                                                ' xsai records where the content starts, so the
                                                                ' overline can begin there.
                                                                xsai = xl
                                                                ' s loses its first character at the end of every
                                                                ' inner pass, so Strings.Left(s, 1) is always the
                                                                ' character currently being placed.
                                                                For ii As Integer = 1 To s.Length
                                                                    If Strings.Left(s, 1) >= "a" And Strings.Left(s, i) < "{" Then
                                                                        g.DrawString(Strings.Left(s, 1), fntcc, Brushes.Black, xx + xl, yy - 6 + 2)
                                                                        If Strings.Left(s, 1) = "m" Or Strings.Left(s, 1) = "w" Then
                                                                            xl = xl + 22
                                                                        Else
                                                                            xl = xl + 15
                                                                        End If
                                                                        l = l + 1
                                                                    Else

                                                                        ' Inside a root, ^ gives a small 2 on the baseline,
                                                                        ' 12 pixels wide.
                                                                        If Strings.Left(s, 1) = "^" Then '右上2
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + xl + 3, yy)
                                                                            xl = xl + 12
                                                                            l = l + 1
                                                                        Else
                                                                            g.DrawString(Strings.Left(s, 1), fnt, Brushes.Black, xx + xl, yy)
                                                                            ' In code order, ( ) * + comma - . / and the digits
                                                                            ' fall in this range and take 14 pixels; any other
                                                                            ' character, such as a wide one, takes 28.
                                                                            If Strings.Left(s, 1) >= "(" And Strings.Left(s, i) < ":" Then
                                                                                xl = xl + 14
                                                                                l = l + 1
                                                                            Else
                                                                                xl = xl + 28
                                                                                l = l + 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    ' Consumes the character just placed, so the next
                                                                    ' inner pass sees the following one.
                                                                    s = s.Remove(0, 1)
                                                                Next
                                                                ' Draws the overline 1 pixel below the baseline y,
                                                                ' spanning the content width measured above. For
                                                                ' &2x&, it starts 22 pixels after the √ and runs 29
                                                                ' pixels: 14 for 2 and 15 for x.
                                                                g.DrawLine(pen1b, xx + xsai, yy + 1, xx + xl, yy + 1)

                                                            Else
                                                                ' @...@ draws plain-font text at 16 pixels per
                                                                ' character, cut and padded the same way as $.
                                                                ' Example: @12@ advances xl by 32 and l by 2.
                                                                If Strings.Left(st, 1) = "@" Then '半角文字
                                                                    st = st.Remove(0, 1) & "   "
                                                                    cn = st.IndexOf("@")
                                                                    s = Strings.Left(st, cn)
                                                                    Dim sa1 As String = ""
                                                                    For swk As Integer = 1 To s.Length + 2
                                                                        sa1 += " "
                                                                    Next
                                                                    st = st.Remove(0, cn) & sa1
                                                                    g.DrawString(s, fnt, Brushes.Black, xx + xl + 3, yy)
                                                                    xl = xl + s.Length * 16
                                                                    l = l + s.Length
                                                                Else
                                                                    ' ¢...¢ draws the text with an arc over it, then
                                                                    ' advances the same way as @, at 16 pixels per
                                                                    ' character.
                                                                    If Strings.Left(st, 1) = "¢" Then '上網付＿
                                                                        st = st.Remove(0, 1) & "   "
                                                                        cn = st.IndexOf("¢")
                                                                        s = Strings.Left(st, cn)
                                                                        Dim sa1 As String = ""
                                                                        For swk As Integer = 1 To s.Length + 2
                                                                            sa1 += " "
                                                                        Next
                                                                        st = st.Remove(0, cn) & sa1
                                                                        g.DrawString(s, fnt, Brushes.Black, xx + xl + 3, yy)
                                                                        If s.Length = 2 Then
                                                                            ' The arc is the upper part of a flat ellipse 10
                                                                            ' pixels tall. Starting at 185 degrees and sweeping
                                                                            ' 170 degrees clockwise, it passes over the top and
                                                                            ' stops just short of either side. Two characters
                                                                            ' get an ellipse 24 pixels wide; any other length
                                                                            ' gets 36.
                                                                            g.DrawArc(pen1b, xx + xl + 8, yy - 2, 16 + 8, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, xx + xl + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If
                                                                        xl = xl + s.Length * 16
                                                                        l = l + s.Length
                                                                    Else
                                                                        ' Æ forms ± by stacking a + 2 pixels above the
                                                                        ' baseline and a - 8 pixels below it; the pair takes
                                                                        ' 17 pixels.
                                                                        If Strings.Left(st, 1) = "Æ" Then '±にプラスマイナス
                                                                            g.DrawString("+", fnt, Brushes.Black, xx + xl + 3, yy - 2)
                                                                            g.DrawString("-", fnt, Brushes.Black, xx + xl + 3, yy + 8)
                                                                            xl = xl + 17
                                                                            l = l + 1
                                                                        Else
                                                                            ' Outside a fraction or root, ^ gives a small 2 on
                                                                            ' the baseline, while Ò raises it.
                                                                            If Strings.Left(st, 1) = "^" Then '右上数字
                                                                                g.DrawString("2", fntt, Brushes.Black, xx + xl + 3, yy)
                                                                                xl = xl + 12
                                                                                l = l + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then '右上2
                                                                                    g.DrawString("2", fntt, Brushes.Black, xx + xl + 3, yy - 12)
                                                                                    xl = xl + 12
                                                                                    l = l + 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then '右上3
                                                                                        g.DrawString("3", fntt, Brushes.Black, xx + xl + 3, yy - 12)
                                                                                        xl = xl + 12
                                                                                        l = l + 1
                                                                                    Else
                                                                                        ' #num/den# draws a fraction. The numerator runs up
                                                                                        ' to the first /, and the denominator up to the next
                                                                                        ' #. A numerator of exactly 0 draws just 0, and a
                                                                                        ' denominator of exactly 1 draws just the numerator.
                                                                                        ' Otherwise the shorter part is shifted 7 pixels per
                                                                                        ' character of length difference to centre it, and a
                                                                                        ' bar is drawn between the two parts.
                                                                                        If Strings.Left(st, 1) = "#" Then '割り算の分子、分数　#1/2#
                                                                                            ' Each cut is followed by a run of spaces, so st
                                                                                            ' stays long enough for the fixed pass count. A
                                                                                            ' missing / or closing # gives IndexOf -1, and
                                                                                            ' Strings.Left then throws.
                                                                                            st = st.Remove(0, 1) & "  "
                                                                                            cn = st.IndexOf("/")
                                                                                            s1 = Strings.Left(st, cn)
                                                                                            ' Removes the numerator and the slash together (cn +
                                                                                            ' 1), which leaves the denominator at the front.
                                                                                            st = st.Remove(0, cn + 1) & "                   　  "
                                                                                            cn = st.IndexOf("#")
                                                                                            s2 = Strings.Left(st, cn)
                                                                                            ' Leaves the closing # at the front for the removal
                                                                                            ' at the end of the pass.
                                                                                            st = st.Remove(0, cn) & "                    　 "
                                                                                            ' Leaves 2 pixels of space before any fraction
                                                                                            ' output.
                                                                                            xl = xl + 2
                                                                                            ' The test is an exact string match, so 00 or 0.0 go
                                                                                            ' through the general path instead.
                                                                                            If s1 = "0" Then
                                                                                                g.DrawString("0", fnt, Brushes.Black, xx + xl, yy)
                                                                                                xl = xl + 15
                                                                                                l = l + 1
                                                                                            Else

                                                                                                ' Denominator 1: the numerator is drawn on the
                                                                                                ' baseline as plain text at 15 pixels per character,
                                                                                                ' and s2 is not drawn at all.
                                                                                                If s2 = "1" Then
                                                                                                    g.DrawString(s1, fnt, Brushes.Black, xx + xl, yy)
                                                                                                    xl = xl + s1.Length * 15
                                                                                                    l = l + s1.ToString.Length
                                                                                                Else


                                                                                                    ' Longer denominator: the numerator gets the
                                                                                                    ' centring shift n1, and the bar width is based on
                                                                                                    ' the denominator's length.
                                                                                                    If s1.ToString.Length < s2.ToString.Length Then
                                                                                                        ' Example: 1 over 2x+1 gives n1 = (4 - 1) * 7 = 21,
                                                                                                        ' which is half of three 14-pixel cells.
                                                                                                        n1 = (s2.ToString.Length - s1.ToString.Length) * 7
                                                                                                        ' ystr holds the running x position of the
                                                                                                        ' numerator, starting 5 pixels into the fraction.
                                                                                                        ystr = xx + xl + 5
                                                                                                        ' Per-fraction root state: xxx becomes 6 once a √ is
                                                                                                        ' seen, nt records a position next to a + or - that
                                                                                                        ' follows the √, and n2 is set to 2 when a root is
                                                                                                        ' present.
                                                                                                        xxx = 0
                                                                                                        xx2 = 0
                                                                                                        nt2 = 0
                                                                                                        n2 = 0
                                                                                                        nt = 0
                                                                                                        For i3 As Integer = 0 To s1.Length - 1
                                                                                                            ' A √ in the numerator takes 17 pixels. xxx1, the x
                                                                                                            ' just after the √, marks where its overline begins.
                                                                                                            If s1.Substring(i3, 1) = "√" Then
                                                                                                                g.DrawString("√", fnt, Brushes.Black, ystr + n1, yy - 12)
                                                                                                                xx2 = ystr + 15 + 5
                                                                                                                ystr = ystr + 15 + 2
                                                                                                                xxx = 6
                                                                                                                n2 = 2
                                                                                                                xxx1 = ystr
                                                                                                                ' cnt3 counts the characters from the first √ to the
                                                                                                                ' end of the numerator, with √ included. The
                                                                                                                ' fallback overline length is 15 * cnt3 - 7, so √3
                                                                                                                ' gives cnt3 = 2 and a 23-pixel line.
                                                                                                                cnt3 = s1.Length - s1.IndexOf("√")
                                                                                                            Else
                                                                                                                If s1.Substring(i3, 1) = "Æ" Then '±にプラスマイナス
                                                                                                                    g.DrawString("+", fnt, Brushes.Black, ystr + n1, yy - 14)
                                                                                                                    g.DrawString("-", fnt, Brushes.Black, ystr + n1, yy - 4)
                                                                                                                    ystr = ystr + 14
                                                                                                                Else
                                                                                                                    ' ^ in a numerator becomes a small raised 2, only 10
                                                                                                                    ' pixels wide.
                                                                                                                    If s1.Substring(i3, 1) = "^" Then
                                                                                                                        g.DrawString("2", fntt, Brushes.Black, ystr + n1 + 4, yy - 12)
                                                                                                                        ystr = ystr + 10
                                                                                                                    Else
                                                                                                                        ' Lowercase letters in a numerator use fntcc and sit
                                                                                                                        ' 3 pixels higher than other characters (yy - 15
                                                                                                                        ' against yy - 12).
                                                                                                                        If s1.Substring(i3, 1) >= "a" And s1.Substring(i3, 1) <= "z" Then
                                                                                                                            g.DrawString(s1.Substring(i3, 1), fntcc, Brushes.Black, ystr + n1, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g.DrawString(s1.Substring(i3, 1), fnt, Brushes.Black, ystr + n1, yy - 12)
                                                                                                                        End If
                                                                                                                        ystr = ystr + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            ' After a √, a + or - marks where the root ends. nt
                                                                                                            ' is set to 5 pixels past the sign's left edge,
                                                                                                            ' because ystr has already moved 14 past it. A later
                                                                                                            ' sign overwrites nt, so the last sign wins.
                                                                                                            If xxx = 6 Then
                                                                                                                If s1.Substring(i3, 1) = "+" Or s1.Substring(i3, 1) = "-" Then
                                                                                                                    nt = ystr + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The overline is drawn only when √ appears anywhere
                                                                                                        ' in the numerator, including the first character.
                                                                                                        ' It stops at a sign that followed the root, if any.
                                                                                                        If s1.IndexOf("√") >= 0 Then
                                                                                                            g.DrawLine(pen1b, xxx1 + n1, yy - 11, If(nt > 0, nt + n1, xxx1 + n1 + (15 * cnt3) - 7), yy - 11)

                                                                                                        End If
                                                                                                        ' Denominator characters are placed 15 pixels apart
                                                                                                        ' from 5 pixels into the fraction, with no centring
                                                                                                        ' shift, since the denominator is the longer part.
                                                                                                        ' Plain characters sit at yy + 11, lowercase letters
                                                                                                        ' at yy + 8, and ^ becomes a small 2 at yy + 13.
                                                                                                        For i2 As Integer = 0 To s2.Length - 1
                                                                                                            If s2.Substring(i2, 1) >= "a" And s2.Substring(i2, 1) <= "z" Then
                                                                                                                g.DrawString(s2.Substring(i2, 1), fntcc, Brushes.Black, xx + xl + 5 + (15 * i2), 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If s2.Substring(i2, 1) = "^" Then
                                                                                                                    g.DrawString("2", fntt, Brushes.Black, xx + xl + 5 + (15 * i2), 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    ' ß and á draw a √ at yy + 15 and set flg, which
                                                                                                                    ' lowers the remaining plain characters to match it.
                                                                                                                    If s2.Substring(i2, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fnt, Brushes.Black, xx + xl + 5 + (15 * i2), 23 + yy - 8)
                                                                                                                        flg = True
                                                                                                                        ' The short overline starts 25 pixels right of where
                                                                                                                        ' the √ was drawn, at y = yy + 16. It is 10 pixels
                                                                                                                        ' long for ß and 25 for á.
                                                                                                                        g.DrawLine(pen1b, xx + xl + 15 + (15 * (i2 + 1)), 25 + yy - 9, xx + xl + 15 + (15 * (i2 + 1)) + 10, 25 + yy - 9)

                                                                                                                    Else
                                                                                                                        If s2.Substring(i2, 1) = "á" Then
                                                                                                                            g.DrawString("√", fnt, Brushes.Black, xx + xl + 5 + (15 * i2), 23 + yy - 8)
                                                                                                                            flg = True
                                                                                                                            g.DrawLine(pen1b, xx + xl + 15 + (15 * (i2 + 1)), 25 + yy - 9, xx + xl + 15 + (15 * (i2 + 1)) + 25, 25 + yy - 9)

                                                                                                                        Else
                                                                                                                            ' Plain denominator characters drop 4 pixels while
                                                                                                                            ' flg is set, whether a Þ set it earlier or a ß or á
                                                                                                                            ' in this denominator did.
                                                                                                                            If Not flg Then
                                                                                                                                g.DrawString(s2.Substring(i2, 1), fnt, Brushes.Black, xx + xl + 5 + (15 * i2), 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(s2.Substring(i2, 1), fnt, Brushes.Black, xx + xl + 5 + (15 * i2), 23 + yy - 8)
                                                                                                                            End If

                                                                                                                        End If

                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' Bar length comes from the denominator: 13 pixels
                                                                                                        ' per character plus 5. For 2x+1, nl = 57, the bar
                                                                                                        ' runs from xl + 5 to xl + 70 at y = yy + 13, xl
                                                                                                        ' advances 69, and l grows by 5.
                                                                                                        nl = (s2.ToString.Length * 13) + 5
                                                                                                        g.DrawLine(pen1b, xx + xl + 5, 25 + yy - 12, xx + xl + nl + 13, 25 + yy - 12)
                                                                                                        xl = xl + nl + 7 + 5
                                                                                                        l = l + s2.ToString.Length + 1
                                                                                                    Else
                                                                                                        ' Numerator at least as long: the denominator takes
                                                                                                        ' the shift n1, and the numerator starts flush at
                                                                                                        ' ystr.
                                                                                                        n1 = (s1.ToString.Length - s2.ToString.Length) * 7
                                                                                                        ystr = xx + xl + 5
                                                                                                        xxx = 0
                                                                                                        xx2 = 0
                                                                                                        nt2 = 0
                                                                                                        n2 = 0
                                                                                                        nt = 0
                                                                                                        For i3 As Integer = 0 To s1.Length - 1

                                                                                                            ' In this branch, the overline start is kept in xx2:
                                                                                                            ' 20 pixels after the √'s x, and 3 pixels past where
                                                                                                            ' the next character is drawn.
                                                                                                            If s1.Substring(i3, 1) = "√" Then
                                                                                                                g.DrawString("√", fnt, Brushes.Black, ystr, yy - 12)
                                                                                                                xx2 = ystr + 15 + 5
                                                                                                                ystr = ystr + 15 + 2
                                                                                                                xxx = 6
                                                                                                                ' A root is present, so the denominator is moved a
                                                                                                                ' further 2 pixels to the right.
                                                                                                                n2 = 2
                                                                                                            Else
                                                                                                                If s1.Substring(i3, 1) = "Æ" Then '±にプラスマイナス
                                                                                                                    g.DrawString("+", fnt, Brushes.Black, ystr, yy - 14)
                                                                                                                    g.DrawString("-", fnt, Brushes.Black, ystr, yy - 4)
                                                                                                                    ystr = ystr + 14
                                                                                                                Else
                                                                                                                    If s1.Substring(i3, 1) = "^" Then
                                                                                                                        g.DrawString("2", fntt, Brushes.Black, ystr + 4, yy - 12)
                                                                                                                        ystr = ystr + 10
                                                                                                                    Else
                                                                                                                        If s1.Substring(i3, 1) >= "a" And s1.Substring(i3, 1) <= "z" Then
                                                                                                                            g.DrawString(s1.Substring(i3, 1), fntcc, Brushes.Black, ystr, yy - 12 - 5)
                                                                                                                        Else
                                                                                                                            g.DrawString(s1.Substring(i3, 1), fnt, Brushes.Black, ystr, yy - 12)
                                                                                                                        End If
                                                                                                                        ystr = ystr + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                            ' Records the last + or - after the √, in the same
                                                                                                            ' way as the branch above, so the overline can stop
                                                                                                            ' there.
                                                                                                            If xxx = 6 Then
                                                                                                                If s1.Substring(i3, 1) = "+" Or s1.Substring(i3, 1) = "-" Then
                                                                                                                    nt = ystr + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' When there is a root, the overline ends at nt if a
                                                                                                        ' sign followed the √; otherwise it ends 5 pixels
                                                                                                        ' past the numerator's end (nt2). nt comes from an
                                                                                                        ' earlier ystr, so it lies left of nt2 whenever it
                                                                                                        ' is set.
                                                                                                        If xxx = 6 Then
                                                                                                            nt2 = ystr + 5
                                                                                                            If nt2 > nt And nt > 0 Then
                                                                                                                g.DrawLine(pen1b, xx2, yy - 11, nt, yy - 11)
                                                                                                            Else
                                                                                                                g.DrawLine(pen1b, xx2, yy - 11, nt2, yy - 11)
                                                                                                            End If
                                                                                                        End If
                                                                                                        ' Denominator characters are shifted by n1 for
                                                                                                        ' centring and n2 for the root, and are otherwise
                                                                                                        ' placed as in the branch above.
                                                                                                        For i2 As Integer = 0 To s2.Length - 1
                                                                                                            If s2.Substring(i2, 1) >= "a" And s2.Substring(i2, 1) <= "z" Then
                                                                                                                g.DrawString(s2.Substring(i2, 1), fntcc, Brushes.Black, xx + xl + 5 + n1 + n2 + (15 * i2), 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If s2.Substring(i2, 1) = "^" Then
                                                                                                                    g.DrawString("2", fntt, Brushes.Black, xx + xl + 5 + n1 + n2 + (15 * i2), 23 + yy - 12 + 2)
                                                                                                                Else

                                                                                                                    If s2.Substring(i2, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fnt, Brushes.Black, xx + xl + 5 + n1 + n2 + (15 * i2), 23 + yy - 8)
                                                                                                                        flg = True
                                                                                                                        g.DrawLine(pen1b, xx + xl + 15 + n1 + n2 + (15 * (i2 + 1)), 25 + yy - 9, xx + xl + 15 + n1 + n2 + (15 * (i2 + 1)) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If s2.Substring(i2, 1) = "á" Then
                                                                                                                            g.DrawString("√", fnt, Brushes.Black, xx + xl + 5 + n1 + n2 + (15 * i2), 23 + yy - 8)
                                                                                                                            flg = True
                                                                                                                            g.DrawLine(pen1b, xx + xl + 15 + n1 + n2 + (15 * (i2 + 1)), 25 + yy - 9, xx + xl + 15 + n1 + n2 + (15 * (i2 + 1)) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If Not flg Then
                                                                                                                                g.DrawString(s2.Substring(i2, 1), fnt, Brushes.Black, xx + xl + 5 + n1 + n2 + (15 * i2), 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(s2.Substring(i2, 1), fnt, Brushes.Black, xx + xl + 5 + n1 + n2 + (15 * i2), 23 + yy - 8)
                                                                                                                            End If

                                                                                                                        End If

                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        ' Bar length comes from the numerator: 14 pixels per
                                                                                                        ' character plus 5, plus 6 more (xxx) when there is
                                                                                                        ' a root. Example: 3x+1 over 2 gives n1 = 21 and nl
                                                                                                        ' = 61; with no root, the bar runs from xl + 5 to xl
                                                                                                        ' + 68 and xl advances 68.
                                                                                                        nl = (s1.ToString.Length * 14) + 5
                                                                                                        g.DrawLine(pen1b, xx + xl + 5, 25 + yy - 12, xx + xl + nl + 7 + xxx, 25 + yy - 12)
                                                                                                        xl = xl + nl + 7 + 5 + xxx - 5
                                                                                                        l = l + s1.ToString.Length + 1
                                                                                                    End If
                                                                                                End If
                                                                                            End If

                                                                                        Else


                                                                                            ' Any other character is drawn on the baseline with
                                                                                            ' fnt. When LenB of it equals its length, it counts
                                                                                            ' as one unit and takes 14 pixels. Otherwise it
                                                                                            ' counts as two units and takes 28 pixels, except °
                                                                                            ' which takes only 12.
                                                                                            g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + xl, yy)
                                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                xl = xl + 14
                                                                                                l = l + 1
                                                                                            Else
                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    xl = xl + 12
                                                                                                Else
                                                                                                    xl = xl + 28
                                                                                                End If

                                                                                                l = l + 2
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

            ' Wrap test, run after every pass. With su = 20, a row ends once l reaches 40 units or
            ' xl passes 540 pixels. The test uses the position after the item just drawn, so a row
            ' can run past the pixel limit by one item.
            If l >= su * 2 Or xl > 27 * su Then
                ' The current character is still at position 1 of st, so position 2 holds the next
                ' one. If it is a full- or half-width stop or comma, it is drawn at the end of
                ' this row instead of starting the next row.
                If (Mid$(st, 2, 1) = "。") Or (Mid$(st, 2, 1) = "，") Or (Mid$(st, 2, 1) = ",") Or (Mid$(st, 2, 1) = "｡") Then
                    g.DrawString(Mid$(st, 2, 1), fnt, Brushes.Black, xx + xl, yy)
                    ' Adding a space before dropping the current character keeps st in step with
                    ' the remaining passes. The removal at the end of the pass then drops the
                    ' punctuation itself.
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                n3 = xl
                l = 0
                ' Moves to the next row, 40 pixels down, and resets the offset and the unit count.
                yy = yy + yl
                xl = 0
            End If
            ' Drops the item handled in this pass: a plain character, a segment's closing mark, or
            ' the punctuation pulled onto the row above.
            st = st.Remove(0, 1)
        Next
        ' The scratch bitmap and its Graphics are released only here and on the empty-string exit.
        gPen.Dispose()
        bitPen.Dispose()

    End Sub


End Class
