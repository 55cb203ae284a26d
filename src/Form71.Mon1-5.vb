' Generates and draws worksheets of ten division problems each, one set per Mon routine, on the
' shared bitmap img, which is then shown in PictureBox1. Every routine first calls syoki to whiten
' img, set Button12's visibility and empty stkota. It then draws random signed coefficients in a
' retry loop until the quotient is a whole number, or in Mon5 a fraction with small terms. Each
' problem's text goes to monst, its answer to mkota and stkota(i + 10), and a working line that
' rewrites each divisor as a multiplication goes to stkota(i). Gyou2 then draws the heading and
' the ten rows, adding answers when RadioButton5 is checked.
Partial Public Class Form71
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Called at the start of every Mon routine. Button12 is hidden and then shown only while
    ''' RadioButton6 is checked, and stkota(1..100) is emptied, which covers the slots 1 to 30 that
    ''' each routine writes.
    ''' </summary>
    Public Sub syoki()
        ' Whitens the whole of img, including any part past the 600-pixel view.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        Call Button12.Hide()
        If RadioButton6.Checked = True Then
            Call Button12.Show()
        End If
        For u = 1 To 100
            stkota(u) = ""
        Next
    End Sub

    ''' <summary>
    ''' Mon1 divides a term with coefficient a and the markers "x~y" by b·xy and by c·x. The answer
    ''' is a/b/c followed by the first letter only.
    ''' </summary>
    Public Sub Mon1()
        Call syoki()
        'ここから問題1の答えを求める
        miti(1) = 3
        miti(2) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        Dim st1, st2, st3, st4, st5, st6, st7, st8, st9, st10, st11, st12, st13 As String

        Dim a, b, c, d, i, ran As Integer


        monst(0) = "次の計算をしなさい。"
        For i = 1 To 10
            st1 = ""
            st2 = ""
            st3 = ""
            st4 = ""
            st5 = ""
            st6 = ""
            st7 = ""
            st8 = ""
            st9 = ""
            st10 = ""
            st11 = ""
            st12 = ""
            st13 = ""
            ' rnd.Next(0, 9) returns 0 through 8. Eight draws in nine use x, y, z, and only a draw
            ' of 8 switches to a, b, c, so the ElseIf never misses.
            ran = rnd.Next(0, 9)
            If ran >= 0 And ran <= 7 Then
                st3 = "x"
                st4 = "y"
                st5 = "z"
            ElseIf ran = 8 Then
                st3 = "a"
                st4 = "b"
                st5 = "c"
            End If


            ' Retries until b·c divides a exactly and the quotient is below 100 in size, so the
            ' answer coefficient is a whole number. Example: a = -36, b = 3, c = -4 gives b·c =
            ' -12, -36 Mod -12 = 0, and a quotient of 3. The sizes are 1–99 for a and 1–9 for b
            ' and c, so nothing divides by zero.
            Do
                a = rnd.Next(1, 100)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If

            Loop Until a Mod (b * c) = 0 And Math.Abs(a / b / c) < 100

            ' A coefficient of 1 is dropped and -1 becomes a bare minus. Negative terms are
            ' wrapped in parentheses so they can stand after a ÷ sign.
            Select Case a
                Case Is < -1
                    st1 = "(" + a.ToString + st3 + "~" + st4 + ")"
                Case Is = -1
                    st1 = "(-" + st3 + "~" + st4 + ")"
                Case Is = 1
                    st1 = st3 + "~" + st4
                Case Is > 1
                    st1 = a.ToString + st3 + "~" + st4
            End Select

            Select Case b
                Case Is < -1
                    st2 = "(" + b.ToString + st3 + st4 + ")"
                Case Is = -1
                    st2 = "(-" + st3 + st4 + ")"
                Case Is = 1
                    st2 = st3 + st4
                Case Is > 1
                    st2 = b.ToString + st3 + st4
            End Select
            Select Case c
                Case Is < -1
                    st7 = "(" + c.ToString + st3 + ")"
                Case Is = -1
                    st7 = "(-" + st3 + ")"
                Case Is = 1
                    st7 = st3
                Case Is > 1
                    st7 = c.ToString + st3
            End Select

            ' The working line replaces division by b·xy with multiplication by "1/…" between #
            ' markers. For a negative b, the minus goes in front of the fraction inside Í…Ì
            ' markers, and the magnitude of b goes in the denominator.
            Select Case b
                Case Is < -1
                    st10 = "Í-#1/" + (-1 * b).ToString + st3 + st4 + "#Ì"
                Case Is = -1
                    st10 = "Í-#1/" + st3 + st4 + "#Ì"
                Case Is = 1
                    st10 = "#1/" + st3 + st4 + "#"
                Case Is > 1
                    st10 = "#1/" + b.ToString + st3 + st4 + "#"
            End Select

            Select Case c
                Case Is < -1
                    st13 = "Í-#1/" + (-1 * c).ToString + st3 + "#Ì"
                Case Is = -1
                    st13 = "Í-#1/" + st3 + "#Ì"
                Case Is = 1
                    st13 = "#1/" + st3 + "#"
                Case Is > 1
                    st13 = "#1/" + c.ToString + st3 + "#"
            End Select

            ' A coin flip decides the order of the two divisors. The working line swaps its
            ' reciprocals the same way, so it stays aligned with the problem text.
            If rnd.Next(0, 2) < 1 Then
                monst(i) = st1 + "÷" + st2 + "÷" + st7
                stkota(i) = st1 + "×" + st10 + "×" + st13
            Else
                monst(i) = st1 + "÷" + st7 + "÷" + st2
                stkota(i) = st1 + "×" + st13 + "×" + st10
            End If

            ' The / operator yields a Double that is stored back as an Integer. The value is exact
            ' because the retry loop guaranteed divisibility. d is never 0 because a is nonzero,
            ' so the four cases cover every result.
            d = a / b / c
            Select Case d
                Case Is < -1
                    st6 = d.ToString
                Case Is = -1
                    st6 = "-"
                Case Is = 1
                    st6 = ""
                Case Is > 1
                    st6 = d.ToString
            End Select

            ' mkota holds the displayed answer. stkota(i + 10) keeps a copy and stkota(i + 20) is
            ' emptied, so the three ten-slot bands of stkota line up by problem number.
            mkota(i) = st6 + st3
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
        Next i
        Call Gyou2(0, 0, monst(0), 15)

        ' Row i is drawn at y = 55·i, so problem 1 sits at 55 and problem 10 at 550. Both lie
        ' inside the 610-high area cleared above.
        For i = 1 To 10
            ' With RadioButton5 checked, each row also shows "=" and its answer. Otherwise only
            ' the problem is drawn.
            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else
                Call Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If
        Next i

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Mon2 divides a·x~y^ by (b·x)^ and by c·y. The answer carries both letters.
    ''' </summary>
    Public Sub Mon2()
        Call syoki()
        'ここから問題1の答えを求める
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        Dim st1, st2, st3, st4, st5, st6, st7, st8, st9, st10, st11, st12, st13 As String

        Dim a, b, c, d, i, ran As Integer


        monst(0) = "次の計算をしなさい。"
        For i = 1 To 10
            st1 = ""
            st2 = ""
            st3 = ""
            st4 = ""
            st5 = ""
            st6 = ""
            st7 = ""
            st8 = ""
            st9 = ""
            st10 = ""
            st11 = ""
            st12 = ""
            st13 = ""
            ran = rnd.Next(0, 9)
            If ran >= 0 And ran <= 7 Then
                st3 = "x"
                st4 = "y"
                st5 = "z"
            ElseIf ran = 8 Then
                st3 = "a"
                st4 = "b"
                st5 = "c"
            End If


            ' a is built as b·b·c·k, with k from 1 to 5 and a random sign. b²c therefore always
            ' divides a, and only the size test can force a retry. The quotient is ±k: for
            ' example, b = -3, c = 2, k = 4 gives a = 72, and 72/(-3)/2/(-3) = 4.
            Do
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If
                a = b * b * c * rnd.Next(1, 6)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If

            Loop Until Math.Abs(a) < 100

            Select Case a
                Case Is < -1
                    st1 = "(" + a.ToString + st3 + "~" + st4 + "^)"
                Case Is = -1
                    st1 = "(-" + st3 + "~" + st4 + "^)"
                Case Is = 1
                    st1 = st3 + "~" + st4 + "^"
                Case Is > 1
                    st1 = a.ToString + st3 + "~" + st4 + "^"
            End Select

            ' A positive b above 1 is still parenthesised here, because the marker after the
            ' closing parenthesis applies to the whole term b·x.
            Select Case b
                Case Is < -1
                    st2 = "(" + b.ToString + st3 + ")^"
                Case Is = -1
                    st2 = "(-" + st3 + ")^"
                Case Is = 1
                    st2 = st3 + "^"
                Case Is > 1
                    st2 = "(" + b.ToString + st3 + ")^"
            End Select
            Select Case c
                Case Is < -1
                    st7 = "(" + c.ToString + st4 + ")"
                Case Is = -1
                    st7 = "(-" + st4 + ")"
                Case Is = 1
                    st7 = st4
                Case Is > 1
                    st7 = c.ToString + st4
            End Select

            ' The reciprocal uses b·b with no sign handling, since the product is positive. For b
            ' = ±1 the coefficient is dropped, so b = -1 gives "#1/x^#".
            st10 = "#1/" + (b * b).ToString + st3 + "^#"
            If Math.Abs(b) = 1 Then
                st10 = "#1/" + st3 + "^#"
            End If


            Select Case c
                Case Is < -1
                    st13 = "Í-#1/" + (-1 * c).ToString + st4 + "#Ì"
                Case Is = -1
                    st13 = "Í-#1/" + st4 + "#Ì"
                Case Is = 1
                    st13 = "#1/" + st4 + "#"
                Case Is > 1
                    st13 = "#1/" + c.ToString + st4 + "#"
            End Select

            If rnd.Next(0, 2) < 1 Then
                monst(i) = st1 + "÷" + st2 + "÷" + st7
                stkota(i) = st1 + "×" + st10 + "×" + st13
            Else
                monst(i) = st1 + "÷" + st7 + "÷" + st2
                stkota(i) = st1 + "×" + st13 + "×" + st10
            End If

            ' Divides by b twice to match the b·b in the divisor. The result is exact by the way a
            ' was built.
            d = a / b / c / b
            Select Case d
                Case Is < -1
                    st6 = d.ToString
                Case Is = -1
                    st6 = "-"
                Case Is = 1
                    st6 = ""
                Case Is > 1
                    st6 = d.ToString
            End Select

            mkota(i) = st6 + st3 + st4
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
        Next i
        Call Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else
                Call Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If
        Next i

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Mon3 divides the grouped term (a·xy)^ by b·xy and by c·x. The answer keeps only the second
    ''' letter.
    ''' </summary>
    Public Sub Mon3()
        Call syoki()
        'ここから問題1の答えを求める
        'x²y³/ab³ = x²y³ ・a⁻¹ ・b⁻³
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        Dim st1, st2, st3, st4, st5, st6, st7, st8, st9, st10, st11, st12, st13 As String

        Dim a, b, c, d, i, ran As Integer


        monst(0) = "次の計算をしなさい。"
        For i = 1 To 10
            st1 = ""
            st2 = ""
            st3 = ""
            st4 = ""
            st5 = ""
            st6 = ""
            st7 = ""
            st8 = ""
            st9 = ""
            st10 = ""
            st11 = ""
            st12 = ""
            st13 = ""
            ran = rnd.Next(0, 9)
            If ran >= 0 And ran <= 7 Then
                st3 = "x"
                st4 = "y"
                st5 = "z"
            ElseIf ran = 8 Then
                st3 = "a"
                st4 = "b"
                st5 = "c"
            End If


            ' Same retry as Mon1 but on a·a, so the sign of a never matters and the answer's sign
            ' comes from b·c alone. Example: a = 6, b = -3, c = 4 gives 36 Mod -12 = 0 and
            ' 36/(-3)/4 = -3, so the answer is "-3y".
            Do
                a = rnd.Next(1, 100)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If

            Loop Until (a * a) Mod (b * c) = 0 And Math.Abs(a * a / b / c) < 100

            Select Case a
                Case Is < -1
                    st1 = "(" + a.ToString + st3 + st4 + ")^"
                Case Is = -1
                    st1 = "(-" + st3 + st4 + ")^"
                Case Is = 1
                    st1 = "(" + st3 + st4 + ")^"
                Case Is > 1
                    st1 = "(" + a.ToString + st3 + st4 + ")^"
            End Select

            Select Case b
                Case Is < -1
                    st2 = "(" + b.ToString + st3 + st4 + ")"
                Case Is = -1
                    st2 = "(-" + st3 + st4 + ")"
                Case Is = 1
                    st2 = st3 + st4
                Case Is > 1
                    st2 = b.ToString + st3 + st4
            End Select
            Select Case c
                Case Is < -1
                    st7 = "(" + c.ToString + st3 + ")"
                Case Is = -1
                    st7 = "(-" + st3 + ")"
                Case Is = 1
                    st7 = st3
                Case Is > 1
                    st7 = c.ToString + st3
            End Select

            ' The working line writes the square out as |a|×|a| followed by each letter with its
            ' marker. Absolute values suffice because squaring removes the sign, and |a| = 1 drops
            ' the numeric factors.
            st8 = Math.Abs(a).ToString + "×" + Math.Abs(a).ToString + "×" + st3 + "^" + st4 + "^"
            If Math.Abs(a) = 1 Then
                st8 = st3 + "^" + st4 + "^"
            End If

            Select Case b
                Case Is < -1
                    st10 = "Í-#1/" + (-1 * b).ToString + st3 + st4 + "#Ì"
                Case Is = -1
                    st10 = "Í-#1/" + st3 + st4 + "#Ì"
                Case Is = 1
                    st10 = "#1/" + st3 + st4 + "#"
                Case Is > 1
                    st10 = "#1/" + b.ToString + st3 + st4 + "#"
            End Select

            Select Case c
                Case Is < -1
                    st13 = "Í-#1/" + (-1 * c).ToString + st3 + "#Ì"
                Case Is = -1
                    st13 = "Í-#1/" + st3 + "#Ì"
                Case Is = 1
                    st13 = "#1/" + st3 + "#"
                Case Is > 1
                    st13 = "#1/" + c.ToString + st3 + "#"
            End Select

            If rnd.Next(0, 2) < 1 Then
                monst(i) = st1 + "÷" + st2 + "÷" + st7
                stkota(i) = st8 + "×" + st10 + "×" + st13
            Else
                monst(i) = st1 + "÷" + st7 + "÷" + st2
                stkota(i) = st8 + "×" + st13 + "×" + st10
            End If

            ' a·a is at most 99·99 = 9801, well within Integer range.
            d = a * a / b / c
            Select Case d
                Case Is < -1
                    st6 = d.ToString
                Case Is = -1
                    st6 = "-"
                Case Is = 1
                    st6 = ""
                Case Is > 1
                    st6 = d.ToString
            End Select

            mkota(i) = st6 + st4
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
        Next i
        Call Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 25)
            Else
                Call Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 25)
            End If
        Next i

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Mon4 divides the group (a·xy)~ by b·xy^ and by c·xy. The answer keeps only the first letter.
    ''' </summary>
    Public Sub mon4()
        Call syoki()
        'ここから問題1の答えを求める
        'x²y³/ab³ = x²y³ ・a⁻¹ ・b⁻³
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        Dim st1, st2, st3, st4, st5, st6, st7, st8, st9, st10, st11, st12, st13 As String

        Dim a, b, c, d, i, ran As Integer


        monst(0) = "次の計算をしなさい。"
        For i = 1 To 10
            st1 = ""
            st2 = ""
            st3 = ""
            st4 = ""
            st5 = ""
            st6 = ""
            st7 = ""
            st8 = ""
            st9 = ""
            st10 = ""
            st11 = ""
            st12 = ""
            st13 = ""
            ran = rnd.Next(0, 9)
            If ran >= 0 And ran <= 7 Then
                st3 = "x"
                st4 = "y"
                st5 = "z"
            ElseIf ran = 8 Then
                st3 = "a"
                st4 = "b"
                st5 = "c"
            End If


            ' The retry tests a·a·a, which keeps the sign of a, so the answer's sign depends on a,
            ' b and c together. a³ is at most 99³ = 970299, within Integer range. Example: a = -2,
            ' b = 2, c = -1 gives -8 Mod -2 = 0 and d = 4, so the answer is "4x".
            Do
                a = rnd.Next(1, 100)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If

            Loop Until (a * a * a) Mod (b * c) = 0 And Math.Abs((a * a * a) / b / c) < 100

            Select Case a
                Case Is < -1
                    st1 = "(" + a.ToString + st3 + st4 + ")~"

                    ' Unlike Mon3, the written-out form keeps a negative a in parentheses three
                    ' times, because the triple product keeps the sign.
                    st8 = "(" + a.ToString + ")×(" + a.ToString + ")×(" + a.ToString + ")×" + st3 + "~" + st4 + "~"
                Case Is = -1
                    st1 = "(-" + st3 + st4 + ")~"
                    st8 = "(-1)×(-1)×(-1)×" + st3 + "~" + st4 + "~"
                Case Is = 1
                    st1 = "(" + st3 + st4 + ")~"
                    st8 = "" + st3 + "~" + st4 + "~"
                Case Is > 1
                    st1 = "(" + a.ToString + st3 + st4 + ")~"
                    st8 = a.ToString + "×" + a.ToString + "×" + a.ToString + "×" + st3 + "~" + st4 + "~"
            End Select
            Select Case b
                Case Is < -1
                    st2 = "(" + b.ToString + st3 + st4 + "^)"
                Case Is = -1
                    st2 = "(-" + st3 + st4 + "^)"
                Case Is = 1
                    st2 = st3 + st4 + "^"
                Case Is > 1
                    st2 = b.ToString + st3 + st4 + "^"
            End Select
            Select Case c
                Case Is < -1
                    st7 = "(" + c.ToString + st3 + st4 + ")"
                Case Is = -1
                    st7 = "(-" + st3 + st4 + ")"
                Case Is = 1
                    st7 = st3 + st4
                Case Is > 1
                    st7 = c.ToString + st3 + st4
            End Select

            Select Case b
                Case Is < -1
                    st10 = "Í-#1/" + (-1 * b).ToString + st3 + st4 + "^#Ì"
                Case Is = -1
                    st10 = "Í-#1/" + st3 + st4 + "^#Ì"
                Case Is = 1
                    st10 = "#1/" + st3 + st4 + "^#"
                Case Is > 1
                    st10 = "#1/" + b.ToString + st3 + st4 + "^#"
            End Select
            Select Case c
                Case Is < -1
                    st13 = "Í-#1/" + (-1 * c).ToString + st3 + st4 + "#Ì"
                Case Is = -1
                    st13 = "Í-#1/" + st3 + st4 + "#Ì"
                Case Is = 1
                    st13 = "#1/" + st3 + st4 + "#"
                Case Is > 1
                    st13 = "#1/" + c.ToString + st3 + st4 + "#"
            End Select

            If rnd.Next(0, 2) < 1 Then
                monst(i) = st1 + "÷" + st2 + "÷" + st7
                stkota(i) = st8 + "×" + st10 + "×" + st13
            Else
                monst(i) = st1 + "÷" + st7 + "÷" + st2
                stkota(i) = st8 + "×" + st13 + "×" + st10
            End If

            d = a * a * a / b / c
            Select Case d
                Case Is < -1
                    st6 = d.ToString
                Case Is = -1
                    st6 = "-"
                Case Is = 1
                    st6 = ""
                Case Is > 1
                    st6 = d.ToString
            End Select

            mkota(i) = st6 + st3
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
        Next i
        Call Gyou2(0, 0, monst(0), 15)

        ' ran is reused as the row counter. Its value from problem generation is no longer needed
        ' here.
        For ran = 1 To 10
            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (ran - 1) + 55, "(" + ran.ToString + ") " + monst(ran) + "=" + mkota(ran), 25)
            Else
                Call Gyou2(0, 55 * (ran - 1) + 55, "(" + ran.ToString + ") " + monst(ran), 25)
            End If
        Next ran

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Mon5 uses fractional coefficients a/d, b/e and c/f, with signed numerators and positive
    ''' denominators from 1 to 9. It divides (a/d)xy by (b/e)y and by (c/f)x, and the answer is a
    ''' reduced number with no letter.
    ''' </summary>
    Public Sub Mon5()
        Call syoki()
        'ここから問題1の答えを求める
        'x²y³/ab³ = x²y³ ・a⁻¹ ・b⁻³
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        Dim st1, st2, st3, st4, st5, st6, st7, st8, st9, st10, st11, st12, st13 As String

        ' d, e and f are denominators. h and i are a working numerator and denominator, syou the
        ' common factor found, sug the trial divisor, and bunbo the answer's denominator. ichi
        ' counts problems because i is used for arithmetic.
        Dim a, b, c, d, e, f, bunbo, h, i, ichi, ran, syou, sug As Integer


        monst(0) = "次の計算をしなさい。"
        For ichi = 1 To 10
            st1 = ""
            st2 = ""
            st3 = ""
            st4 = ""
            st5 = ""
            st6 = ""
            st7 = ""
            st8 = ""
            st9 = ""
            st10 = ""
            st11 = ""
            st12 = ""
            st13 = ""
            ran = rnd.Next(0, 9)
            If ran >= 0 And ran <= 7 Then
                st3 = "x"
                st4 = "y"
                st5 = "z"
            ElseIf ran = 8 Then
                st3 = "a"
                st4 = "b"
                st5 = "c"
            End If


            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                d = rnd.Next(1, 10)

                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                e = rnd.Next(1, 10)

                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If
                f = rnd.Next(1, 10)

                ' (a/d)÷(b/e)÷(c/f) equals (a·f·e)/(d·c·b). It is built here unreduced so its
                ' reduced size can be tested.
                h = a * f * e
                i = d * c * b
                syou = 1
                ' Keeps the largest sug from 1 to 100 that divides both values. A zero remainder
                ' is found for negative values too, since Mod takes the sign of the dividend.
                For sug = 1 To 100
                    If h Mod sug = 0 And i Mod sug = 0 Then
                        syou = sug
                    End If
                Next sug
                h = h / syou
                i = i / syou

                ' A second pass removes a common factor that exceeded 100 and was only partly
                ' cleared. Example: all six values 9 give h = i = 729; the first pass finds 81 and
                ' leaves 9/9, and the second finds 9 and leaves 1/1.
                syou = 1
                For sug = 1 To 100
                    If h Mod sug = 0 And i Mod sug = 0 Then
                        syou = sug
                    End If
                Next sug
                h = h / syou
                i = i / syou

            Loop Until Math.Abs(h) < 100 And Math.Abs(i) < 100
            ' Each input fraction is reduced on its own. Trial divisors 1 to 10 suffice because
            ' both terms are at most 9 in size. Example: a = -4, d = 6 gives syou = 2 and the
            ' fraction -2/3.
            h = a
            i = d
            syou = 1
            For sug = 1 To 10
                If h Mod sug = 0 And i Mod sug = 0 Then
                    syou = sug
                End If
            Next sug
            a = h / syou
            d = i / syou

            ' A denominator of 1 uses the whole-number forms of Mon1. Otherwise the magnitude of
            ' the numerator and the denominator go between # markers, and a negative value is
            ' wrapped in Í-…Ì.
            If d = 1 Then
                Select Case a
                    Case Is < -1
                        st1 = "(" + a.ToString + st3 + st4 + ")"
                    Case Is = -1
                        st1 = "(-" + st3 + st4 + ")"
                    Case Is = 1
                        st1 = st3 + st4
                    Case Is > 1
                        st1 = a.ToString + st3 + st4
                End Select
            Else
                If a < 0 Then
                    st1 = "Í-#" + Math.Abs(a).ToString + "/" + d.ToString + "#" + st3 + st4 + "Ì"
                Else
                    st1 = "#" + Math.Abs(a).ToString + "/" + d.ToString + "#" + st3 + st4
                End If
            End If

            h = b
            i = e
            syou = 1
            For sug = 1 To 10
                If h Mod sug = 0 And i Mod sug = 0 Then
                    syou = sug
                End If
            Next sug
            b = h / syou
            e = i / syou
            If e = 1 Then
                Select Case b
                    Case Is < -1
                        st2 = "(" + b.ToString + st4 + ")"
                    Case Is = -1
                        st2 = "(-" + st4 + ")"
                    Case Is = 1
                        st2 = st4
                    Case Is > 1
                        st2 = b.ToString + st4
                End Select
            Else
                If b < 0 Then
                    st2 = "Í-#" + Math.Abs(b).ToString + "/" + e.ToString + "#" + st4 + "Ì"
                Else
                    st2 = "#" + Math.Abs(b).ToString + "/" + e.ToString + "#" + st4
                End If
            End If

            h = c
            i = f
            syou = 1
            For sug = 1 To 10
                If h Mod sug = 0 And i Mod sug = 0 Then
                    syou = sug
                End If
            Next sug
            c = h / syou
            f = i / syou
            If f = 1 Then
                Select Case c
                    Case Is < -1
                        st7 = "(" + c.ToString + st3 + ")"
                    Case Is = -1
                        st7 = "(-" + st3 + ")"
                    Case Is = 1
                        st7 = st3
                    Case Is > 1
                        st7 = c.ToString + st3
                End Select
            Else
                If c < 0 Then
                    st7 = "Í-#" + Math.Abs(c).ToString + "/" + f.ToString + "#" + st3 + "Ì"
                Else
                    st7 = "#" + Math.Abs(c).ToString + "/" + f.ToString + "#" + st3
                End If
            End If

            ' The reciprocal of b/e is e/|b| with the sign kept outside, and when |b| = 1 only e
            ' over the letter remains. When e = 1 it falls back to Mon1's 1/(b·y) form.
            If e = 1 Then
                Select Case b
                    Case Is < -1
                        st10 = "Í-#1/" + (-1 * b).ToString + st4 + "#Ì"
                    Case Is = -1
                        st10 = "Í-#1/" + st4 + "#Ì"
                    Case Is = 1
                        st10 = "#1/" + st4 + "#"
                    Case Is > 1
                        st10 = "#1/" + b.ToString + st4 + "#"
                End Select
            Else
                If b < 0 Then
                    st10 = "Í-#" + e.ToString + "/" + Math.Abs(b).ToString + st4 + "#Ì"
                    If Math.Abs(b) = 1 Then
                        st10 = "Í-#" + e.ToString + "/" + st4 + "#Ì"
                    End If
                Else
                    st10 = "#" + e.ToString + "/" + Math.Abs(b).ToString + st4 + "#"
                    If Math.Abs(b) = 1 Then
                        st10 = "#" + e.ToString + "/" + st4 + "#"
                    End If
                End If
            End If


            If f = 1 Then
                Select Case c
                    Case Is < -1
                        st13 = "Í-#1/" + (-1 * c).ToString + st3 + "#Ì"
                    Case Is = -1
                        st13 = "Í-#1/" + st3 + "#Ì"
                    Case Is = 1
                        st13 = "#1/" + st3 + "#"
                    Case Is > 1
                        st13 = "#1/" + c.ToString + st3 + "#"
                End Select
            Else
                If c < 0 Then
                    st13 = "Í-#" + f.ToString + "/" + Math.Abs(c).ToString + st3 + "#Ì"
                    If Math.Abs(c) = 1 Then
                        st13 = "Í-#" + f.ToString + "/" + st3 + "#Ì"
                    End If
                Else
                    st13 = "#" + f.ToString + "/" + Math.Abs(c).ToString + st3 + "#"
                    If Math.Abs(c) = 1 Then
                        st13 = "#" + f.ToString + "/" + st3 + "#"
                    End If
                End If
            End If

            ' The dividend st1 goes into the working line unchanged. Only the divisors are
            ' inverted.
            If rnd.Next(0, 2) < 1 Then
                monst(ichi) = st1 + "÷" + st2 + "÷" + st7
                stkota(ichi) = st1 + "×" + st10 + "×" + st13
            Else
                monst(ichi) = st1 + "÷" + st7 + "÷" + st2
                stkota(ichi) = st1 + "×" + st13 + "×" + st10
            End If

            ' Recomputed from the reduced fractions. When i is negative, both signs are flipped so
            ' any minus ends up on the numerator. Example: -2/3 ÷ 1/3 ÷ 2 gives h = -2·1·3 = -6
            ' and i = 3·2·1 = 6, which reduce to -1/1.
            h = a * f * e
            i = d * c * b
            If i < 0 Then
                h = -1 * h
                i = -1 * i
            End If

            syou = 1
            For sug = 1 To 100
                If h Mod sug = 0 And i Mod sug = 0 Then
                    syou = sug
                End If
            Next sug
            h = h / syou
            i = i / syou

            syou = 1
            For sug = 1 To 100
                If h Mod sug = 0 And i Mod sug = 0 Then
                    syou = sug
                End If
            Next sug
            ' d is reused as the answer's numerator, and bunbo holds its denominator.
            d = h / syou
            bunbo = i / syou

            ' No letter is appended to this answer, so 1 and -1 are written out in full, unlike in
            ' Mon1 to Mon4. The example above yields "-1".
            If bunbo = 1 Then
                Select Case d
                    Case Is < -1
                        st6 = d.ToString
                    Case Is = -1
                        st6 = "-1"
                    Case Is = 1
                        st6 = "1"
                    Case Is > 1
                        st6 = d.ToString
                End Select
            Else
                ' For a fractional answer, the minus sits in front of the # markers and is not
                ' wrapped in Í…Ì.
                If d < 0 Then
                    st6 = "-#" + Math.Abs(d).ToString + "/" + bunbo.ToString + "#"
                Else
                    st6 = "#" + Math.Abs(d).ToString + "/" + bunbo.ToString + "#"
                End If
            End If

            mkota(ichi) = st6
            stkota(ichi + 10) = mkota(ichi)
            stkota(ichi + 20) = ""
        Next ichi
        Call Gyou2(0, 0, monst(0), 15)

        For ichi = 1 To 10
            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (ichi - 1) + 55, "(" + ichi.ToString + ") " + monst(ichi) + "=" + mkota(ichi), 25)
            Else
                Call Gyou2(0, 55 * (ichi - 1) + 55, "(" + ichi.ToString + ") " + monst(ichi), 25)
            End If
        Next ichi

        PictureBox1.Image = img
    End Sub


End Class
