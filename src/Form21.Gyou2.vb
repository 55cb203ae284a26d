Partial Public Class Form21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws st starting at pixel position (xx, yy) and wraps it so that a line holds about su wide
    ''' characters. All parameters are ByVal, so shifting yy and cutting st down only change this
    ''' call's copies. The markers are tested in a fixed order against the first character of st,
    ''' and the first match wins.
    ''' </summary>
    Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' Pixel offset from xx where the next glyph goes on the current line. Every branch adds
        ' its own fixed width, and the wrap check resets it to 0.
        Dim point As Integer '選択した位置
        ' Reused inside a fraction: it becomes 6 when the numerator holds a √, which widens the
        ' fraction bar and the advance by 6 pixels.
        Dim temp As Integer  'テンポラリ
        '-------------------------------------------------開平期用
        Dim s As Integer
        ' Numerator of a #…/…# fraction: the text before the slash.
        Dim kk1 As String    '開平期のカッコ
        ' Denominator of the fraction: the text after the slash, up to the closing #.
        Dim kk2 As String    '開平期のカッコ
        ' Running x pixel of the next numerator glyph while a fraction is being drawn.
        Dim d As Integer
        ' Index of a closing marker while a segment is cut out of st. In the second fraction
        ' branch it is reused as the right end of the numerator overline.
        Dim tt As Integer
        ' Fraction bar width in pixels, sized from whichever of numerator or denominator is used
        ' by the branch taken.
        Dim y As Integer
        ' When True, plain denominator characters are drawn 4 pixels lower, level with a √ drawn
        ' there. Þ or ß/á inside a denominator set it, and only Ý clears it, so it carries over
        ' from one fraction to the next within a call.
        Dim vatu As Boolean
        ' Start x of the numerator overline, and the count of characters from the √ to the
        ' numerator's end (the √ included). Used only when the denominator is the longer part.
        Dim xx1, xx2 As Integer
        '-------------------------------------------------------
        Dim b As Integer

        '---------------------------------------------------開平期用
        Dim da, si As Integer
        ' Content cut out of st between a pair of segment markers ($, &, @ or ¢).
        Dim daw As String
        ' Run of spaces, two longer than daw, appended to st after a segment is cut out.
        Dim si2 As String
        ' Loop counter. In a fraction it is also the centering shift: 7 pixels for each character
        ' the shorter part lacks.
        Dim q As Integer
        ' Start offset of a radicand, where the √ overline begins. In the second fraction branch
        ' it is 2 when the numerator holds a √, which moves the denominator 2 pixels right.
        Dim qq As Integer
        ' Scratch 50×100 bitmap. A single bracket glyph is drawn into it and then stretched onto g
        ' at twice the height.
        Dim imgA As New Bitmap(50, 100)
        ' Drawing surface for imgA. Both objects are disposed on each of the method's two exits.
        Dim gr As Graphics = Graphics.FromImage(imgA)

        '----------------------------------------------------------------------
        If st = "" Then
            ' gr and imgA already exist at this point, so the empty-string exit must release them
            ' too.
            gr.Dispose()
            imgA.Dispose()
            Exit Sub
        End If

        ' Lowered-denominator mode starts off for each call.
        vatu = False

        ' Moves the baseline down 12 pixels so that raised parts drawn at yy - 12 land on the
        ' caller's y. Example: called with yy = 100, ordinary text goes at 112, Ò exponents and
        ' numerators at 100, denominators at 123 and the fraction bar at 125.
        yy = 12 + yy
        point = 0

        ' b counts width units on the current line: 1 for a narrow character, 2 for a wide one in
        ' the default branch, and the content length for segments. Together with point it decides
        ' when to wrap.
        b = 0
        ' The upper bound is read once, from the starting length. Each pass works on the first
        ' character of st and removes it at the end. This is why branches that consume several
        ' characters at once must pad st to survive the remaining passes.
        For x = 1 To st.Length

            ' Þ and Ý only switch vatu. They draw nothing and advance nothing. GoTo ry still sends
            ' them through the wrap check and the removal at the end of the pass.
            If Strings.Left(st, 1) = "Þ" Then     '変換記号
                vatu = True
                GoTo ry
            End If
            If Strings.Left(st, 1) = "Ý" Then     '変換記号
                vatu = False
                GoTo ry
            End If

            '-------------------------------------------------表示
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, x) < "{" Then

                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + point, (yy - 6) + 2)    'ｘ座標とｙ座標はピクセル

                ' m and w take 22 pixels and other letters take 15. Each counts as one width unit.
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    point = point + 22
                Else
                    point = point + 15
                End If
                b = b + 1
            Else
                ' $text$ segment: the text is drawn as one string in fnti and advances 32 pixels
                ' and one unit per character.
                If Strings.Left(st, 1) = "$" Then        'けしかす
                    st = st.Remove(0, 1)
                    ' Padding goes on before the search so that st still has characters left when
                    ' the segment sits at the very end of the string.
                    st = st & "   "
                    ' Example: st = "$ab$c" becomes "ab$c   ", so tt = 2 and daw = "ab". Four
                    ' spaces are added, and st ends as "$c" plus padding. A missing closing $
                    ' gives tt = -1, and Strings.Left then raises an exception.
                    tt = st.IndexOf("$")
                    daw = Strings.Left(st, tt)
                    si2 = ""
                    For q = 1 To daw.Length + 2
                        si2 = si2 & " "
                    Next
                    ' Cutting daw leaves the closing $ at the front, to be removed at the end of
                    ' this pass. The appended spaces make up for the characters cut, so st does
                    ' not run out before the fixed loop count ends.
                    st = st.Remove(0, tt)
                    st = st + si2
                    g.DrawString(daw, fnti, Brushes.Black, xx + point + 3, yy)    'ｘ座標とｙ座標はピクセル
                    ' Example: daw = "ab" moves point by 64 and b by 2.
                    point = point + daw.Length * 32
                    b = b + daw.Length
                Else


                    ' Ò draws a 2 and Ó draws a 3 in fntt at yy - 12, the caller's original y,
                    ' which raises them above the text. Each takes 12 pixels and one unit.
                    If Strings.Left(st, 1) = "Ò" Then          '2平期 平
                        g.DrawString("2", fntt, Brushes.Black, xx + point + 3, (yy - 12))
                        point = point + 12
                        b = b + 1
                    Else
                        If Strings.Left(st, 1) = "Ó" Then         '２立期 平
                            g.DrawString("3", fntt, Brushes.Black, xx + point + 3, (yy - 12))
                            point = point + 12
                            b = b + 1
                        Else
                            ' ~ and ¡ draw 3 and 4 in fntt at the text's own y rather than raised.
                            ' Each takes 12 pixels and one unit.
                            If Strings.Left(st, 1) = "~" Then            '２立期 昇
                                g.DrawString("3", fntt, Brushes.Black, xx + point + 3, (yy))
                                point = point + 12
                                b = b + 1

                            Else
                                If Strings.Left(st, 1) = "¡" Then             '４乗期
                                    g.DrawString("4", fntt, Brushes.Black, xx + point + 3, (yy))
                                    point = point + 12
                                    b = b + 1
                                Else
                                    ' Tall brackets Í Ì Ú Ù: the glyph is drawn into imgA, and
                                    ' DrawImage stretches the 50×100 bitmap to 50×200, doubling
                                    ' its height. The white background is copied too, so anything
                                    ' already drawn inside that box is covered, while glyphs drawn
                                    ' later land on top.
                                    If Strings.Left(st, 1) = "Í" Then

                                        ' imgA is reused for every bracket in the string, so it is
                                        ' cleared to white first to keep the previous glyph from
                                        ' showing.
                                        gr.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        ' Opening brackets are drawn into the bitmap at x = -7 and
                                        ' placed 5 pixels right of point. Closing ones use -4 and
                                        ' 3 pixels. These pairs set where the glyph sits in its
                                        ' slot.
                                        gr.DrawString("(", fnt, Brushes.Black, -7, 0) '書く文字の指定「(」
                                        g.DrawImage(imgA, xx + point + 5, yy - 12, 50, 200)   'コピー先図
                                        ' Opening brackets advance 11 pixels. Closing ones advance
                                        ' 14 - 5 + 3 = 12.
                                        point = point + 11
                                        b = b + 1
                                    Else
                                        If Strings.Left(st, 1) = "Ì" Then

                                            gr.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            gr.DrawString(")", fnt, Brushes.Black, -4, 0) '書く文字の指定「)」
                                            g.DrawImage(imgA, xx + point + 3, yy - 12, 50, 200)   'コピー先図
                                            point = point + 14 - 5 + 3
                                            b = b + 1
                                        Else
                                            If Strings.Left(st, 1) = "Ú" Then

                                                gr.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                gr.DrawString("{", fnt, Brushes.Black, -7, 0) '書く文字の指定「{」
                                                g.DrawImage(imgA, xx + point + 5, yy - 12, 50, 200)   'コピー先図
                                                point = point + 11
                                                b = b + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ù" Then

                                                    gr.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    gr.DrawString("}", fnt, Brushes.Black, -4, 0) '書く文字の指定「}」
                                                    g.DrawImage(imgA, xx + point + 3, yy - 12, 50, 200)   'コピー先図
                                                    point = point + 14 - 5 + 3
                                                    b = b + 1
                                                Else
                                                    ' &radicand& square root: draws √, then the radicand
                                                    ' character by character, then an overline at yy + 1
                                                    ' from the radicand's start to its end. st is cut
                                                    ' and padded the same way as for the $ segment.
                                                    If Strings.Left(st, 1) = "&" Then                            'ルート
                                                        st = st.Remove(0, 1)
                                                        st = st & "   "
                                                        tt = st.IndexOf("&")
                                                        daw = Strings.Left(st, tt)
                                                        si2 = ""
                                                        For q = 1 To daw.Length + 2
                                                            si2 = si2 & " "
                                                        Next
                                                        st = st.Remove(0, tt)
                                                        st = st + si2
                                                        g.DrawString("√", fnt, Brushes.Black, xx + point + 3, yy) 'ｘ座標とｙ座標はピクセル
                                                        ' The √ advances 22 pixels but adds no width units.
                                                        ' Only the radicand characters count toward b.
                                                        point = point + 22
                                                        ' qq keeps the offset where the radicand begins, and
                                                        ' the overline starts there.
                                                        qq = point

                                                        ' Each pass draws the first character of daw and
                                                        ' then removes it, so daw is empty once the loop
                                                        ' ends.
                                                        For q = 1 To daw.Length
                                                            If Strings.Left(daw, 1) >= "a" And Strings.Left(daw, x) < "{" Then

                                                                g.DrawString(Strings.Left(daw, 1), fntcc, Brushes.Black, xx + point, (yy - 6) + 2)    'ｘ座標とｙ座標はピクセル

                                                                If Strings.Left(daw, 1) = "m" Or Strings.Left(daw, 1) = "w" Then
                                                                    point = point + 22
                                                                Else
                                                                    point = point + 15
                                                                End If
                                                                b = b + 1
                                                            Else
                                                                ' ^ inside the radicand draws a 2 exponent in fntt
                                                                ' at the baseline, taking 12 pixels.
                                                                If Strings.Left(daw, 1) = "^" Then              '二乗期
                                                                    g.DrawString("2", fntt, Brushes.Black, xx + point + 3, (yy))
                                                                    point = point + 12
                                                                    b = b + 1
                                                                Else
                                                                    ' Characters that are neither letters nor ^ are
                                                                    ' drawn in fnt at the baseline.
                                                                    g.DrawString(Strings.Left(daw, 1), fnt, Brushes.Black, xx + point, yy)

                                                                    ' When the range test starting at "(" passes, the
                                                                    ' character advances 14 pixels; otherwise it
                                                                    ' advances 28. Both count one unit, unlike the main
                                                                    ' text, where wide characters count two.
                                                                    If Strings.Left(daw, 1) >= "(" And Strings.Left(daw, x) < ":" Then
                                                                        point = point + 14
                                                                        b = b + 1
                                                                    Else
                                                                        point = point + 28
                                                                        b = b + 1
                                                                    End If

                                                                End If
                                                            End If
                                                            ' Removing the drawn character brings the next one
                                                            ' to the front of daw.
                                                            daw = daw.Remove(0, 1)
                                                        Next
                                                        ' Example: with point = 30 before the root, the √
                                                        ' moves point to 52 and qq = 52. Radicand "2" adds
                                                        ' 14, so the overline runs from xx + 52 to xx + 66.
                                                        g.DrawLine(pen1b, xx + qq, yy + 1, xx + point, yy + 1)

                                                    Else
                                                        ' @text@ segment: drawn as one string in fnt at 16
                                                        ' pixels and one unit per character. st is cut and
                                                        ' padded as for the $ segment.
                                                        If Strings.Left(st, 1) = "@" Then              '文字
                                                            st = st.Remove(0, 1)
                                                            st = st & "   "
                                                            tt = st.IndexOf("@")
                                                            daw = Strings.Left(st, tt)
                                                            si2 = ""
                                                            For q = 1 To daw.Length + 2
                                                                si2 = si2 & " "
                                                            Next
                                                            st = st.Remove(0, tt)
                                                            st = st + si2
                                                            g.DrawString(daw, fnt, Brushes.Black, xx + point + 3, yy)    'ｘ座標とｙ座標はピクセル
                                                            point = point + daw.Length * 16
                                                            b = b + daw.Length
                                                        Else
                                                            ' ¢text¢ fill-in: the text is drawn as in the @
                                                            ' segment, plus an arc from 185° sweeping 170°
                                                            ' clockwise. With screen y pointing down, that is
                                                            ' the upper half of an ellipse whose 10-pixel-high
                                                            ' box starts 2 pixels above the text's y.
                                                            If Strings.Left(st, 1) = "¢" Then              '埋めること
                                                                st = st.Remove(0, 1)
                                                                st = st & "   "
                                                                tt = st.IndexOf("¢")
                                                                daw = Strings.Left(st, tt)
                                                                si2 = ""
                                                                For q = 1 To daw.Length + 2
                                                                    si2 = si2 & " "
                                                                Next
                                                                st = st.Remove(0, tt)
                                                                st = st + si2
                                                                g.DrawString(daw, fnt, Brushes.Black, xx + point + 3, yy)    'ｘ座標とｙ座標はピクセル

                                                                '-----------------------------
                                                                If daw.Length = 2 Then
                                                                    ' Two-character content gets a 24-pixel-wide arc.
                                                                    ' Every other length gets 36, however long the
                                                                    ' content is.
                                                                    g.DrawArc(pen1b, xx + point + 8, yy - 2, 24, 10, 185, 170) '図を描く。始点とｘ横とy縦の半径、開始角と描画角を指定。
                                                                Else
                                                                    g.DrawArc(pen1b, xx + point + 8, yy - 2, 36, 10, 185, 170) '図を描く。始点とｘ横とy縦の半径、開始角と描画角を指定。
                                                                End If
                                                                '-------------------------------

                                                                point = point + daw.Length * 16
                                                                ' The advance is 16 pixels per character, whatever
                                                                ' the arc's width.
                                                                b = b + daw.Length
                                                            Else
                                                                ' Plus-minus sign: a + drawn 2 pixels up and a -
                                                                ' drawn 8 pixels down at the same x. It takes 17
                                                                ' pixels and one unit.
                                                                If Strings.Left(st, 1) = "Æ" Then        '符号

                                                                    g.DrawString("+", fnt, Brushes.Black, xx + point + 3, yy - 2)
                                                                    g.DrawString("-", fnt, Brushes.Black, xx + point + 3, yy + 8)
                                                                    point = point + 17
                                                                    b = b + 1

                                                                Else
                                                                    ' ^ in the main text draws a 2 exponent at the
                                                                    ' baseline, taking 12 pixels.
                                                                    If Strings.Left(st, 1) = "^" Then              '二乗期
                                                                        g.DrawString("2", fntt, Brushes.Black, xx + point + 3, (yy))
                                                                        point = point + 12
                                                                        b = b + 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Ò" Then          '2平期 平
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + point + 3, (yy - 12))
                                                                            point = point + 12
                                                                            b = b + 1
                                                                        Else
                                                                            If Strings.Left(st, 1) = "Ó" Then         '２立期 平
                                                                                g.DrawString("3", fntt, Brushes.Black, xx + point + 3, (yy - 12))
                                                                                point = point + 12
                                                                                b = b + 1
                                                                            Else
                                                                                ' #numerator/denominator# fraction. Example:
                                                                                ' "#1/x+1#" gives kk1 = "1" and kk2 = "x+1". The
                                                                                ' closing # is left at the front and removed at the
                                                                                ' end of this pass. A missing / or closing # leaves
                                                                                ' IndexOf at -1, and Strings.Left raises an
                                                                                ' exception.
                                                                                If Strings.Left(st, 1) = "#" Then                            '開平期
                                                                                    st = st.Remove(0, 1)
                                                                                    st = st & "  "
                                                                                    tt = st.IndexOf("/")
                                                                                    kk1 = Strings.Left(st, tt)
                                                                                    st = st.Remove(0, tt + 1)
                                                                                    ' A long run of spaces, including a full-width one,
                                                                                    ' is appended after each cut, so the remaining loop
                                                                                    ' passes always find characters.
                                                                                    st = st & "                   　  "
                                                                                    tt = st.IndexOf("#")
                                                                                    kk2 = Strings.Left(st, tt)
                                                                                    st = st.Remove(0, tt)
                                                                                    st = st & "                    　 "
                                                                                    ' Two pixels of space before the fraction.
                                                                                    point = point + 2
                                                                                    '--------------------------------------------------------------------------------------------------------
                                                                                    If kk1 = "0" Then
                                                                                        g.DrawString("0", fnt, Brushes.Black, xx + point, yy)
                                                                                        point = point + 15
                                                                                        b = b + 1
                                                                                    Else

                                                                                        If kk2 = "1" Then
                                                                                            g.DrawString(kk1, fnt, Brushes.Black, xx + point, yy)
                                                                                            point = point + kk1.Length * 15
                                                                                            b = b + kk1.ToString.Length
                                                                                        Else

                                                                                            ' Denominator strictly longer: the numerator moves
                                                                                            ' right by q to center it over the wider
                                                                                            ' denominator, and the bar is sized from the
                                                                                            ' denominator. Equal lengths take the other branch,
                                                                                            ' with q = 0.
                                                                                            If kk1.ToString.Length < kk2.ToString.Length Then

                                                                                                ' Half of a nominal 14-pixel character for each
                                                                                                ' missing character. Example: kk1 = "1" and kk2 =
                                                                                                ' "x+1" give q = 14.
                                                                                                q = (kk2.ToString.Length - kk1.ToString.Length) * 7

                                                                                                ' Numerator glyphs go at d + q on the row yy - 12,
                                                                                                ' which is the caller's original y.
                                                                                                d = xx + point + 5
                                                                                                temp = 0
                                                                                                da = 0
                                                                                                si = 0
                                                                                                qq = 0
                                                                                                tt = 0
                                                                                                For s = 0 To kk1.Length - 1
                                                                                                    ' √ in the numerator: it is drawn, and d jumps 17
                                                                                                    ' pixels. temp = 6 and qq = 2 record that a √ is
                                                                                                    ' present. xx1 and xx2 fix where the overline starts
                                                                                                    ' and how many characters it covers.
                                                                                                    If kk1.Substring(s, 1) = "√" Then
                                                                                                        g.DrawString("√", fnt, Brushes.Black, d + q, yy - 12)
                                                                                                        da = d + 15 + 5
                                                                                                        d = d + 15 + 2
                                                                                                        temp = 6
                                                                                                        qq = 2

                                                                                                        xx1 = d
                                                                                                        xx2 = kk1.Length - kk1.IndexOf("√")
                                                                                                    Else
                                                                                                        ' Plus-minus is built the same way as in the main
                                                                                                        ' text, but shifted up to numerator height, and
                                                                                                        ' takes 14 pixels.
                                                                                                        If kk1.Substring(s, 1) = "Æ" Then        '符号

                                                                                                            g.DrawString("+", fnt, Brushes.Black, d + q, yy - 14)
                                                                                                            g.DrawString("-", fnt, Brushes.Black, d + q, yy - 4)

                                                                                                            d = d + 14
                                                                                                        Else
                                                                                                            ' ^ draws a 2 exponent 4 pixels to the right and
                                                                                                            ' takes 10 pixels. Every other character takes 14.
                                                                                                            If kk1.Substring(s, 1) = "^" Then              '二乗期
                                                                                                                g.DrawString("2", fntt, Brushes.Black, d + q + 4, yy - 12)
                                                                                                                d = d + 10
                                                                                                            Else
                                                                                                                ' Lowercase letters use fntcc and sit 3 pixels
                                                                                                                ' higher than the other numerator characters.
                                                                                                                If kk1.Substring(s, 1) >= "a" And kk1.Substring(s, 1) <= "z" Then

                                                                                                                    g.DrawString(kk1.Substring(s, 1), fntcc, Brushes.Black, d + q, (yy - 12) - 5 + 2)

                                                                                                                Else

                                                                                                                    g.DrawString(kk1.Substring(s, 1), fnt, Brushes.Black, d + q, yy - 12)
                                                                                                                End If

                                                                                                                d = d + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If

                                                                                                    If temp = 6 Then
                                                                                                        If kk1.Substring(s, 1) = "+" Or kk1.Substring(s, 1) = "-" Then
                                                                                                            si = d + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next

                                                                                                ' The overline is 15 pixels per covered character,
                                                                                                ' minus 7, starting right after the √. Example: kk1
                                                                                                ' = "√2" gives xx2 = 2 and a 23-pixel line from xx1
                                                                                                ' + q at yy - 11.
                                                                                                If kk1.IndexOf("√") >= 0 Then

                                                                                                    g.DrawLine(pen1b, xx1 + q, yy - 11, (xx1 + q) + 15 * xx2 - 7, (yy - 11))
                                                                                                End If
                                                                                                ' Denominator glyphs step 15 pixels each from xx +
                                                                                                ' point + 5 on the row yy + 11. Lowercase letters
                                                                                                ' use fntcc, and ^ becomes a 2 exponent.
                                                                                                For u = 0 To kk2.Length - 1                                     '書く文字の指定

                                                                                                    If kk2.Substring(u, 1) >= "a" And kk2.Substring(u, 1) <= "z" Then  '小文字
                                                                                                        g.DrawString(kk2.Substring(u, 1), fntcc, Brushes.Black, xx + point + 5 + 15 * u, (23 + (yy - 12)) - 5 + 2)
                                                                                                    Else
                                                                                                        If kk2.Substring(u, 1) = "^" Then              '二乗期
                                                                                                            g.DrawString("2", fntt, Brushes.Black, xx + point + 5 + 15 * u, 23 + (yy - 12) + 2)
                                                                                                        Else
                                                                                                            ' ß and á draw a √ 4 pixels lower, then an overline
                                                                                                            ' at yy + 16 that starts 25 pixels right of the √.
                                                                                                            ' The line is 10 pixels long for ß and 25 for á.
                                                                                                            ' Both switch vatu on, so later plain characters
                                                                                                            ' also drop 4 pixels.
                                                                                                            If kk2.Substring(u, 1) = "ß" Then                '√
                                                                                                                g.DrawString("√", fnt, Brushes.Black, xx + point + 5 + 15 * u, 23 + (yy - 8))
                                                                                                                vatu = True
                                                                                                                g.DrawLine(pen1b, xx + point + 15 + 15 * (u + 1), (25 + (yy - 9)), xx + point + 15 + 15 * (u + 1) + 10, 25 + (yy - 9))
                                                                                                            Else
                                                                                                                If kk2.Substring(u, 1) = "á" Then                '√
                                                                                                                    g.DrawString("√", fnt, Brushes.Black, xx + point + 5 + 15 * u, 23 + (yy - 8))
                                                                                                                    vatu = True
                                                                                                                    g.DrawLine(pen1b, xx + point + 15 + 15 * (u + 1), (25 + (yy - 9)), xx + point + 15 + 15 * (u + 1) + 25, 25 + (yy - 9))
                                                                                                                Else


                                                                                                                    If vatu = False Then
                                                                                                                        g.DrawString(kk2.Substring(u, 1), fnt, Brushes.Black, xx + point + 5 + 15 * u, 23 + (yy - 12))

                                                                                                                    Else
                                                                                                                        g.DrawString(kk2.Substring(u, 1), fnt, Brushes.Black, xx + point + 5 + 15 * u, 23 + (yy - 8))
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If

                                                                                                Next
                                                                                                ' Bar width from the denominator: 13 pixels per
                                                                                                ' character plus 5. Example: kk2 = "x+1" gives y =
                                                                                                ' 44, a bar from xx + point + 5 to xx + point + 57
                                                                                                ' at yy + 13, and an advance of 56.
                                                                                                y = kk2.ToString.Length * 13 + 5

                                                                                                g.DrawLine(pen1b, xx + point + 5, (25 + (yy - 12)), (xx + point + y) + 13, (25 + (yy - 12)))

                                                                                                point = point + y + 7 + 5

                                                                                                ' The whole fraction counts as the denominator's
                                                                                                ' length plus one unit.
                                                                                                b = b + kk2.ToString.Length + 1

                                                                                            Else
                                                                                                '--------------------------------------------------------------------------------------------------------
                                                                                                q = (kk1.ToString.Length - kk2.ToString.Length) * 7

                                                                                                ' Numerator at least as long: the numerator starts
                                                                                                ' at d with no shift, and the denominator moves
                                                                                                ' right by q, plus qq when the numerator holds a √.
                                                                                                ' Example: kk1 = "12" and kk2 = "5" give q = 7.
                                                                                                d = xx + point + 5
                                                                                                temp = 0
                                                                                                da = 0
                                                                                                si = 0
                                                                                                qq = 0
                                                                                                tt = 0
                                                                                                For s = 0 To kk1.Length - 1
                                                                                                    ' Same numerator glyph rules as the other branch,
                                                                                                    ' except nothing shifts by q and lowercase letters
                                                                                                    ' sit 5 pixels higher, not 3. da, the overline's
                                                                                                    ' start, is 20 pixels right of where the √ is drawn.
                                                                                                    If kk1.Substring(s, 1) = "√" Then
                                                                                                        g.DrawString("√", fnt, Brushes.Black, d, (yy - 12))
                                                                                                        da = d + 15 + 5
                                                                                                        d = d + 15 + 2
                                                                                                        temp = 6
                                                                                                        qq = 2
                                                                                                    Else
                                                                                                        If kk1.Substring(s, 1) = "Æ" Then        '符号

                                                                                                            g.DrawString("+", fnt, Brushes.Black, d, yy - 14)
                                                                                                            g.DrawString("-", fnt, Brushes.Black, d, yy - 4)

                                                                                                            d = d + 14
                                                                                                        Else
                                                                                                            If kk1.Substring(s, 1) = "^" Then              '二乗期
                                                                                                                g.DrawString("2", fntt, Brushes.Black, d + 4, (yy - 12))
                                                                                                                d = d + 10
                                                                                                            Else
                                                                                                                If kk1.Substring(s, 1) >= "a" And kk1.Substring(s, 1) <= "z" Then
                                                                                                                    g.DrawString(kk1.Substring(s, 1), fntcc, Brushes.Black, d, (yy - 12) - 5)
                                                                                                                Else
                                                                                                                    g.DrawString(kk1.Substring(s, 1), fnt, Brushes.Black, d, (yy - 12))
                                                                                                                End If

                                                                                                                d = d + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If

                                                                                                    ' After a √, each + or - moves si to 5 pixels past
                                                                                                    ' where that sign begins, so the last such sign
                                                                                                    ' decides si.
                                                                                                    If temp = 6 Then
                                                                                                        If kk1.Substring(s, 1) = "+" Or kk1.Substring(s, 1) = "-" Then
                                                                                                            si = d + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next

                                                                                                ' With a √, the overline runs from da to the
                                                                                                ' numerator's end (d + 5), or stops at si when a
                                                                                                ' sign followed the √. Example: "√2+1" with d
                                                                                                ' starting at 100 gives da = 120 and si = 136, and
                                                                                                ' the end would be 164, so the line runs from 120 to
                                                                                                ' 136.
                                                                                                If temp = 6 Then
                                                                                                    tt = d + 5
                                                                                                    If tt > si And si > 0 Then
                                                                                                        g.DrawLine(pen1b, da, yy - 11, si, yy - 11)
                                                                                                    Else
                                                                                                        g.DrawLine(pen1b, da, yy - 11, tt, yy - 11)
                                                                                                    End If
                                                                                                End If

                                                                                                ' Denominator glyphs follow the same rules as the
                                                                                                ' other branch, but every x gets q + qq added, which
                                                                                                ' centers them under the longer numerator.
                                                                                                For u = 0 To kk2.Length - 1                                     '書く文字の指定

                                                                                                    If kk2.Substring(u, 1) >= "a" And kk2.Substring(u, 1) <= "z" Then  '小文字
                                                                                                        g.DrawString(kk2.Substring(u, 1), fntcc, Brushes.Black, (xx + point + 5 + q + qq + 15 * u), (23 + (yy - 12)) - 5 + 2)
                                                                                                    Else
                                                                                                        If kk2.Substring(u, 1) = "^" Then              '二乗期
                                                                                                            g.DrawString("2", fntt, Brushes.Black, (xx + point + 5 + q + qq + 15 * u), 23 + (yy - 12) + 2)
                                                                                                        Else
                                                                                                            If kk2.Substring(u, 1) = "ß" Then                '√
                                                                                                                g.DrawString("√", fnt, Brushes.Black, (xx + point + 5 + q + qq + 15 * u), 23 + (yy - 8))
                                                                                                                vatu = True
                                                                                                                g.DrawLine(pen1b, xx + point + 15 + q + qq + 15 * (u + 1), (25 + (yy - 9)), xx + point + 15 + q + qq + 15 * (u + 1) + 10, (25 + (yy - 9)))
                                                                                                            Else
                                                                                                                If kk2.Substring(u, 1) = "á" Then                '√
                                                                                                                    g.DrawString("√", fnt, Brushes.Black, (xx + point + 5 + q + qq + 15 * u), 23 + (yy - 8))
                                                                                                                    vatu = True
                                                                                                                    g.DrawLine(pen1b, xx + point + 15 + q + qq + 15 * (u + 1), (25 + (yy - 9)), xx + point + 15 + q + qq + 15 * (u + 1) + 25, (25 + (yy - 9)))
                                                                                                                Else
                                                                                                                    If vatu = False Then
                                                                                                                        g.DrawString(kk2.Substring(u, 1), fnt, Brushes.Black, xx + point + 5 + q + qq + 15 * u, 23 + (yy - 12))
                                                                                                                    Else
                                                                                                                        g.DrawString(kk2.Substring(u, 1), fnt, Brushes.Black, xx + point + 5 + q + qq + 15 * u, 23 + (yy - 8))
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If

                                                                                                Next
                                                                                                ' Bar width from the numerator: 14 pixels per
                                                                                                ' character plus 5, plus temp when it holds a √.
                                                                                                ' Example: kk1 = "12" and kk2 = "5" give y = 33, a
                                                                                                ' bar from xx + point + 5 to xx + point + 40, an
                                                                                                ' advance of 40 and 3 more units of b.
                                                                                                y = kk1.ToString.Length * 14 + 5

                                                                                                g.DrawLine(pen1b, xx + point + 5, (25 + (yy - 12)), (xx + point + y) + 7 + temp, (25 + (yy - 12)))

                                                                                                point = point + y + 7 + 5 + temp - 5

                                                                                                b = b + kk1.ToString.Length + 1
                                                                                            End If

                                                                                        End If    '----------------------------------------------------------------------------------------開平期
                                                                                    End If
                                                                                Else
                                                                                    ' Any other character is drawn in fnt at the
                                                                                    ' baseline. When LenB of it equals its Length, it
                                                                                    ' takes 14 pixels and one unit. Otherwise it takes
                                                                                    ' 28 pixels (12 for °) and two units.
                                                                                    g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + point, yy)   'ｘ座標とｙ座標はピクセル
                                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                        point = point + 14
                                                                                        b = b + 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "°" Then
                                                                                            '1字空ける
                                                                                            point = point + 12
                                                                                        Else
                                                                                            point = point + 28
                                                                                        End If
                                                                                        b = b + 2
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
ry:
            ' Wrap test: b reaches two units per su, or point passes 27 pixels per su. Example: su
            ' = 10 wraps once b hits 20 or point exceeds 270. The test runs after drawing, so the
            ' glyph that trips it stays on the current line.
            If b >= su * 2 Or point > 27 * su Then

                ' If the next character is a comma or full stop, it is drawn at the end of this
                ' line rather than starting the next one. Appending a space and then dropping the
                ' front character brings it to the front, so the removal below consumes it and st
                ' keeps its length.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then      '句読点
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + point, yy)   'ｘ座標とｙ座標はピクセル
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                temp = point
                b = 0
                ' Lines are 40 pixels apart, and point and b start again from the left edge.
                yy = yy + 40
                point = 0
            End If

            ' Drops the character just handled, or a segment's closing marker, which brings the
            ' next character to the front for the following pass.
            st = st.Remove(0, 1)
        Next

        ' Releases the scratch bitmap and its graphics once every pass is done.
        gr.Dispose()
        imgA.Dispose()
    End Sub

End Class
