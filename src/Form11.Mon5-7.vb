' Builds sets of ten random problems that add or subtract two polynomials and draws them, with
' their answers when RadioButton5 is checked. Each method calls syoki, sets entries of miti, and
' paints the area at 0,0 sized 600 by 610 white with g. It then loops tn from 1 to 10, filling the
' shared arrays monst(tn) with problem text and mkota(tn) with the answer; monst(0) holds the
' heading line. Mon5 stacks two binomials in columns with a "+)" or "-)" marker and packs each
' problem into backslash-separated fields that its drawing loop splits apart again. Mon6 and Mon7
' put two parenthesized trinomials on one line and also store an expanded form and the answer in
' stkota. Each method assigns img to PictureBox1 once all drawing is done.
Partial Public Class Form11
    Inherits System.Windows.Forms.Form

#Region "5"
    ''' <summary>
    ''' Makes ten column-style problems: a line of two terms written above a second line of one or
    ''' two terms. The answer for each is stored as padded text, so each term lines up under the
    ''' matching column.
    ''' </summary>
    Sub Mon5()

        syoki()


        miti(1) = 4


        ' Blanks the whole drawing area so nothing from a previous set shows through.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim r, c, a, b, d, e, tn As Integer
        Dim x1 As String = ""
        Dim x2 As String = ""
        Dim x3 As String = ""
        Dim x4 As String = ""
        Dim x5 As String = ""
        Dim spase As String = ""
        Dim spase2 As String = ""
        Dim spase3 As String = ""
        Dim eq1 As String = ""
        Dim eq2 As String = ""
        Dim ss As String = ""
        ' tn runs from 1 to 10 and indexes monst and mkota. Index 0 of monst is kept for the
        ' heading.
        tn = 1

        Do
            '文字のセット
            x1 = ""
            x2 = ""
            x3 = ""
            x4 = ""
            x5 = ""
            spase = ""
            spase2 = ""
            spase3 = ""
            ' The pair of letters is picked at random: values 0 to 7 (eight in ten) give "x" and
            ' "y", 8 gives "a" and "b", and 9 gives "x^" and "x".
            r = rnd.Next(0, 10)
            Select Case r
                Case 0 To 7
                    x1 = "x"
                    x5 = "y"
                Case Is = 8
                    x1 = "a"
                    x5 = "b"
                Case Is = 9
                    x1 = "x^"
                    x5 = "x"

            End Select
            ' Each coefficient has a size from 1 to 9 and a random sign, so it is never zero.
            ' Every problem therefore has a first term on both lines.
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            Else
                a = a
            End If
            ' A coefficient of 1 is dropped and -1 becomes a bare "-". The leading term has no
            ' "+", so 3 gives "3x" and -1 gives "-x".
            Select Case a
                Case Is < -1
                    x2 = a.ToString & x1
                Case = -1
                    x2 = "-" & x1
                Case = 1
                    x2 = x1
                Case Is > 1
                    x2 = a.ToString & x1
            End Select

            b = rnd.Next(1, 10)

            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            Else
                b = b
            End If
            ' The second term always carries its sign, since it follows another term. For example,
            ' b = 1 gives "+y" and b = -4 gives "-4y".
            Select Case b
                Case Is < -1
                    x4 = b.ToString & x5
                Case = -1
                    x4 = "-" & x5
                Case = 1
                    x4 = "+" & x5
                Case Is > 1
                    x4 = "+" & b.ToString & x5
            End Select

            c = rnd.Next(1, 10)

            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            Else
                c = c
            End If
            Select Case c
                Case Is < -1
                    x3 = c.ToString & x1
                Case = -1
                    x3 = "-" & x1
                Case = 1
                    x3 = x1
                Case Is > 1
                    x3 = c.ToString & x1
            End Select

            ' rnd.Next(1, 20) gives 1 to 19, so d runs from -9 to 9 and can be zero. In that case
            ' the lower line has only its first term.
            d = rnd.Next(1, 20) - 10

            Select Case d
                Case Is < -1
                    spase = d.ToString & x5
                Case = -1
                    spase = "-" & x5
                Case = 0
                    spase = ""
                Case = 1
                    spase = "+" & x5
                Case Is > 1
                    spase = "+" & d.ToString & x5
            End Select

            ' Right-aligns each term in a field four characters wide by adding spaces in front.
            ' For example, "-x" becomes "  -x". Empty strings and anything longer than four
            ' characters are left as they are.
            Select Case x2.Length
                Case 1
                    x2 = "   " & x2
                Case 2
                    x2 = "  " & x2
                Case 3
                    x2 = " " & x2
                Case 4
                    x2 = x2
            End Select
            Select Case x4.Length
                Case 1
                    x4 = "   " & x4
                Case 2
                    x4 = "  " & x4
                Case 3
                    x4 = " " & x4
                Case 4
                    x4 = x4
            End Select
            ' eq1 is the upper line and eq2 the lower line. Both are made of two four-character
            ' fields, so their terms line up.
            eq1 = x2 & x4
            'x3
            Select Case x3.Length
                Case 1
                    x3 = "   " & x3
                Case 2
                    x3 = "  " & x3
                Case 3
                    x3 = " " & x3
                Case 4
                    x3 = x3
            End Select
            Select Case spase.Length
                Case 1
                    spase = "   " & spase
                Case 2
                    spase = "  " & spase
                Case 3
                    spase = " " & spase
                Case 4
                    spase = spase
            End Select
            eq2 = x3 & spase
            ' A coin flip decides whether this problem is an addition (marker "+)") or a
            ' subtraction (marker "-)").
            If rnd.Next(0, 2) < 1 Then
                ss = "+)"

                mkota(tn) = ""

                ' The second-column result is worked out first. The first-column step below then
                ' needs to know whether it came out empty.
                e = (b + d)

                Select Case e
                    Case Is < -1
                        mkota(tn) = e.ToString & x5
                    Case = -1
                        mkota(tn) = "-" & x5
                    Case = 0
                        mkota(tn) = ""
                    Case = 1
                        mkota(tn) = "+" & x5
                    Case Is > 1
                        mkota(tn) = "+" & e.ToString & x5
                End Select
                Select Case mkota(tn).Length
                    Case 1
                        spase3 = "   " & mkota(tn)
                    Case 2
                        spase3 = "  " & mkota(tn)
                    Case 3
                        spase3 = " " & mkota(tn)
                    Case 4
                        spase3 = mkota(tn)
                End Select

                ' e is the combined coefficient of the first letter. It is prefixed to the
                ' second-column text already held in mkota(tn), while spase2 keeps the same term
                ' on its own for padding.
                e = (a + c)

                Select Case e
                    Case Is < -1
                        mkota(tn) = e.ToString & x1 & mkota(tn)
                        spase2 = e.ToString & x1
                    Case = -1
                        mkota(tn) = "-" & x1 & mkota(tn)
                        spase2 = "-" & x1
                    Case = 0
                        ' If both columns cancel, the answer is a single "0". It is padded with
                        ' six spaces so it sits under the terms instead of at the left edge.
                        If mkota(tn) = "" Then
                            mkota(tn) = "0"
                            spase2 = "      " & "0"
                        Else
                            mkota(tn) = ""
                            Select Case b + d
                                Case Is < -1
                                    mkota(tn) = (b + d).ToString & x5
                                Case = -1
                                    mkota(tn) = "-" & x5
                                Case = 1
                                    mkota(tn) = x5
                                Case Is > 1
                                    mkota(tn) = (b + d).ToString & x5
                            End Select

                            spase2 = "    "
                            spase3 = ""
                            Select Case b + d
                                Case Is < -1
                                    spase3 = (b + d).ToString & x5
                                Case = -1
                                    spase3 = "-" & x5
                                Case = 1
                                    spase3 = x5
                                Case Is > 1
                                    spase3 = (b + d).ToString & x5
                            End Select
                            Select Case spase3.Length
                                Case 1
                                    spase3 = "   " & spase3
                                Case 2
                                    spase3 = "  " & spase3
                                Case 3
                                    spase3 = " " & spase3
                                Case 4
                                    spase3 = spase3
                            End Select


                        End If
                    Case = 1
                        mkota(tn) = x1 & mkota(tn)
                        spase2 = x1
                    Case Is > 1
                        mkota(tn) = e.ToString & x1 & mkota(tn)
                        spase2 = e.ToString & x1
                End Select
                ' After padding, mkota(tn) is overwritten with the two aligned fields. This drops
                ' the unpadded text built above, so the stored answer is the layout that gets
                ' drawn.
                Select Case spase2.Length
                    Case 1
                        spase2 = "   " & spase2
                    Case 2
                        spase2 = "  " & spase2
                    Case 3
                        spase2 = " " & spase2
                    Case 4
                        spase2 = spase2
                End Select
                mkota(tn) = spase2 & spase3
            Else
                ' Subtraction follows the same steps with b - d and a - c. For example, a = 5, c =
                ' 7, b = -3, d = -3 gives e = -2, then "-2x" and an empty second column, so the
                ' answer is " -2x".
                spase2 = ""
                spase3 = ""
                ss = "-)"

                mkota(tn) = ""

                e = (b - d)

                Select Case e
                    Case Is < -1
                        mkota(tn) = e.ToString & x5
                    Case = -1
                        mkota(tn) = "-" & x5
                    Case = 0
                        mkota(tn) = ""
                    Case = 1
                        mkota(tn) = "+" & x5
                    ' Coming after Case = 1, this branch is reached only by values of 2 or more.
                    Case Is > 0
                        mkota(tn) = "+" & e.ToString & x5
                End Select
                Select Case mkota(tn).Length
                    Case 1
                        spase3 = "   " & mkota(tn)
                    Case 2
                        spase3 = "  " & mkota(tn)
                    Case 3
                        spase3 = " " & mkota(tn)
                    Case 4
                        spase3 = mkota(tn)
                End Select
                e = (a - c)

                Select Case e
                    Case Is < -1
                        mkota(tn) = e.ToString & x1 & mkota(tn)
                        spase2 = e.ToString & x1
                    Case = -1
                        mkota(tn) = "-" & x1 & mkota(tn)
                        spase2 = "-" & x1
                    Case = 0
                        If mkota(tn) = "" Then
                            mkota(tn) = "0"
                            spase2 = "      " & "0"
                        Else
                            mkota(tn) = ""
                            Select Case b - d
                                Case Is < -1
                                    mkota(tn) = (b - d).ToString & x5
                                Case = -1
                                    mkota(tn) = "-" & x5
                                Case = 1
                                    mkota(tn) = x5
                                Case Is > 1
                                    mkota(tn) = (b - d).ToString & x5
                            End Select

                            spase2 = "    "
                            spase3 = ""
                            Select Case b - d
                                Case Is < -1
                                    spase3 = (b - d).ToString & x5
                                Case = -1
                                    spase3 = "-" & x5
                                Case = 1
                                    spase3 = x5
                                Case Is > 1
                                    spase3 = (b - d).ToString & x5
                            End Select
                            Select Case spase3.Length
                                Case 1
                                    spase3 = "   " & spase3
                                Case 2
                                    spase3 = "  " & spase3
                                Case 3
                                    spase3 = " " & spase3
                                Case 4
                                    spase3 = spase3
                            End Select


                        End If
                    Case = 1
                        mkota(tn) = x1 & mkota(tn)
                        spase2 = x1
                    Case Is > 1
                        mkota(tn) = e.ToString & x1 & mkota(tn)
                        spase2 = e.ToString & x1
                End Select
                Select Case spase2.Length
                    Case 1
                        spase2 = "   " & spase2
                    Case 2
                        spase2 = "  " & spase2
                    Case 3
                        spase2 = " " & spase2
                    Case 4
                        spase2 = spase2
                End Select
                mkota(tn) = spase2 & spase3

            End If
            ' Packs the upper line, the marker and the lower line into one string split by
            ' backslashes. The drawing loop finds the two separators with IndexOf, so no field may
            ' contain a backslash.
            monst(tn) = eq1 & "\" & ss & "\" & eq2

            tn += 1

        Loop Until tn > 10
        '問題を表示
        Gyou2(0, 0, monst(0), 15)
        ' Problems 1 to 5 go in the left column, each 110 pixels below the previous one. For i = 3
        ' the base y is 275: the upper line is at 275, the marker and lower line at 305, the
        ' answer at 335, and the rule at 347.
        For i = 1 To 5 Step 1
            eq1 = ""
            ss = ""
            eq2 = ""
            Dim smon As String = monst(i)


            Gyou2(0, 55 + 110 * (i - 1), "(" & i.ToString & ") ", 15)
            Dim p As Integer
            'x2
            p = smon.IndexOf("\")
            eq1 = smon.Substring(0, p)
            smon = smon.Substring(p + 1)
            'ss
            p = smon.IndexOf("\")
            ss = smon.Substring(0, p)
            eq2 = smon.Substring(p + 1)
            Gyou2(50, 55 + 110 * (i - 1) + 30, ss, 15)
            Gyou2(50 + 40, 55 + 110 * (i - 1), eq1, 15)
            Gyou2(50 + 40, 55 + 110 * (i - 1) + 30, eq2, 15)
            ' The rule under each problem runs from x = 50 to x = 230, covering the marker and
            ' both term fields.
            g.DrawLine(pen1b, 50, 55 + 110 * (i - 1) + 30 + 42, 50 + 180, 55 + 110 * (i - 1) + 30 + 42)
            ' Answers are drawn only when RadioButton5 is checked. Otherwise the problems appear
            ' without them.
            If RadioButton5.Checked Then
                Gyou2(50 + 40, 55 + 110 * (i - 1) + 30 + 30, mkota(i), 15)
            End If


        Next

        ' a no longer holds a coefficient here. It is reused as the 300-pixel x offset for the
        ' right column, which shows problems 6 to 10 using row index i - 6.
        a = 300
        For i = 6 To 10 Step 1
            eq1 = ""
            ss = ""
            eq2 = ""
            Dim smon As String = monst(i)
            Gyou2(0 + a, 55 + 110 * (i - 6), "(" & i.ToString & ") ", 15)
            Dim p As Integer
            'x2
            p = smon.IndexOf("\")
            eq1 = smon.Substring(0, p)
            smon = smon.Substring(p + 1)
            'ss
            p = smon.IndexOf("\")
            ss = smon.Substring(0, p)
            eq2 = smon.Substring(p + 1)
            Gyou2(50 + a, 55 + 110 * (i - 6) + 30, ss, 15)
            Gyou2(50 + a + 40, 55 + 110 * (i - 6), eq1, 15)
            Gyou2(50 + a + 40, 55 + 110 * (i - 6) + 30, eq2, 15)
            g.DrawLine(pen1b, 50 + a, 55 + 110 * (i - 6) + 30 + 42, 50 + a + 180, 55 + 110 * (i - 6) + 30 + 42)
            If RadioButton5.Checked Then
                Gyou2(50 + a + 40, 55 + 110 * (i - 6) + 30 + 30, mkota(i), 15)
            End If

        Next
        PictureBox1.Image = img
    End Sub
#End Region

#Region "6"
    ''' <summary>
    ''' Makes ten problems that add two parenthesized expressions, each holding a first-letter term,
    ''' a second-letter term and a constant in random order. It also stores, in stkota, the
    ''' expression with the parentheses removed.
    ''' </summary>
    Sub Mon6()
        syoki()

        miti(1) = 1
        miti(10) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim r, a, b, c, d, e, f, g1, h1 As Integer
        Dim x1 As String = ""
        Dim x2 As String = ""
        Dim x3 As String = 22
        Dim x4 As String = ""
        Dim x5 As String = ""
        Dim x51 As String = ""
        Dim x52 As String = ""
        Dim x53 As String = ""
        Dim a1 As String = ""
        Dim a2 As String = ""
        Dim a3 As String = ""
        Dim tn As Integer = 1
        Do
            r = rnd.Next(0, 10)
            Select Case r
                Case 0 To 7
                    x1 = "x"
                    x4 = "y"
                Case = 8
                    x1 = "a"
                    x4 = "b"
                Case = 9
                    x1 = "x^"
                    x4 = "x"
            End Select
            ' Six coefficients, each with a size from 1 to 9 and a random sign. a and b go with
            ' the first letter, c and d with the second, and g1 and h1 are the constants. None of
            ' them can be zero.
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then d = -1 * d

            g1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then g1 = -1 * g1
            h1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then h1 = -1 * h1
            ' Every term is first built with its sign shown. The one chosen to lead inside the
            ' parentheses then has its "+" stripped.
            Select Case a
                Case Is < -1
                    a1 = a.ToString & x1
                Case = -1
                    a1 = "-" & x1
                Case = 1
                    a1 = "+" & x1
                Case Is > 1
                    a1 = "+" & a.ToString & x1
            End Select
            'x2
            Select Case c
                Case Is < -1
                    x2 = c.ToString & x4
                Case = -1
                    x2 = "-" & x4
                Case = 1
                    x2 = "+" & x4
                Case Is > 1
                    x2 = "+" & c.ToString & x4
            End Select
            Select Case g1
                Case Is < 0
                    a2 = g1.ToString
                Case = 0
                    a2 = ""
                Case Is > 0
                    a2 = "+" & g1.ToString
            End Select
            ' r picks which of the three terms leads, and that term's "+" is removed. A second
            ' coin flip orders the other two. For example, r = 1, c = 4, a = -2, g1 = 5 and a flip
            ' of 1 give "(4y+5-2x)".
            r = rnd.Next(0, 3)
            Select Case r
                Case 0
                    a1 = a1.Replace("+", "")
                    Select Case rnd.Next(0, 2)
                        Case 0
                            x5 = "(" & a1 & x2 & a2 & ")"
                        Case 1
                            x5 = "(" & a1 & a2 & x2 & ")"
                    End Select
                Case 1
                    x2 = x2.Replace("+", "")
                    Select Case rnd.Next(0, 2)
                        Case 0
                            x5 = "(" & x2 & a1 & a2 & ")"
                        Case 1
                            x5 = "(" & x2 & a2 & a1 & ")"
                    End Select
                Case 2
                    a2 = a2.Replace("+", "")
                    Select Case rnd.Next(0, 2)
                        Case 0
                            x5 = "(" & a2 & a1 & x2 & ")"
                        Case 1
                            x5 = "(" & a2 & x2 & a1 & ")"
                    End Select
            End Select
            ' The second parenthesis is built the same way from b, d and h1, in x3, x53 and a3.
            Select Case b
                Case Is < -1
                    x3 = b.ToString & x1
                Case = -1
                    x3 = "-" & x1
                Case = 1
                    x3 = "+" & x1
                Case Is > 1
                    x3 = "+" & b.ToString & x1
            End Select
            Select Case d
                Case Is < -1
                    x53 = d.ToString & x4
                Case = -1
                    x53 = "-" & x4
                Case = 1
                    x53 = "+" & x4
                Case Is > 1
                    x53 = "+" & d.ToString & x4
            End Select
            Select Case h1
                Case Is < 0
                    a3 = h1.ToString
                Case = 0
                    a3 = ""
                Case Is > 0
                    a3 = "+" & h1.ToString
            End Select
            r = rnd.Next(0, 3)
            Select Case r
                Case 0
                    x3 = x3.Replace("+", "")
                    Select Case rnd.Next(0, 2)
                        Case 0
                            x52 = "(" & x3 & x53 & a3 & ")"
                        Case 1
                            x52 = "(" & x3 & a3 & x53 & ")"
                    End Select
                Case 1
                    x53 = x53.Replace("+", "")
                    Select Case rnd.Next(0, 2)
                        Case 0
                            x52 = "(" & x53 & x3 & a3 & ")"
                        Case 1
                            x52 = "(" & x53 & a3 & x3 & ")"
                    End Select
                Case 2
                    a3 = a3.Replace("+", "")
                    Select Case rnd.Next(0, 2)
                        Case 0
                            x52 = "(" & a3 & x3 & x53 & ")"
                        Case 1
                            x52 = "(" & a3 & x53 & x3 & ")"
                    End Select
            End Select

            ' The two groups are joined by "+" to form the problem text.
            monst(tn) = x5 & "+" & x52
            'kotae
            e = a + b

            ' The answer combines like terms. e is the first-letter coefficient, formatted with 1
            ' and -1 written without the digit; zero gives an empty string.
            Select Case e
                Case Is < -1
                    x51 = e.ToString & x1
                Case = -1
                    x51 = "-" & x1
                Case = 0
                    x51 = ""
                Case = 1
                    x51 = x1
                Case Is > 1
                    x51 = e.ToString & x1
            End Select

            f = c + d
            ' When the first-letter term vanishes, the second-letter term leads and gets no "+".
            ' If that term is zero as well it becomes "0", which marks that both letter terms
            ' cancelled.
            If e = 0 Then
                Select Case f
                    Case Is < -1
                        x52 = f.ToString & x4
                    Case = -1
                        x52 = "-" & x4
                    Case = 0
                        x52 = "0"
                    Case = 1
                        x52 = x4
                    Case Is > 1
                        x52 = f.ToString & x4
                End Select
            Else
                Select Case f
                    Case Is < -1
                        x52 = f.ToString & x4
                    Case = -1
                        x52 = "-" & x4
                    Case = 0
                        x52 = ""
                    Case = 1
                        x52 = "+" & x4
                    Case Is > 1
                        x52 = "+" & f.ToString & x4
                End Select
            End If
            mkota(tn) = x51 & x52
            ' A "0" here means both letter terms cancelled, so the answer is just the constant
            ' sum. For example, a = 2, b = -2, c = 3, d = -3, g1 = 4, h1 = 1 gives "5".
            If mkota(tn) = "0" Then
                Select Case g1 + h1
                    Case Is < 0
                        mkota(tn) = (g1 + h1).ToString
                    Case = 0
                        mkota(tn) = "0"
                    Case Is > 0
                        mkota(tn) = (g1 + h1).ToString
                End Select
            Else
                ' Otherwise the constant sum is appended with its sign, and nothing is added when
                ' it is zero.
                Select Case g1 + h1
                    Case Is < 0
                        mkota(tn) = mkota(tn) & (g1 + h1).ToString
                    Case = 0
                        mkota(tn) = mkota(tn)
                    Case Is > 0
                        mkota(tn) = mkota(tn) & "+" & (g1 + h1).ToString
                End Select
            End If
            ' Restores signs for the expanded form: the first term has no "+" and every other
            ' positive term gets one back. These restorations are needed because the leader of
            ' each group may have had its "+" stripped above.
            If a > 0 And (a1.IndexOf("+") >= 0) Then a1 = a1.Substring(1)
            If b > 0 And x3.IndexOf("+") < 0 Then x3 = "+" & x3
            If c > 0 And x2.IndexOf("+") < 0 Then x2 = "+" & x2
            If d > 0 And x53.IndexOf("+") < 0 Then x53 = "+" & x53
            If g1 > 0 And a2.IndexOf("+") < 0 Then a2 = "+" & a2
            If h1 > 0 And a3.IndexOf("+") < 0 Then a3 = "+" & a3

            ' stkota uses three groups per problem: tn holds the expanded expression, tn + 10 the
            ' answer, and tn + 20 is cleared. The array therefore needs indexes up to 30.
            stkota(tn + 20) = ""
            ' Without parentheses, the sum is just the six terms in a fixed order. For example,
            ' "3x" & "-2x" & "+4y" & "+y" & "-5" & "+7" gives "3x-2x+4y+y-5+7".
            stkota(tn) = a1 & x3 & x2 & x53 & a2 & a3
            stkota(tn + 10) = mkota(tn)
            tn += 1
        Loop Until tn > 10
        '問題を表示
        Gyou2(0, 0, monst(0), 15)
        ' All ten problems go in one column, 55 pixels apart. "=" and the answer are appended only
        ' when RadioButton5 is checked.
        For i = 1 To 10 Step 1
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
            End If

        Next
        PictureBox1.Image = img
    End Sub
#End Region

#Region "7"
    ''' <summary>
    ''' Makes ten problems that subtract one parenthesized expression from another. The stored
    ''' expanded form has every term of the second group negated.
    ''' </summary>
    Sub Mon7()


        syoki()


        miti(1) = 1
        miti(10) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim r, a, b, c, d, e, f, g1, h1 As Integer
        Dim x1 As String = ""
        Dim x2 As String = ""
        Dim x3 As String = ""
        Dim x4 As String = ""
        Dim x5 As String = ""
        Dim x51 As String = ""
        Dim x52 As String = ""
        Dim a1 As String = ""
        Dim a2 As String = ""
        Dim a21 As String = ""
        Dim a22 As String = ""
        Dim a1a As String = ""
        Dim xa As String = ""
        Dim a2b As String = ""
        Dim a2a As String = ""


        Dim tn As Integer = 1
        Do
            r = rnd.Next(0, 10)
            Select Case r
                Case 0 To 7
                    x1 = "x"
                    x4 = "y"
                Case = 8
                    x1 = "a"
                    x4 = "b"
                Case = 9
                    x1 = "x^"
                    x4 = "x"
            End Select
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then d = -1 * d

            g1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then g1 = -1 * g1
            h1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then h1 = -1 * h1
            Select Case a
                Case Is < -1
                    a1 = a.ToString & x1
                    ' a1a keeps the first term with no "+", for use as the opening term of the
                    ' expanded form.
                    a1a = a1
                Case = -1
                    a1 = "-" & x1
                    a1a = a1
                Case = 1
                    a1 = "+" & x1
                    a1a = x1
                Case Is > 1
                    a1 = "+" & a.ToString & x1
                    a1a = a.ToString & x1
            End Select
            'x2
            Select Case c
                Case Is < -1
                    x2 = c.ToString & x4
                Case = -1
                    x2 = "-" & x4
                Case = 1
                    x2 = "+" & x4
                Case Is > 1
                    x2 = "+" & c.ToString & x4
            End Select
            ' xa saves the signed second-letter term before x2 can lose its "+" or be reused for
            ' the b term below.
            xa = x2
            Select Case g1
                Case Is < 0
                    a2 = g1.ToString
                Case = 0
                    a2 = ""
                Case Is > 0
                    a2 = "+" & g1.ToString
            End Select
            ' a2b saves the signed constant before a2 is reused for h1.
            a2b = a2
            r = rnd.Next(0, 3)
            Select Case r
                Case 0
                    a1 = a1.Replace("+", "")
                    Select Case rnd.Next(0, 2)
                        Case 0
                            x5 = "(" & a1 & x2 & a2 & ")"
                        Case 1
                            x5 = "(" & a1 & a2 & x2 & ")"
                    End Select
                Case 1
                    x2 = x2.Replace("+", "")
                    Select Case rnd.Next(0, 2)
                        Case 0
                            x5 = "(" & x2 & a1 & a2 & ")"
                        Case 1
                            x5 = "(" & x2 & a2 & a1 & ")"
                    End Select
                Case 2
                    a2 = a2.Replace("+", "")
                    Select Case rnd.Next(0, 2)
                        Case 0
                            x5 = "(" & a2 & a1 & x2 & ")"
                        Case 1
                            x5 = "(" & a2 & x2 & a1 & ")"
                    End Select
            End Select
            ' x2 is reused for the first-letter term of the second group. a21 is the same term
            ' with its sign flipped, as it appears once the parentheses are removed after "-". For
            ' example, b = 3 gives "+3x" and "-3x", and b = -1 gives "-x" and "+x".
            Select Case b
                Case Is < -1
                    x2 = b.ToString & x1
                    a21 = "+" & (Math.Abs(b)).ToString & x1
                Case = -1
                    x2 = "-" & x1
                    a21 = "+" & x1
                Case = 1
                    x2 = "+" & x1
                    a21 = "-" & x1
                Case Is > 1
                    x2 = "+" & b.ToString & x1
                    a21 = "-" & (Math.Abs(b)).ToString & x1
            End Select
            Select Case d
                Case Is < -1
                    x3 = d.ToString & x4
                    a22 = "+" & (Math.Abs(d)).ToString & x4
                Case = -1
                    x3 = "-" & x4
                    a22 = "+" & x4
                Case = 1
                    x3 = "+" & x4
                    a22 = "-" & x4
                Case Is > 1
                    x3 = "+" & d.ToString & x4
                    a22 = "-" & (Math.Abs(d)).ToString & x4
            End Select
            ' a2a is the constant of the second group with its sign flipped. For example, h1 = 6
            ' gives "-6".
            Select Case h1
                Case Is < 0
                    a2 = h1.ToString
                    a2a = "+" & (Math.Abs(h1)).ToString
                Case = 0
                    a2 = ""
                    a2a = ""
                Case Is > 0
                    a2 = "+" & h1.ToString
                    a2a = "-" & (Math.Abs(h1)).ToString
            End Select
            r = rnd.Next(0, 3)
            Select Case r
                Case 0
                    x2 = x2.Replace("+", "")
                    Select Case rnd.Next(0, 2)
                        Case 0
                            x52 = "(" & x2 & x3 & a2 & ")"
                        Case 1
                            x52 = "(" & x2 & a2 & x3 & ")"
                    End Select
                Case 1
                    x3 = x3.Replace("+", "")
                    Select Case rnd.Next(0, 2)
                        Case 0
                            x52 = "(" & x3 & x2 & a2 & ")"
                        Case 1
                            x52 = "(" & x3 & a2 & x2 & ")"
                    End Select
                Case 2
                    a2 = a2.Replace("+", "")
                    Select Case rnd.Next(0, 2)
                        Case 0
                            x52 = "(" & a2 & x2 & x3 & ")"
                        Case 1
                            x52 = "(" & a2 & x3 & x2 & ")"
                    End Select
            End Select

            ' The two groups are joined by "-" to form the problem text.
            monst(tn) = x5 & "-" & x52
            'kotae
            e = a - b

            Select Case e
                Case Is < -1
                    x51 = e.ToString & x1
                Case = -1
                    x51 = "-" & x1
                Case = 0
                    x51 = ""
                Case = 1
                    x51 = x1
                Case Is > 1
                    x51 = e.ToString & x1
            End Select

            f = c - d
            If e = 0 Then
                Select Case f
                    Case Is < -1
                        x52 = f.ToString & x4
                    Case = -1
                        x52 = "-" & x4
                    Case = 0
                        x52 = "0"
                    Case = 1
                        x52 = x4
                    Case Is > 1
                        x52 = f.ToString & x4
                End Select
            Else
                Select Case f
                    Case Is < -1
                        x52 = f.ToString & x4
                    Case = -1
                        x52 = "-" & x4
                    Case = 0
                        x52 = ""
                    Case = 1
                        x52 = "+" & x4
                    Case Is > 1
                        x52 = "+" & f.ToString & x4
                End Select
            End If
            mkota(tn) = x51 & x52
            ' For example, a = 4, b = 4 cancel the first letter. c = 2, d = -3 then give an
            ' unsigned "5y", and g1 = 1, h1 = 6 append -5, so the answer is "5y-5".
            If mkota(tn) = "0" Then
                Select Case g1 - h1
                    Case Is < 0
                        mkota(tn) = (g1 - h1).ToString
                    Case = 0
                        mkota(tn) = "0"
                    Case Is > 0
                        mkota(tn) = (g1 - h1).ToString
                End Select
            Else
                Select Case g1 - h1
                    Case Is < 0
                        mkota(tn) = mkota(tn) & (g1 - h1).ToString
                    Case = 0
                        mkota(tn) = mkota(tn)
                    Case Is > 0
                        mkota(tn) = mkota(tn) & "+" & (g1 - h1).ToString
                End Select
            End If

            stkota(tn + 20) = ""
            ' The expanded form alternates terms from the two groups: the first group as written
            ' and the second group negated. For example, "4x" & "-4x" & "+2y" & "+3y" & "+1" &
            ' "-6".
            stkota(tn) = a1a & a21 & xa & a22 & a2b & a2a
            stkota(tn + 10) = mkota(tn)

            tn += 1
        Loop Until tn > 10
        '問題を表示
        Gyou2(0, 0, monst(0), 15)
        ' The display works the same way as in Mon6: one row per problem, with the answer added
        ' only when RadioButton5 is checked.
        For i = 1 To 10 Step 1
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
            End If

        Next
        PictureBox1.Image = img
    End Sub
#End Region
End Class
