' Renders one marked-up string through g as wrapped lines, turning single-character markers into
' fractions, square roots, small raised digits, tall brackets, arcs and plus-minus signs. Gyou2
' walks the string by its leading character, picks a branch for that character, draws with one of
' the shared fonts fnt, fnti, fntcc or fntt and the pen pen1b, and advances a running x offset and
' a width count. Runs between paired $, &, @, ¢ or # markers are cut out of the string whole and
' replaced by trailing spaces, so the fixed-count loop still finds a character on every pass.
' After each step a width check may move drawing to the next line, first drawing certain
' punctuation at the end of the line it follows. The fonts and pen are fields the method only
' reads, so they have to be set before it is called.
Partial Public Class Form105
    Inherits Form

    ''' <summary>
    ''' Font for ordinary characters, the @ and ¢ runs, the root sign, the tall brackets drawn
    ''' through the scratch bitmap, and the characters of fractions.
    ''' </summary>
    Dim fnt As Font
    ''' <summary>
    ''' Font used only for runs between $ markers, which get 32 px per character.
    ''' </summary>
    Dim fnti As Font
    ''' <summary>
    ''' Font for the letter branches; such letters are drawn a few pixels higher than fnt text on
    ''' the same row.
    ''' </summary>
    Dim fntcc As Font
    ''' <summary>
    ''' Font for the small digits: the 2, 3 and 4 of the Ò, Ó, ~ and ¡ markers and the 2 drawn for
    ''' ^.
    ''' </summary>
    Dim fntt As Font
    ''' <summary>
    ''' Pen for root overlines, fraction bars and the arc over ¢ runs.
    ''' </summary>
    Dim pen1b As Pen
    ''' <summary>
    ''' Draws st with its left edge at xx on every line and its first row based on yy, wrapping by
    ''' su. st and yy are ByVal, so the caller's values are untouched while the method moves yy down
    ''' 40 px per line and eats st from the front. su sets the width two ways: a line ends once the
    ''' unit count reaches 2 * su or the x offset passes 27 * su px, e.g. su = 10 wraps at 20 units
    ''' or beyond 270 px.
    ''' </summary>
    Public Sub Gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        ' GETX is the x offset from xx on the current line and s the width in units counted so far
        ' (1 for a narrow character, 2 for a wide one); y holds the index of a closing marker
        ' while a run is cut out. YOYAKU, YOYAKU1, YOYAKU2, LENGPM, GETX1 and LENGX carry root
        ' positions from a fraction's numerator loop to the overline, denominator and bar drawn
        ' after it.
        Dim GETX, LENG, YOYAKU, YOYAKU1, YOYAKU2, YOYAKURM, LENGPM, GETXMAE, GETXRT, GETX1, LENGX, GETXLAST, y, i, ii, s, spase, gyoukan, rr As Integer
        Dim stMAE, stAT As String
        Dim sting, stna As String

        ' Scratch 50×100 bitmap for the tall brackets: the glyph is drawn into it and the bitmap
        ' is then copied at 50×200, doubling its height while keeping its width.
        Dim gp As New Bitmap(50, 100)
        Dim gr As Graphics = Graphics.FromImage(gp)

        ' Disposes the scratch bitmap and its Graphics before leaving on an empty string, as the
        ' end of the method does after drawing.
        If st = "" Then gr.Dispose() : gp.Dispose() : Exit Sub
        ' fflg is set by Þ, cleared by Ý, and also set by the ß and á markers inside a fraction's
        ' denominator. While set, plain denominator characters are drawn at yy + 15 instead of yy
        ' + 11. Nothing clears it between fractions, so one ß or á also lowers the denominators of
        ' later fractions in the same call until a Ý arrives.
        Dim fflg As Boolean = False

        ' Line pitch in pixels, added to yy at each wrap.
        gyoukan = 40

        ' Moves the first row down 12 px; every vertical offset below is measured from this
        ' adjusted yy.
        yy = 12 + yy    '9ポイントフォントの時
        GETX = 0

        s = 0

        ' The bound is read once, so the loop makes exactly the original st.Length passes while st
        ' changes inside it. Each pass handles the character at the front of st and removes it at
        ' the bottom. Run branches remove their body at once and pad st with spaces, which keeps
        ' characters available for the remaining passes; those spaces reach the plain-character
        ' branch and are drawn as blanks that still take width.
        For ii = 1 To st.Length
            '######### LINE ##########################################
            If Strings.Left(st, 1) = "Þ" Then
                ' Þ and Ý only switch fflg; they draw nothing and add neither pixels nor units.
                fflg = True
            Else
                ' Ý turns the lowered denominator row off again.
                If Strings.Left(st, 1) = "Ý" Then
                    fflg = False
                Else

                    '######### SMALL CC char ######################################
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, ii) < "{" Then
                        ' Letter branch: the character is drawn in fntcc with its top 4 px above
                        ' the normal text row, and counts one unit.
                        g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + GETX, yy - 6 + 2)

                        ' m and w are given 22 px and every other letter 15 px, e.g. "mx" moves
                        ' the offset 37 px.
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            GETX = GETX + 22
                        Else
                            GETX = GETX + 15
                        End If

                        s = s + 1

                    Else
                        '######### LOAD DESIGNATION ##########################################
                        If Strings.Left(st, 1) = "$" Then
                            ' $run$: the body between the markers is drawn as one string. Trace
                            ' for "$AB$x": after dropping the opening $ and adding three spaces st
                            ' is "AB$x   ", y = 2, stna = "AB", and st becomes "$x   " plus four
                            ' spaces. The closing $ is left at the front for the removal at the
                            ' bottom of the pass.
                            st = st.Remove(0, 1) & "   "
                            y = st.IndexOf("$")
                            stna = Strings.Left(st, y)
                            sting = ""
                            ' sting holds one space for each body character plus the two markers,
                            ' matching what this pass consumes. With the three spaces added
                            ' earlier, st grows through a run, so it keeps more characters than
                            ' there are passes left.
                            For rr = 1 To stna.Length + 2
                                sting = sting + " "
                            Next
                            st = st.Remove(0, y) & sting
                            ' The run starts 3 px right of the offset, at text level.
                            g.DrawString(stna, fnti, Brushes.Black, xx + GETX + 3, yy)

                            ' Each run character gets 32 px and one unit, e.g. "AB" moves the
                            ' offset 64 px and s by 2.
                            GETX = GETX + stna.Length * 32
                            s = s + stna.Length
                        Else

                            '######### LARGE ( NUMBER ##########################################
                            If Strings.Left(st, 1) = "Ò" Then
                                ' Ò and Ó draw a small 2 or 3 with its top 12 px above the text
                                ' row, as an exponent; each takes 12 px and one unit.
                                g.DrawString("2", fntt, Brushes.Black, xx + GETX + 3, yy - 12)
                                GETX = GETX + 12
                                s = s + 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then
                                    g.DrawString("3", fntt, Brushes.Black, xx + GETX + 3, yy - 12)
                                    GETX = GETX + 12
                                    s = s + 1
                                Else
                                    '######### SMALL up NUMBER ##########################################
                                    If Strings.Left(st, 1) = "~" Then
                                        ' ~ and ¡ draw a small 3 or 4 level with the text row
                                        ' instead of raised, with the same 12 px and one unit.
                                        g.DrawString("3", fntt, Brushes.Black, xx + GETX + 3, yy)
                                        GETX = GETX + 12
                                        s = s + 1
                                    Else
                                        '######### SMALL up NUMBER ##########################################
                                        If Strings.Left(st, 1) = "¡" Then
                                            g.DrawString("4", fntt, Brushes.Black, xx + GETX + 3, yy)
                                            GETX = GETX + 12
                                            s = s + 1
                                        Else
                                            '############## RL() Kako2 ###########################
                                            If Strings.Left(st, 1) = "Í" Then
                                                ' Í and Ú draw a tall ( or {: the bitmap is first
                                                ' repainted white to remove the previous bracket,
                                                ' the glyph goes 7 px left of the bitmap's edge, and
                                                ' the bitmap is placed 5 px right of the offset and
                                                ' 12 px up. Its white background is copied too, so
                                                ' the whole 50×200 area covers anything drawn there
                                                ' before; later characters draw over it. Each takes
                                                ' 11 px and one unit.
                                                gr.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                gr.DrawString("(", fnt, Brushes.Black, -7, 0)
                                                g.DrawImage(gp, xx + GETX + 5, yy - 12, 50, 200)

                                                GETX = GETX + 11
                                                s = s + 1

                                            Else
                                                ' Ì and Ù draw a tall ) or } the same way, with the
                                                ' glyph 4 px in and the bitmap 3 px right, and
                                                ' advance 14 − 5 + 3 = 12 px.
                                                If Strings.Left(st, 1) = "Ì" Then
                                                    gr.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    gr.DrawString(")", fnt, Brushes.Black, -4, 0)
                                                    g.DrawImage(gp, xx + GETX + 3, yy - 12, 50, 200)

                                                    GETX = GETX + 14 - 5 + 3
                                                    s = s + 1
                                                Else
                                                    If Strings.Left(st, 1) = "Ú" Then
                                                        gr.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                        gr.DrawString("{", fnt, Brushes.Black, -7, 0)
                                                        g.DrawImage(gp, xx + GETX + 5, yy - 12, 50, 200)

                                                        GETX = GETX + 11
                                                        s = s + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then
                                                            gr.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                            gr.DrawString("}", fnt, Brushes.Black, -4, 0)
                                                            g.DrawImage(gp, xx + GETX + 3, yy - 12, 50, 200)
                                                            GETX = GETX + 14 - 5 + 3
                                                            s = s + 1
                                                        Else
                                                            '############# RL() ###########################
                                                            If Strings.Left(st, 1) = "&" Then
                                                                ' &run& draws a square root. The body is cut out as
                                                                ' for a $ run, the √ is drawn in fnt and takes 22
                                                                ' px, and GETXRT keeps the offset just past the
                                                                ' sign, where the radicand starts, so the overline
                                                                ' can span the radicand once its width is known.
                                                                st = st.Remove(0, 1) & "   "
                                                                y = st.IndexOf("&")
                                                                stna = Strings.Left(st, y)
                                                                sting = ""
                                                                For rr = 1 To stna.Length + 2
                                                                    sting = sting + " "
                                                                Next
                                                                st = st.Remove(0, y) & sting

                                                                g.DrawString("√", fnt, Brushes.Black, xx + GETX + 3, yy)
                                                                GETX = GETX + 22
                                                                GETXRT = GETX

                                                                ' Draws and measures one radicand character per
                                                                ' pass, then drops it from stna; the pass count is
                                                                ' fixed before the removals.
                                                                For rr = 1 To stna.Length

                                                                    '######### SMALL CC CHAR ######################################
                                                                    If Strings.Left(stna, 1) >= "a" And Strings.Left(stna, ii) < "{" Then
                                                                        ' Letters in the radicand use fntcc and the same 22
                                                                        ' px or 15 px widths as outside a root.
                                                                        g.DrawString(Strings.Left(stna, 1), fntcc, Brushes.Black, xx + GETX, yy - 6 + 2)

                                                                        If Strings.Left(stna, 1) = "m" Or Strings.Left(stna, 1) = "w" Then
                                                                            GETX = GETX + 22
                                                                        Else
                                                                            GETX = GETX + 15
                                                                        End If

                                                                        s = s + 1


                                                                    Else
                                                                        '################## LARGE (2) ### G() ######################
                                                                        If Strings.Left(stna, 1) = "^" Then

                                                                            ' ^ in the radicand draws a small 2 at text level
                                                                            ' and takes 12 px.
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + GETX + 3, yy)
                                                                            GETX = GETX + 12
                                                                            s = s + 1
                                                                        Else
                                                                            ' Any other radicand character is drawn in fnt.
                                                                            ' Those passing the "(" to ":" test take 14 px and
                                                                            ' the rest 28 px, but each counts a single unit,
                                                                            ' where a wide character outside a root counts two.
                                                                            g.DrawString(Strings.Left(stna, 1), fnt, Brushes.Black, xx + GETX, yy)

                                                                            '########## small K ###############################################
                                                                            If Strings.Left(stna, 1) >= "(" And Strings.Left(stna, ii) < ":" Then
                                                                                GETX = GETX + 14
                                                                                s = s + 1
                                                                            Else
                                                                                '########## LARGE K ###############################################
                                                                                GETX = GETX + 28
                                                                                s = s + 1
                                                                            End If

                                                                        End If
                                                                    End If

                                                                    stna = stna.Remove(0, 1)
                                                                Next

                                                                ' Overline from the radicand start to the final
                                                                ' offset, 1 px below the text top, e.g. radicand "2"
                                                                ' starting at offset 22 gives a line from xx + 22 to
                                                                ' xx + 36.
                                                                g.DrawLine(pen1b, xx + GETXRT, yy + 1, xx + GETX, yy + 1)
                                                            Else
                                                                '######### RL() ##########################################
                                                                If Strings.Left(st, 1) = "@" Then
                                                                    ' @run@ is cut out like a $ run and drawn as one
                                                                    ' string in fnt, with 16 px and one unit per
                                                                    ' character.
                                                                    st = st.Remove(0, 1) & "   "
                                                                    y = st.IndexOf("@")
                                                                    stna = Strings.Left(st, y)
                                                                    sting = ""
                                                                    For rr = 1 To stna.Length + 2
                                                                        sting = sting + " "
                                                                    Next
                                                                    st = st.Remove(0, y) & sting
                                                                    g.DrawString(stna, fnt, Brushes.Black, xx + GETX + 3, yy)
                                                                    GETX = GETX + stna.Length * 16
                                                                    s = s + stna.Length

                                                                Else
                                                                    '######## PARALE ##########################################################
                                                                    If Strings.Left(st, 1) = "¢" Then
                                                                        ' ¢run¢ draws the body and an arc over it. The
                                                                        ' ellipse box starts 8 px in and 2 px above the text
                                                                        ' top and is 10 px high; sweeping 170° from 185°
                                                                        ' keeps only its upper half. A body of exactly two
                                                                        ' characters gets a 24 px wide box, any other length
                                                                        ' 36 px.
                                                                        st = st.Remove(0, 1) & "   "
                                                                        y = st.IndexOf("¢")
                                                                        stna = Strings.Left(st, y)
                                                                        sting = ""
                                                                        For rr = 1 To stna.Length + 2
                                                                            sting = sting + " "
                                                                        Next
                                                                        st = st.Remove(0, y) & sting
                                                                        g.DrawString(stna, fnt, Brushes.Black, xx + GETX + 3, yy)
                                                                        If stna.Length = 2 Then
                                                                            g.DrawArc(pen1b, xx + GETX + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, xx + GETX + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If

                                                                        ' The advance is 16 px per character whatever the
                                                                        ' arc width, e.g. "AB" takes 32 px under a 24 px
                                                                        ' arc.
                                                                        GETX = GETX + stna.Length * 16
                                                                        s = s + stna.Length
                                                                    Else
                                                                        '################## PM ##################################
                                                                        If Strings.Left(st, 1) = "Æ" Then
                                                                            ' Æ is a plus-minus sign: + drawn 2 px up and − 8 px
                                                                            ' down at the same x, taking 17 px and one unit.
                                                                            g.DrawString("+", fnt, Brushes.Black, xx + GETX + 3, yy - 2)
                                                                            g.DrawString("-", fnt, Brushes.Black, xx + GETX + 3, yy + 8)
                                                                            GETX = GETX + 17
                                                                            s = s + 1
                                                                        Else
                                                                            '################## LARGE (2) ##################################
                                                                            If Strings.Left(st, 1) = "^" Then
                                                                                ' ^ outside a root draws a small 2 at text level, 12
                                                                                ' px and one unit.
                                                                                g.DrawString("2", fntt, Brushes.Black, xx + GETX + 3, yy)
                                                                                GETX = GETX + 12
                                                                                s = s + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then
                                                                                    g.DrawString("2", fntt, Brushes.Black, xx + GETX + 3, yy - 12)
                                                                                    GETX = GETX + 12
                                                                                    s = s + 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then
                                                                                        g.DrawString("3", fntt, Brushes.Black, xx + GETX + 3, yy - 12)
                                                                                        GETX = GETX + 12
                                                                                        s = s + 1
                                                                                    Else
                                                                                        '################  Z() ##################################
                                                                                        If Strings.Left(st, 1) = "#" Then    'Z()
                                                                                            ' #num/den# draws a fraction. After the opening # is
                                                                                            ' dropped, stMAE is the text before the first /,
                                                                                            ' stAT is the text from there to the next #, and st
                                                                                            ' is padded after each cut so the fixed pass count
                                                                                            ' still finds characters.
                                                                                            st = st.Remove(0, 1) & "  "
                                                                                            y = st.IndexOf("/")
                                                                                            stMAE = Strings.Left(st, y)
                                                                                            ' Removing y + 1 characters drops the / together
                                                                                            ' with the numerator.
                                                                                            st = st.Remove(0, y + 1) & "                   　  "
                                                                                            y = st.IndexOf("#")
                                                                                            stAT = Strings.Left(st, y)
                                                                                            ' Cutting only up to the # leaves it at the front
                                                                                            ' for the removal at the bottom of the pass.
                                                                                            st = st.Remove(0, y) & "                    　 "

                                                                                            ' Every fraction form starts 2 px right of the
                                                                                            ' current offset.
                                                                                            GETX = GETX + 2
                                                                                            ' Special cases: a numerator of exactly "0" draws
                                                                                            ' only 0 (15 px, one unit), and a denominator of
                                                                                            ' exactly "1" draws only the numerator at text
                                                                                            ' level, 15 px and one unit per character.
                                                                                            If stMAE = "0" Then
                                                                                                g.DrawString("0", fnt, Brushes.Black, xx + GETX, yy)
                                                                                                GETX = GETX + 15
                                                                                                s = s + 1
                                                                                            Else
                                                                                                If stAT = "1" Then
                                                                                                    g.DrawString(stMAE, fnt, Brushes.Black, xx + GETX, yy)
                                                                                                    GETX = GETX + stMAE.Length * 15
                                                                                                    s = s + stMAE.ToString.Length

                                                                                                Else
                                                                                                    '############## HIHUN(+PM) #################################
                                                                                                    If stMAE.ToString.Length < stAT.ToString.Length Then
                                                                                                        ' Numerator shorter than denominator: the
                                                                                                        ' denominator sets the width and the numerator is
                                                                                                        ' moved right by spase, 7 px per missing character,
                                                                                                        ' about half of a 14 px character each, to centre
                                                                                                        ' it. Example: "3" over "12" gives spase = 7.
                                                                                                        spase = (stAT.ToString.Length - stMAE.ToString.Length) * 7
                                                                                                        ' Numerator characters start 5 px right of the
                                                                                                        ' offset, with their tops 12 px above the text row
                                                                                                        ' so the fraction straddles it.
                                                                                                        GETXMAE = xx + GETX + 5
                                                                                                        YOYAKU = 0
                                                                                                        YOYAKU1 = 0
                                                                                                        YOYAKURM = 0
                                                                                                        YOYAKU2 = 0

                                                                                                        LENGPM = 0


                                                                                                        ' Walks the numerator, advancing GETXMAE by each
                                                                                                        ' glyph's width: √ 17 px, ± and ordinary characters
                                                                                                        ' 14 px, ^ 10 px.
                                                                                                        For i = 0 To stMAE.Length - 1
                                                                                                            ' A √ records where the overline starts (GETX1, just
                                                                                                            ' past the sign) and sets YOYAKU to 6 so later signs
                                                                                                            ' can end it. For "√3" over "123" with xx + GETX =
                                                                                                            ' 100: spase = 7, the √ is drawn at 112, GETX1 =
                                                                                                            ' 122, LENGX = 2, and no sign follows, so the line
                                                                                                            ' runs from 129 to 152 at yy − 11.
                                                                                                            If stMAE.Substring(i, 1) = "√" Then
                                                                                                                g.DrawString("√", fnt, Brushes.Black, GETXMAE + spase, yy - 12)
                                                                                                                YOYAKU1 = GETXMAE + 15 + 5
                                                                                                                GETXMAE = GETXMAE + 15 + 2

                                                                                                                YOYAKU = 6
                                                                                                                YOYAKU2 = 2

                                                                                                                GETX1 = GETXMAE
                                                                                                                ' LENGX counts characters from the first √ in stMAE
                                                                                                                ' to its end, even when the loop is at a later √.
                                                                                                                LENGX = (stMAE.Length - stMAE.IndexOf("√"))

                                                                                                            Else
                                                                                                                If stMAE.Substring(i, 1) = "Æ" Then
                                                                                                                    ' ± in the numerator: + 2 px above and − 8 px below
                                                                                                                    ' the numerator row, at the centred x.
                                                                                                                    g.DrawString("+", fnt, Brushes.Black, GETXMAE + spase, yy - 14)
                                                                                                                    g.DrawString("-", fnt, Brushes.Black, GETXMAE + spase, yy - 4)
                                                                                                                    GETXMAE = GETXMAE + 14

                                                                                                                Else
                                                                                                                    If stMAE.Substring(i, 1) = "^" Then
                                                                                                                        ' ^ draws a small 2, 4 px in, and takes only 10 px.
                                                                                                                        g.DrawString("2", fntt, Brushes.Black, GETXMAE + spase + 4, yy - 12)
                                                                                                                        GETXMAE = GETXMAE + 10
                                                                                                                    Else
                                                                                                                        If stMAE.Substring(i, 1) >= "a" And stMAE.Substring(i, 1) <= "z" Then
                                                                                                                            ' Numerator letters use fntcc, 3 px higher than
                                                                                                                            ' other numerator characters.
                                                                                                                            g.DrawString(stMAE.Substring(i, 1), fntcc, Brushes.Black, GETXMAE + spase, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g.DrawString(stMAE.Substring(i, 1), fnt, Brushes.Black, GETXMAE + spase, yy - 12)
                                                                                                                        End If
                                                                                                                        GETXMAE = GETXMAE + 14
                                                                                                                    End If
                                                                                                                End If

                                                                                                                ' After a √, each + or − sets LENGPM to 5 px past
                                                                                                                ' that sign's left edge, because GETXMAE has already
                                                                                                                ' moved 14 px past it; the last such sign is the one
                                                                                                                ' kept.
                                                                                                                If YOYAKU = 6 Then
                                                                                                                    '############### PM ########################################
                                                                                                                    If stMAE.Substring(i, 1) = "+" Or stMAE.Substring(i, 1) = "-" Then
                                                                                                                        LENGPM = (GETXMAE + 5 - 14)

                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The overline is drawn whenever the numerator holds a
                                                                                                        ' √, the first character included. Its length is 15 px
                                                                                                        ' per character from the √, less 7, or it stops at a
                                                                                                        ' sign that followed the √.
                                                                                                        If stMAE.IndexOf("√") >= 0 Then
                                                                                                            '###############  spase (-7) γの線 #################################
                                                                                                            g.DrawLine(pen1b, GETX1 + spase, yy - 11, If(LENGPM > 0, LENGPM + spase, GETX1 + spase + 15 * LENGX - 7), yy - 11)
                                                                                                        End If

                                                                                                        ' Denominator: each character gets a fixed 15 px
                                                                                                        ' slot from 5 px right of the offset, its top 11 px
                                                                                                        ' below the text row; letters in fntcc sit 3 px
                                                                                                        ' higher and the small 2 for ^ 2 px lower.
                                                                                                        For i = 0 To stAT.Length - 1
                                                                                                            If stAT.Substring(i, 1) >= "a" And stAT.Substring(i, 1) <= "z" Then
                                                                                                                '##### char cc ################################################
                                                                                                                g.DrawString(stAT.Substring(i, 1), fntcc, Brushes.Black, xx + GETX + 5 + 15 * i, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If stAT.Substring(i, 1) = "^" Then
                                                                                                                    '##### numher char ################################################
                                                                                                                    g.DrawString("2", fntt, Brushes.Black, xx + GETX + 5 + 15 * i, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    ' ß and á draw a √ on the lowered row, turn fflg on
                                                                                                                    ' for every later character, and draw an overline at
                                                                                                                    ' yy + 16 starting 25 px right of the √'s slot: 10
                                                                                                                    ' px long for ß, 25 px for á.
                                                                                                                    If stAT.Substring(i, 1) = "ß" Then
                                                                                                                        '##### numhe  char ################################################
                                                                                                                        g.DrawString("√", fnt, Brushes.Black, xx + GETX + 5 + 15 * i, 23 + yy - 8)
                                                                                                                        fflg = True
                                                                                                                        g.DrawLine(pen1b, xx + GETX + 15 + 15 * (i + 1), 25 + yy - 9, xx + GETX + 15 + 15 * (i + 1) + 10, 25 + yy - 9)

                                                                                                                    Else
                                                                                                                        If stAT.Substring(i, 1) = "á" Then
                                                                                                                            '##### numhe  char ################################################
                                                                                                                            g.DrawString("√", fnt, Brushes.Black, xx + GETX + 5 + 15 * i, 23 + yy - 8)
                                                                                                                            fflg = True
                                                                                                                            g.DrawLine(pen1b, xx + GETX + 15 + 15 * (i + 1), 25 + yy - 9, xx + GETX + 15 + 15 * (i + 1) + 25, 25 + yy - 9)

                                                                                                                        Else
                                                                                                                            ' Plain denominator characters go on row yy + 11, or
                                                                                                                            ' yy + 15 once fflg is set.
                                                                                                                            If fflg = False Then
                                                                                                                                g.DrawString(stAT.Substring(i, 1), fnt, Brushes.Black, xx + GETX + 5 + 15 * i, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(stAT.Substring(i, 1), fnt, Brushes.Black, xx + GETX + 5 + 15 * i, 23 + yy - 8)
                                                                                                                            End If

                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        ' Bar length comes from the denominator at 13 px per
                                                                                                        ' character plus 5, and the line ends 8 px further,
                                                                                                        ' at yy + 13 between the two rows. For "123": LENG =
                                                                                                        ' 44, the bar runs from +5 to +57 and the offset
                                                                                                        ' grows by 56.
                                                                                                        LENG = stAT.ToString.Length * 13 + 5
                                                                                                        g.DrawLine(pen1b, xx + GETX + 5, 25 + yy - 12, xx + GETX + LENG + 13, 25 + yy - 12)

                                                                                                        GETX = GETX + LENG + 7 + 5

                                                                                                        ' In both fraction branches s grows by the longer
                                                                                                        ' part's length plus one, e.g. 4 for "3" over "123".
                                                                                                        s = s + stAT.ToString.Length + 1
                                                                                                    Else
                                                                                                        ' Numerator at least as long as the denominator: the
                                                                                                        ' numerator sets the width, and spase now centres
                                                                                                        ' the denominator instead, e.g. "12" over "3" gives
                                                                                                        ' spase = 7.
                                                                                                        spase = (stMAE.ToString.Length - stAT.ToString.Length) * 7
                                                                                                        GETXMAE = xx + GETX + 5
                                                                                                        YOYAKU = 0
                                                                                                        YOYAKU1 = 0
                                                                                                        YOYAKURM = 0
                                                                                                        YOYAKU2 = 0

                                                                                                        LENGPM = 0


                                                                                                        ' Same walk as the other branch but without a shift.
                                                                                                        ' A √ puts the overline start YOYAKU1 3 px past
                                                                                                        ' where the next character begins, and sets YOYAKU
                                                                                                        ' to 6 and YOYAKU2 to 2, which widen the bar and
                                                                                                        ' move the denominator right.
                                                                                                        For i = 0 To stMAE.Length - 1
                                                                                                            If stMAE.Substring(i, 1) = "√" Then
                                                                                                                g.DrawString("√", fnt, Brushes.Black, GETXMAE, yy - 12)
                                                                                                                YOYAKU1 = GETXMAE + 15 + 5
                                                                                                                GETXMAE = GETXMAE + 15 + 2

                                                                                                                YOYAKU = 6
                                                                                                                YOYAKU2 = 2

                                                                                                            Else
                                                                                                                If stMAE.Substring(i, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fnt, Brushes.Black, GETXMAE, yy - 14)
                                                                                                                    g.DrawString("-", fnt, Brushes.Black, GETXMAE, yy - 4)
                                                                                                                    GETXMAE = GETXMAE + 14

                                                                                                                Else
                                                                                                                    If stMAE.Substring(i, 1) = "^" Then
                                                                                                                        g.DrawString("2", fntt, Brushes.Black, GETXMAE + 4, yy - 12)
                                                                                                                        GETXMAE = GETXMAE + 10
                                                                                                                    Else
                                                                                                                        '######## char ###############################################################
                                                                                                                        If stMAE.Substring(i, 1) >= "a" And stMAE.Substring(i, 1) <= "z" Then
                                                                                                                            ' Letters here sit 5 px higher than other numerator
                                                                                                                            ' characters, 2 px more than in the other fraction
                                                                                                                            ' branch.
                                                                                                                            g.DrawString(stMAE.Substring(i, 1), fntcc, Brushes.Black, GETXMAE, yy - 12 - 5)
                                                                                                                        Else
                                                                                                                            g.DrawString(stMAE.Substring(i, 1), fnt, Brushes.Black, GETXMAE, yy - 12)
                                                                                                                        End If
                                                                                                                        GETXMAE = GETXMAE + 14
                                                                                                                    End If
                                                                                                                End If

                                                                                                                ' As in the other branch, the last + or − after a √
                                                                                                                ' sets where the overline stops.
                                                                                                                If YOYAKU = 6 Then
                                                                                                                    '############### PM ########################################
                                                                                                                    If stMAE.Substring(i, 1) = "+" Or stMAE.Substring(i, 1) = "-" Then
                                                                                                                        LENGPM = (GETXMAE + 5 - 14)

                                                                                                                    End If
                                                                                                                End If

                                                                                                            End If
                                                                                                        Next
                                                                                                        ' With a √, the overline runs from YOYAKU1 to 5 px
                                                                                                        ' past the numerator's end, or only to LENGPM when a
                                                                                                        ' sign after the √ set it. Example: "√2" with xx +
                                                                                                        ' GETX = 100: √ at 105, YOYAKU1 = 125, "2" at 122,
                                                                                                        ' GETXMAE = 136, so the line runs from 125 to 141 at
                                                                                                        ' yy − 11.
                                                                                                        If YOYAKU = 6 Then
                                                                                                            YOYAKURM = GETXMAE + 5
                                                                                                            '############### PM ##### RM() <= RM() <= PM ###################
                                                                                                            If YOYAKURM > LENGPM And LENGPM > 0 Then
                                                                                                                g.DrawLine(pen1b, YOYAKU1, yy - 11, LENGPM, yy - 11)
                                                                                                            Else
                                                                                                                g.DrawLine(pen1b, YOYAKU1, yy - 11, YOYAKURM, yy - 11)
                                                                                                            End If

                                                                                                        End If

                                                                                                        ' Denominator slots work as in the other branch,
                                                                                                        ' moved right by spase and by YOYAKU2, which is 2 px
                                                                                                        ' when the numerator holds a √.
                                                                                                        For i = 0 To stAT.Length - 1
                                                                                                            '############################## make chars ###########################################
                                                                                                            If stAT.Substring(i, 1) >= "a" And stAT.Substring(i, 1) <= "z" Then
                                                                                                                ''###################### small char #######################################
                                                                                                                g.DrawString(stAT.Substring(i, 1), fntcc, Brushes.Black, xx + GETX + 5 + spase + YOYAKU2 + 15 * i, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If stAT.Substring(i, 1) = "^" Then
                                                                                                                    ''############## large 2 ###########################################
                                                                                                                    g.DrawString("2", fntt, Brushes.Black, xx + GETX + 5 + spase + YOYAKU2 + 15 * i, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If stAT.Substring(i, 1) = "ß" Then
                                                                                                                        ''############## large   ###########################################
                                                                                                                        g.DrawString("√", fnt, Brushes.Black, xx + GETX + 5 + spase + YOYAKU2 + 15 * i, 23 + yy - 8)
                                                                                                                        fflg = True
                                                                                                                        g.DrawLine(pen1b, xx + GETX + 15 + spase + YOYAKU2 + 15 * (i + 1), 25 + yy - 9, xx + GETX + 15 + spase + YOYAKU2 + 15 * (i + 1) + 10, 25 + yy - 9)

                                                                                                                    Else
                                                                                                                        If stAT.Substring(i, 1) = "á" Then
                                                                                                                            ''############## large   ###########################################
                                                                                                                            g.DrawString("√", fnt, Brushes.Black, xx + GETX + 5 + spase + YOYAKU2 + 15 * i, 23 + yy - 8)
                                                                                                                            fflg = True
                                                                                                                            g.DrawLine(pen1b, xx + GETX + 15 + spase + YOYAKU2 + 15 * (i + 1), 25 + yy - 9, xx + GETX + 15 + spase + YOYAKU2 + 15 * (i + 1) + 25, 25 + yy - 9)

                                                                                                                        Else
                                                                                                                            If fflg = False Then
                                                                                                                                g.DrawString(stAT.Substring(i, 1), fnt, Brushes.Black, xx + GETX + 5 + spase + YOYAKU2 + 15 * i, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(stAT.Substring(i, 1), fnt, Brushes.Black, xx + GETX + 5 + spase + YOYAKU2 + 15 * i, 23 + yy - 8)
                                                                                                                            End If

                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        ' Bar width comes from the numerator at 14 px per
                                                                                                        ' character plus 5, with 7 px more and 6 px further
                                                                                                        ' when a √ is present. For "12" over "3": LENG = 33,
                                                                                                        ' the bar runs from +5 to +40, and s grows by 3.
                                                                                                        LENG = stMAE.ToString.Length * 14 + 5
                                                                                                        g.DrawLine(pen1b, xx + GETX + 5, 25 + yy - 12, xx + GETX + LENG + 7 + YOYAKU, 25 + yy - 12)

                                                                                                        ' The offset moves exactly to the bar's right end,
                                                                                                        ' LENG + 7 + YOYAKU.
                                                                                                        GETX = GETX + LENG + 7 + 5 + YOYAKU - 5
                                                                                                        s = s + stMAE.ToString.Length + 1
                                                                                                    End If


                                                                                                End If
                                                                                            End If
                                                                                        Else
                                                                                            '################### Normal ( ) #########################################################
                                                                                            g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + GETX, yy)

                                                                                            ' Any other character is drawn in fnt at text level.
                                                                                            ' Where LenB gives the same count as Length it is
                                                                                            ' narrow: 14 px and one unit. Otherwise it is wide,
                                                                                            ' counts two units and takes 28 px.
                                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                GETX = GETX + 14
                                                                                                s = s + 1
                                                                                            Else

                                                                                                '################### Normal ( ) #########################################################
                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    ' ° still counts as wide (two units) but takes only
                                                                                                    ' 12 px.
                                                                                                    GETX = GETX + 12
                                                                                                Else
                                                                                                    GETX = GETX + 28
                                                                                                End If
                                                                                                s = s + 2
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

            ' The width check runs after every character or whole run, so a long run can pass the
            ' limit before the wrap happens.
            If s >= su * 2 Or GETX > 27 * su Then
                '############### next line Check char 句読点  ############################
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The punctuation goes right after the last character, at the current offset.
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + GETX, yy)
                    ' Adding a space and dropping the current character leaves the punctuation at
                    ' the front, so the removal at the bottom of the pass drops it too while the
                    ' string stays long enough for the remaining passes.
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                GETXLAST = GETX
                ' The next line starts at unit 0 and offset 0, one pitch lower.
                s = 0
                yy = yy + gyoukan
                GETX = 0
            End If

            ' Removes the character just handled; for the run branches this is the closing marker.
            st = st.Remove(0, 1)
        Next
        ' Releases the scratch bitmap and its Graphics after the last pass.
        gr.Dispose()
        gp.Dispose()

    End Sub
End Class
