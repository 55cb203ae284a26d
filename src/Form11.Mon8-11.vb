' Builds worksheets of ten algebra exercises each. Mon8 sets vertical addition or subtraction of
' two three-term polynomials. Mon9 and Mon10 set distributing an integer over a two-term bracket,
' and Mon11 does the same with a reduced fraction as the multiplier. Each method calls syoki,
' fills the prompt array monst and the answer array mkota, then passes every line to Gyou2 and
' finally assigns img to PictureBox1.Image. Mon9 to Mon11 also fill stkota with the worked step in
' slots 1–10, the answer in slots 11–20 and an empty string in slots 21–30. Answers are always
' computed, but they are drawn only when RadioButton5 is checked.
Partial Public Class Form11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each exercise keeps its first row, its operator and its second row in one string joined by
    ''' backslashes, so the drawing loops can split them apart later. Variable terms are padded to
    ''' four characters and constants to three, so matching terms of the two rows and of the answer
    ''' fall into the same columns.
    ''' </summary>
    Sub Mon8()
        Dim x, y, a, b, c, d, e, f, h, i, j, ss, st, su As Integer
        Dim o, s, t, u, v, p, q, r, k, l, m, n, w, sv As String

        syoki()
        miti(1) = 4
        miti(10) = 3

        g.FillRectangle(Brushes.White, 0, 0, 600, 460 + 150)

        monst(0) = "次の計算をしなさい。"


        For j = 1 To 10
            o = ""
            s = ""
            t = ""
            u = ""
            v = ""
            p = ""
            q = ""
            r = ""
            k = ""
            l = ""
            m = ""

            ' One roll chooses the letters for the whole exercise. Values 0–7 give x and y, 8
            ' gives a and b, and 9 gives x^ and x. The letter o goes in the first column and r in
            ' the second.
            ss = rnd.Next(0, 10)
            Select Case ss
                Case 0 To 7
                    o = "x"
                    r = "y"
                Case 8
                    o = "a"
                    r = "b"
                Case 9
                    o = "x^"
                    r = "x"
            End Select

            ' a is drawn from 1..9 and negated on a coin flip, so it is never zero. A coefficient
            ' of 1 or -1 is printed as the bare letter or as a minus sign before it, so 1x never
            ' appears.
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            Else
                a = a
            End If
            Select Case a
                Case < -1
                    s = a.ToString + o
                Case = -1
                    s = "-" + o
                Case 1
                    s = o
                Case > 1
                    s = a.ToString + o
            End Select

            ' b is the middle term of the first row, so a positive value gets an explicit '+'. b
            ' is never zero, which means t is never empty.
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            Else
                b = b
            End If
            Select Case b
                Case < -1
                    t = b.ToString + r
                Case = -1
                    t = "-" + r
                Case = 1
                    t = "+" + r
                Case > 1
                    t = "+" + b.ToString + r
            End Select

            ' c leads the second row, so like a it is printed without a '+' sign.
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            Else
                c = c
            End If
            Select Case c
                Case < -1
                    u = c.ToString + o
                Case = -1
                    u = "-" + o
                Case = 1
                    u = o
                Case > 1
                    u = c.ToString + o
            End Select

            ' Next(1,20)-10 gives e in the range -9..9, so unlike b it can be 0. In that case the
            ' second row's middle term is empty and is later padded to four blanks.
            e = rnd.Next(1, 20) - 10
            Select Case e
                Case < -1
                    v = e.ToString + r
                Case = -1
                    v = "-" + r
                Case = 0
                    v = ""
                Case = 1
                    v = "+" + r
                Case > 1
                    v = "+" + e.ToString + r
            End Select

            ' h and i fall in -10..9. A zero constant becomes an empty string, and the widest
            ' value '-10' still fits the three-character constant column.
            h = rnd.Next(0, 20) - 10
            Select Case h
                Case < 0
                    k = h.ToString
                Case = 0
                    k = ""
                Case > 0
                    k = "+" + h.ToString
            End Select

            i = rnd.Next(0, 20) - 10
            Select Case i
                Case < 0
                    l = i.ToString
                Case = 0
                    l = ""
                Case > 0
                    l = "+" + i.ToString
            End Select

            ' Pads each piece on the left to its column width. For example, a=-3 with o="x" gives
            ' "-3x", which becomes " -3x". A piece already longer than the width matches no case
            ' and is left unchanged.
            Select Case s.Length
                Case 1
                    s = "   " + s
                Case 2
                    s = "  " + s
                Case 3
                    s = " " + s
                Case 4
                    s = s
            End Select
            Select Case t.Length
                Case 0
                    t = "    " + t
                Case 1
                    t = "   " + t
                Case 2
                    t = "  " + t
                Case 3
                    t = " " + t
                Case 4
                    t = t
            End Select
            Select Case k.Length
                Case 1
                    k = "  " + k
                Case 2
                    k = " " + k
                Case 3
                    k = k
            End Select

            n = s + t + k

            Select Case u.Length
                Case 1
                    u = "   " + u
                Case 2
                    u = "  " + u
                Case 3
                    u = " " + u
                Case 4
                    u = u
            End Select
            Select Case v.Length
                Case 0
                    v = "    " + v
                Case 1
                    v = "   " + v
                Case 2
                    v = "  " + v
                Case 3
                    v = " " + v
                Case 4
                    v = v
            End Select
            Select Case l.Length
                Case 1
                    l = "  " + l
                Case 2
                    l = " " + l
                Case 3
                    l = l
            End Select

            q = u + v + l

            ' A coin flip picks addition or subtraction. The answer is assembled as p (first
            ' column), then m (second column), then u (constant column), so its terms line up
            ' under the problem rows.
            If rnd.Next(0, 2) < 1 Then

                w = "+)"

                mkota(j) = ""

                ' The second-column sum is formatted first. mkota(j) briefly holds this term so
                ' the first-column step below can check whether it is empty.
                d = b + e

                Select Case d
                    Case < -1
                        mkota(j) = d.ToString + r
                    Case = -1
                        mkota(j) = "-" + r
                    Case = 0
                        mkota(j) = ""
                    Case = 1
                        mkota(j) = "+" + r
                    Case > 1
                        mkota(j) = "+" + d.ToString + r
                End Select

                Select Case mkota(j).Length
                    Case 1
                        m = "   " + mkota(j)
                    Case 2
                        m = "  " + mkota(j)
                    Case 3
                        m = " " + mkota(j)
                    Case 4
                        m = mkota(j)
                End Select
                If b + e = 0 Then
                    m = "    " + ""
                End If


                ' This is the first-column sum. When it is zero, the second-column term becomes
                ' the leading term, so it is rebuilt without its '+' and the first column is left
                ' blank. For example, a=2, c=-2, b=3, e=4 gives p="    " and m="  7y".
                d = a + c

                Select Case d
                    Case < -1
                        mkota(j) = d.ToString + o + mkota(j)
                        p = d.ToString + o
                    Case = -1
                        mkota(j) = "-" + o + mkota(j)
                        p = "-" + o
                    Case = 0
                        If mkota(j) = "" Then
                            mkota(j) = "0"
                            p = "      " + "0"
                        Else
                            mkota(j) = ""


                            Select Case b + e
                                Case < -1
                                    mkota(j) = (b + e).ToString + r
                                Case = -1
                                    mkota(j) = "-" + r
                                Case = 1
                                    mkota(j) = r
                                Case > 1
                                    mkota(j) = (b + e).ToString + r
                            End Select

                            p = "    " + ""
                            m = ""


                            Select Case b + e
                                Case < -1
                                    m = (b + e).ToString + r
                                Case = -1
                                    m = "-" + r
                                Case = 1
                                    m = r
                                Case > 1
                                    m = (b + e).ToString + r
                            End Select
                            Select Case m.Length
                                Case 0
                                    m = "    "
                                Case 1
                                    m = "   " + m
                                Case 2
                                    m = "  " + m
                                Case 3
                                    m = " " + m
                                Case 4
                                    m = m
                            End Select
                            If b + e = 0 Then
                                m = "    "
                            End If
                        End If
                    Case = 1
                        mkota(j) = o + mkota(j)
                        p = o
                    Case > 1
                        mkota(j) = d.ToString + o + mkota(j)
                        p = d.ToString + o
                End Select

                ' Pads the first-column result to four characters. Case 0 covers a first column
                ' left empty above.
                Select Case p.Length
                    Case 0
                        p = "    " + ""
                    Case 1
                        p = "   " + p
                    Case 2
                        p = "  " + p
                    Case 3
                        p = " " + p
                    Case 4
                        p = p
                End Select

                ' Overwrites mkota(j) with the padded columns. Its earlier content was only used
                ' for the emptiness test in the zero case.
                mkota(j) = p + m


                ' The constant sum ranges from -20 to 18, so it still fits the three-character
                ' column.
                d = h + i


                Select Case d
                    Case < 0
                        u = d.ToString
                    Case = 0
                        u = ""
                    Case > 0
                        u = "+" + d.ToString
                End Select
                Select Case u.Length
                    Case 1
                        u = "  " + u
                    Case 2
                        u = " " + u
                    Case 3
                        u = u
                End Select
                mkota(j) += u

                ' When both variable columns cancel, the whole answer is replaced. It becomes a
                ' lone '0' if the constant also cancels, or otherwise just the constant. Either
                ' way it is right-aligned to 11 characters, the combined width of the three
                ' columns.
                If a + c = 0 And b + e = 0 And h + i = 0 Then
                    mkota(j) = "          " + "0"
                End If
                If a + c = 0 And b + e = 0 And h + i <> 0 Then
                    mkota(j) = "        " + u
                End If

            Else

                ' The subtraction branch mirrors the addition branch, using first row minus second
                ' row for each column. For example, b=4 and e=-3 give d=7, which prints as "+7y".
                u = ""
                p = ""
                m = ""

                w = "-)"

                mkota(j) = ""

                d = b - e

                Select Case d
                    Case < -1
                        mkota(j) = d.ToString + r
                    Case = -1
                        mkota(j) = "-" + r
                    Case = 0
                        mkota(j) = ""
                    Case = 1
                        mkota(j) = "+" + r
                    Case > 0
                        mkota(j) = "+" + d.ToString + r
                End Select

                Select Case mkota(j).Length
                    Case 0
                        m = "    " + ""
                    Case 1
                        m = "   " + mkota(j)
                    Case 2
                        m = "  " + mkota(j)
                    Case 3
                        m = " " + mkota(j)
                    Case 4
                        m = mkota(j)
                End Select
                If b - e = 0 Then
                    m = "    " + ""
                End If

                d = a - c

                ' As in the addition branch, a zero first column causes the second-column term to
                ' be rebuilt without its '+' and moved into the leading position.
                Select Case d
                    Case < -1
                        mkota(j) = d.ToString + o + mkota(j)
                        p = d.ToString + o
                    Case = -1
                        mkota(j) = "-" + o + mkota(j)
                        p = "-" + o
                    Case = 0
                        If mkota(j) = "" Then
                            mkota(j) = ""
                            p = "      " + "0"
                        Else
                            mkota(j) = ""

                            Select Case b - e
                                Case < -1
                                    mkota(j) = (b - e).ToString + r
                                Case = -1
                                    mkota(j) = "-" + r
                                Case = 1
                                    mkota(j) = r
                                Case > 1
                                    mkota(j) = (b - e).ToString + r
                            End Select

                            p = "    " + ""
                            m = ""


                            Select Case b - e
                                Case < -1
                                    m = (b - e).ToString + r
                                Case = -1
                                    m = "-" + r
                                Case = 1
                                    m = r
                                Case > 1
                                    m = (b - e).ToString + r
                            End Select
                            Select Case m.Length
                                Case 0
                                    m = "    "
                                Case 1
                                    m = "   " + m
                                Case 2
                                    m = "  " + m
                                Case 3
                                    m = " " + m
                                Case 4
                                    m = m
                            End Select
                        End If
                    Case = 1
                        mkota(j) = o + mkota(j)
                        p = o
                    Case > 1
                        mkota(j) = d.ToString + o + mkota(j)
                        p = d.ToString + o
                End Select

                Select Case p.Length
                    Case 0
                        p = "    " + ""
                    Case 1
                        p = "   " + p
                    Case 2
                        p = "  " + p
                    Case 3
                        p = " " + p
                    Case 4
                        p = p
                End Select

                ' The padded columns replace mkota(j) here as well, followed by the constant
                ' column.
                mkota(j) = p + m


                d = h - i


                Select Case d
                    Case < 0
                        u = d.ToString
                    Case = 0
                        u = ""
                    Case > 0
                        u = "+" + d.ToString
                End Select
                Select Case u.Length
                    Case 1
                        u = "  " + u
                    Case 2
                        u = " " + u
                    Case 3
                        u = u
                End Select
                mkota(j) += u

                ' This applies the same full-cancellation rule as addition, now based on the
                ' differences.
                If a - c = 0 And b - e = 0 And h - i = 0 Then
                    mkota(j) = "          " + "0"
                End If
                If a - c = 0 And b - e = 0 And h - i <> 0 Then
                    mkota(j) = "        " + u
                End If

            End If
            ' The stored layout is first row, backslash, operator ('+)' or '-)'), backslash,
            ' second row. The drawing loops depend on exactly two backslashes being present.
            monst(j) = n + "\" + w + "\" + q
        Next j


        Gyou2(0, 0, monst(0), 15)
        ' Problems 1–5 form the left column, 110 pixels apart. Row one sits at the top of each
        ' block. The operator sits 30 pixels lower at x=50, with row two beside it. The rule line
        ' is drawn 72 pixels below the top and the answer 60 pixels below it.
        For j = 1 To 5
            p = ""
            w = ""
            m = ""
            sv = monst(j)

            Gyou2(0, 110 * (j - 1) + 55, "(" + j.ToString + ") ", 15)
            ' Two IndexOf calls on the backslash recover row one, the operator and row two. This
            ' works because none of the generated rows contains a backslash.
            su = sv.IndexOf("\")
            p = sv.Substring(0, su)

            sv = sv.Substring(su + 1)
            su = sv.IndexOf("\")
            w = sv.Substring(0, su)

            m = sv.Substring(su + 1)

            Gyou2(0 + 50, 110 * (j - 1) + 55 + 30, w, 15)
            Gyou2(90, 110 * (j - 1) + 55, p, 15)
            Gyou2(90, 110 * (j - 1) + 55 + 30, m, 15)
            g.DrawLine(pen1b, 50, 110 * (j - 1) + 55 + 60 + 12, 50 + 200 + 10, 110 * (j - 1) + 55 + 60 + 12)

            If RadioButton5.Checked = True Then
                Gyou2(90, 110 * (j - 1) + 55 + 60, mkota(j), 15)
            End If
        Next

        ' st shifts problems 6–10 into a right-hand column 300 pixels across. Using j-6 restarts
        ' their vertical spacing at the top.
        st = 300

        For j = 6 To 10
            p = ""
            w = ""
            m = ""
            sv = monst(j)

            Gyou2(0 + st, 110 * (j - 6) + 55, "(" + j.ToString + ") ", 15)
            su = sv.IndexOf("\")
            p = sv.Substring(0, su)

            sv = sv.Substring(su + 1)
            su = sv.IndexOf("\")
            w = sv.Substring(0, su)

            m = sv.Substring(su + 1)

            Gyou2(0 + st + 50, 110 * (j - 6) + 55 + 30, w, 15)
            Gyou2(0 + st + 50 + 40, 110 * (j - 6) + 55, p, 15)
            Gyou2(0 + st + 50 + 40, 110 * (j - 6) + 55 + 30, m, 15)
            g.DrawLine(pen1b, 0 + st + 50, 110 * (j - 6) + 55 + 60 + 12, 0 + st + 50 + 180 + 10 + 20, 110 * (j - 6) + 55 + 60 + 12)
            If RadioButton5.Checked = True Then
                Gyou2(0 + st + 50 + 40, 110 * (j - 6) + 55 + 60, mkota(j), 15)
            End If
        Next

        PictureBox1.Image = CType(img, Image)
    End Sub


    ''' <summary>
    ''' Sets ten exercises of the form c(a·q + b·k) and answers them as ac·q + bc·k. It also stores
    ''' a worked step that shows each product.
    ''' </summary>
    Sub Mon9()
        Dim a, b, c, d, e, s, x, y, su, sv, sw, j As Integer
        Dim n, o, p, q, r, k, l, m, i, h As String

        syoki()
        miti(1) = 1
        miti(10) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 460 + 150)

        monst(0) = "次の計算をしなさい。"

        For j = 1 To 10
            n = ""
            o = ""
            p = ""
            q = ""
            r = ""
            l = ""
            k = ""
            i = ""
            h = ""

            s = rnd.Next(0, 10)
            Select Case s
                Case 0 To 7
                    q = "x"
                    k = "y"
                Case 8
                    q = "a"
                    k = "b"
                Case 9
                    q = "x^"
                    k = "x"
            End Select

            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If

            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If


            ' c is drawn from ±1..9, and a result of 1 is remapped to -1. So the multiplier is
            ' never 0 or 1, and -1 comes up twice as often as any other value.
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            If c = 1 Then
                c = -1
            End If


            Select Case a
                Case < -1
                    n = a.ToString + q
                Case = -1
                    n = "-" + q
                Case 1
                    n = q
                Case > 1
                    n = a.ToString + q
            End Select

            Select Case b
                Case < -1
                    o = b.ToString + k
                Case = -1
                    o = "-" + k
                Case 1
                    o = "+" + k
                Case > 1
                    o = "+" + b.ToString + k
            End Select

            ' A multiplier of -1 prints as a lone minus sign, giving for example '-(2x+3y)'. After
            ' the remap above, the c = 1 case is never reached.
            Select Case c
                Case < -1
                    p = c.ToString
                Case = -1
                    p = "-"
                Case = 1
                    p = ""
                Case > 1
                    p = c.ToString
            End Select

            monst(j) = p + "(" + n + o + ")"


            ' Because a and c are both non-zero, the products d and e are never zero either. For
            ' example, a=3, b=-2, c=-4 turns "-4(3x-2y)" into "-12x+8y".
            d = a * c


            Select Case d
                Case < -1
                    r = d.ToString + q
                Case = -1
                    r = "-" + q
                Case = 0
                    r = ""
                Case = 1
                    r = q
                Case > 1
                    r = d.ToString + q
            End Select


            e = c * b


            Select Case e
                Case < -1
                    mkota(j) = r + e.ToString + k
                Case = -1
                    mkota(j) = r + "-" + k
                Case = 0
                    mkota(j) = r
                Case = 1
                    mkota(j) = r + "+" + k
                Case > 0
                    mkota(j) = r + "+" + e.ToString + k
            End Select

            ' The worked step wraps negative factors in parentheses. Continuing the example, it
            ' reads "-4×3x+(-4)×(-2y)".
            If a < 0 Then
                l = c.ToString + "×(" + n + ")"
            Else
                l = c.ToString + "×" + n
            End If

            If c < 0 Then
                If b < 0 Then
                    m = "+(" + c.ToString + ")×(" + o + ")"
                Else
                    m = "+(" + c.ToString + ")×" + b.ToString + k
                    ' When b is 1 the coefficient is dropped, giving for example "+3×y" rather
                    ' than "+3×1y".
                    If b = 1 Then
                        m = "+(" + c.ToString + ")×" + k
                    End If
                End If
            Else
                If b < 0 Then
                    m = "+" + c.ToString + "×(" + o + ")"
                Else
                    m = "+" + c.ToString + "×" + b.ToString + k
                    If b = 1 Then
                        m = "+" + c.ToString + "×" + k
                    End If
                End If

            End If
            stkota(j) = l + m

            stkota(j + 10) = mkota(j)

            stkota(j + 20) = ""


        Next

        Gyou2(0, 0, monst(0), 15)
        ' Lists the ten problems one per row, 55 pixels apart. When answers are shown, each one is
        ' appended after an '='.
        For j = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (j - 1) + 55, "(" + j.ToString + ") " + monst(j) + "=" + mkota(j), 15)
            Else
                Gyou2(0, 55 * (j - 1) + 55, "(" + j.ToString + ") " + monst(j), 15)
            End If
        Next
        PictureBox1.Image = CType(img, Image)
    End Sub

    ''' <summary>
    ''' Sets ten exercises of the form (a·o + b·k)×c, where the multiplier follows the bracket. The
    ''' answer uses the same products as Mon9.
    ''' </summary>
    Sub Mon10()
        Dim a, b, c, d, e, s, x, y, j As Integer
        Dim l, m, n, o, p, k, i As String

        syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 460 + 150)

        monst(0) = "次の計算をしなさい。"

        For j = 1 To 10
            l = ""
            m = ""
            n = ""
            o = ""
            p = ""
            k = ""
            i = ""

            s = rnd.Next(0, 10)
            Select Case s
                Case 0 To 7
                    o = "x"
                    k = "y"
                Case 8
                    o = "a"
                    k = "b"
                Case 9
                    o = "x^"
                    k = "x"
            End Select

            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If

            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If


            ' This uses the same draw as Mon9: c is never 0 or 1, and -1 comes up twice as often
            ' as any other value.
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            If c = 1 Then
                c = -1
            End If


            Select Case a
                Case < -1
                    l = a.ToString + o
                Case = -1
                    l = "-" + o
                Case 1
                    l = o
                Case > 1
                    l = a.ToString + o
            End Select

            Select Case b
                Case < -1
                    m = b.ToString + k
                Case = -1
                    m = "-" + k
                Case 1
                    m = "+" + k
                Case > 1
                    m = "+" + b.ToString + k
            End Select

            ' A negative multiplier is put in parentheses so it reads correctly after '×'. The c =
            ' 1 case is never reached because of the remap above.
            Select Case c
                Case < -1
                    n = "(" + c.ToString + ")"
                Case = -1
                    n = "(-1)"
                Case = 1
                    n = "0"
                Case > 1
                    n = c.ToString
            End Select

            ' For example, a=2, b=-5, c=3 gives "(2x-5y)×3" with the answer "6x-15y".
            monst(j) = "(" + l + m + ")" + "×" + n


            d = a * c


            Select Case d
                Case < -1
                    p = d.ToString + o
                Case = -1
                    p = "-" + o
                Case = 0
                    p = ""
                Case = 1
                    p = o
                Case > 1
                    p = d.ToString + o
            End Select


            e = c * b


            Select Case e
                Case < -1
                    mkota(j) = p + e.ToString + k
                Case = -1
                    mkota(j) = p + "-" + k
                Case = 0
                    mkota(j) = p
                Case = 1
                    mkota(j) = p + "+" + k
                Case > 0
                    mkota(j) = p + "+" + e.ToString + k
            End Select

            ' The worked step multiplies each term by n. In the example it reads "2x×3-5y×3", and
            ' with c=-2 it reads "2x×(-2)-5y×(-2)".
            stkota(j) = l + "×" + n + m + "×" + n


            stkota(j + 10) = mkota(j)

            stkota(j + 20) = ""

        Next

        Gyou2(0, 0, monst(0), 15)
        For j = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (j - 1) + 55, "(" + j.ToString + ") " + monst(j) + "=" + mkota(j), 15)
            Else
                Gyou2(0, 55 * (j - 1) + 55, "(" + j.ToString + ") " + monst(j), 15)
            End If
        Next
        PictureBox1.Image = CType(img, Image)
    End Sub


    ''' <summary>
    ''' Sets ten exercises that multiply a two-term bracket by a reduced fraction c/d. Each answer
    ''' coefficient is reduced to an integer or to a '#numerator/denominator#' fraction.
    ''' </summary>
    Sub Mon11()
        Dim a, b, c, d, e, f, h, i, j, ss, su, sv, sw As Integer
        Dim n, o, p, q, r, l, m, k As String

        syoki()
        miti(1) = 1
        miti(10) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 460 + 150)

        monst(0) = "次の計算をしなさい。"

        For j = 1 To 10
            n = ""
            p = ""
            r = ""
            q = ""
            o = ""
            m = ""
            l = ""
            k = ""

            ss = rnd.Next(0, 10)
            Select Case ss
                Case 0 To 7
                    r = "x"
                    m = "y"
                Case 8
                    r = "a"
                    m = "b"
                Case 9
                    r = "x^"
                    m = "x"
            End Select

            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If

            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If


            Select Case a
                Case < -1
                    n = a.ToString + r
                Case = -1
                    n = "-" + r
                Case 1
                    n = r
                Case > 1
                    n = a.ToString + r
            End Select

            Select Case b
                Case < -1
                    p = b.ToString + m
                Case = -1
                    p = "-" + m
                Case 1
                    p = "+" + m
                Case > 1
                    p = "+" + b.ToString + m
            End Select

            ' Draws a numerator and a denominator from 1..9 until the reduced fraction is not a
            ' whole number, that is, until f ≠ 1. For example, 6/3 reduces to 2/1 and is rejected,
            ' while 4/6 is kept.
            Do
                c = rnd.Next(1, 10)
                d = rnd.Next(1, 10)

                e = c
                f = d
                h = 1
                ' Trial division by 1..10 leaves h as the largest common divisor up to 10. With
                ' both values at most 9, this is their greatest common divisor.
                For i = 1 To 10
                    If e Mod i = 0 And f Mod i = 0 Then
                        h = i
                    End If
                Next
                e = e \ h
                f = f \ h
            Loop While (f = 1)

            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If

            ' Reduces again after the sign flip, so c/d ends in lowest terms with the sign carried
            ' on c. Mod keeps the sign of the dividend, so a negative c still tests as divisible.
            ' For example, -4/6 becomes -2/3.
            e = c
            f = d
            h = 1
            For i = 1 To 10
                If e Mod i = 0 And f Mod i = 0 Then
                    h = i
                End If
            Next

            e = e \ h
            f = f \ h

            c = e
            d = f

            ' The fraction is written with its sign in front of the '#' markers. k holds the
            ' multiplier as it appears in the worked step, and a negative one is enclosed by two
            ' extra characters.
            If d = 1 Then
                l = c.ToString
            Else
                If c < 0 Then
                    l = "-#" + Math.Abs(c).ToString + "/" + d.ToString + "#"
                    k = "Í" + l + "Ì"
                Else
                    l = "#" + Math.Abs(c).ToString + "/" + d.ToString + "#"
                    k = l

                End If
            End If

            monst(j) = l + "(" + n + p + ")"
            ' The first coefficient is a·c over d, reduced by the same divisor search. Since d is
            ' at most 9, testing divisors up to 10 is enough. For example, c/d = -2/3 with a=3
            ' gives -6/3, then h=3, then "-2x".
            e = a * c

            f = d
            h = 1

            For i = 1 To 10
                If e Mod i = 0 And f Mod i = 0 Then
                    h = i
                End If
            Next

            e = e \ h
            f = f \ h

            ' A reduced denominator of 1 prints as an integer coefficient with the usual ±1
            ' shortcuts. Any other denominator prints as a signed fraction placed before the
            ' letter.
            If f = 1 Then
                Select Case e
                    Case < -1
                        mkota(j) = e.ToString + r
                    Case = -1
                        mkota(j) = "-" + r
                    Case = 0
                        mkota(j) = ""
                    Case = 1
                        mkota(j) = r
                    Case > 1
                        mkota(j) = e.ToString + r
                End Select
            Else
                If e < 0 Then
                    mkota(j) = "-#" + Math.Abs(e).ToString + "/" + f.ToString + "#" + r
                Else
                    mkota(j) = "#" + Math.Abs(e).ToString + "/" + f.ToString + "#" + r
                End If
                If e = 0 Then
                    mkota(j) = ""
                End If
            End If

            ' The second coefficient is b·c over d. A positive value gets a leading '+' because it
            ' follows the first term. Continuing the example, b=5 gives -10/3, and the answer
            ' becomes "-2x-#10/3#y".
            e = b * c

            f = d
            h = 1

            For i = 1 To 10
                If e Mod i = 0 And f Mod i = 0 Then
                    h = i
                End If
            Next

            e = e \ h
            f = f \ h

            If f = 1 Then
                Select Case e
                    Case < -1
                        mkota(j) += e.ToString + m
                    Case = -1
                        mkota(j) += "-" + m
                    Case = 0
                        mkota(j) += ""
                    Case = 1
                        mkota(j) += "+" + m
                    Case > 1
                        mkota(j) += "+" + e.ToString + m
                End Select
            Else
                If e < 0 Then
                    mkota(j) += "-#" + Math.Abs(e).ToString + "/" + f.ToString + "#" + m
                Else
                    mkota(j) += "+#" + Math.Abs(e).ToString + "/" + f.ToString + "#" + m
                End If
                If e = 0 Then
                    mkota(j) += ""
                End If
            End If

            ' An empty answer is shown as "0" rather than as a blank after '='.
            If mkota(j) = "" Then
                mkota(j) = "0"
            End If

            ' For the worked step, a negative first factor is put in parentheses. A positive
            ' second factor loses the '+' it carried as a bracket term, because it now follows
            ' '×'.
            If a < 0 Then
                n = "(" + n + ")"
            Else
                n = n
            End If

            If b < 0 Then
                p = "(" + p + ")"
            Else
                p = p.Replace("+", "")
            End If

            ' The worked step multiplies the fraction into each term, for example "-#2/3#×3x+"
            ' followed by k, '×', then 5y.
            stkota(j) = l + "×" + n + "+" + k + "×" + p

            stkota(j + 10) = mkota(j)

            stkota(j + 20) = ""


        Next

        ' The heading is passed to Gyou2 with 30 as its last argument, where the exercise rows
        ' pass 15.
        Gyou2(0, 0, monst(0), 30)
        For j = 1 To 10

            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (j - 1) + 55, "(" + j.ToString + ") " + monst(j) + "=" + mkota(j), 15)
            Else
                Gyou2(0, 55 * (j - 1) + 55, "(" + j.ToString + ") " + monst(j), 15)
            End If
        Next
        PictureBox1.Image = CType(img, Image)
    End Sub
End Class
