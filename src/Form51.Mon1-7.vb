Partial Public Class Form51
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets the shared output state. Every generator calls it before writing anything, so a new
    ''' set starts from a blank image and an empty stkota.
    ''' </summary>
    Public Sub syoki()
        ' Whitens the whole of img, including any part past the 600-pixel view.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' Button12 is hidden first and then shown again only for RadioButton6, so its visibility
        ' follows the current radio state rather than whatever an earlier call left.
        Button12.Hide()
        If RadioButton6.Checked = True Then Button12.Show()

        ' Clears stkota(1..100), which is wider than the 1..30 the generators write, so nothing
        ' from an earlier set survives in any slot.
        For I = 1 To 100
            stkota(I) = ""
        Next
    End Sub
    ''' <summary>
    ''' Builds ten products of the form (ax)² × byz × cxz, whose value is a²bc·x³yz², where a, b and
    ''' c each come from ±1..±9.
    ''' </summary>
    Public Sub Mon1()
        ' n is reused twice per problem: first to pick the letter set, then to pick the factor
        ' order.
        Dim n As Integer
        Dim a, b, c, d As Integer
        Dim str1, str2, str3, set1, set2, set3 As String
        Dim str4, str5, str6 As String

        syoki()

        ' Each generator writes its own value into miti(1) before building problems; this one
        ' writes 2.
        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' monst(0) holds the Japanese instruction line, which is drawn above the ten problems.
        monst(0) = "次の計算をしなさい。"

        ' Each pass builds one problem. All working strings are reset at the top, so no text from
        ' the previous problem can leak into this one.
        For I = 1 To 10
            str1 = ""
            str2 = ""
            str3 = ""
            set1 = ""
            set2 = ""
            set3 = ""
            str4 = ""
            ' Next(0, 9) yields 0 to 8, so the letters are x, y, z eight times in nine and a, b, c
            ' otherwise. The two branches cover every value, so the empty Else is never reached.
            n = rnd.Next(0, 9)
            If n >= 0 And n <= 7 Then
                set1 = "x"
                set2 = "y"
                set3 = "z"
            ElseIf n = 8 Then
                set1 = "a"
                set2 = "b"
                set3 = "c"
            Else
            End If
            ' Rejection loop: it redraws all three coefficients until |a²bc| is below 100, which
            ' keeps the answer coefficient to at most two digits. For example, a = 3, b = -2, c =
            ' 5 gives 9·(-2)·5 = -90 and is kept, while a = 4, b = 3, c = 3 gives 144 and is
            ' redrawn.
            Do
                a = rnd.Next(1, 10)
                ' Each sign is its own coin flip, and Next(1, 10) starts at 1, so no coefficient
                ' is ever 0 and negative values are as likely as positive ones.
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then b = -1 * b
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then c = -1 * c
            Loop Until Math.Abs(a * a * b * c) < 100
            ' Any coefficient other than ±1 goes inside the squared parentheses, so the square
            ' covers it. -1 shows only its sign and 1 leaves the bare letter: a = -3 gives (-3x)^
            ' and a = 1 gives x^.
            Select Case a
                Case Is < -1
                    str1 = "(" & a.ToString & set1 & ")^"
                Case -1
                    str1 = "(-" & set1 & ")^"
                Case 1
                    str1 = set1 & "^"
                Case Is > 1
                    str1 = "(" & a.ToString & set1 & ")^"
            End Select
            ' A negative b is bracketed so it can follow a × sign. Other values print plainly, and
            ' 1 prints no number: b = 4 gives 4yz and b = 1 gives yz.
            Select Case b
                Case Is < -1
                    str2 = "(" & b.ToString & set2 & set3 & ")"
                Case -1
                    str2 = "(-" & set2 & set3 & ")"
                Case 1
                    str2 = set2 & set3
                Case Is > 1
                    str2 = b.ToString & set2 & set3
            End Select
            ' The third factor is xz, so x occurs in two factors and z in two factors.
            Select Case c
                Case Is < -1
                    str6 = "(" & c.ToString & set1 & set3 & ")"
                Case -1
                    str6 = "(-" & set1 & set3 & ")"
                Case 1
                    str6 = set1 & set3
                Case Is > 1
                    str6 = c.ToString & set1 & set3
            End Select
            ' Picks one of the six orders of the three factors at random. Neither the product nor
            ' the answer depends on this order.
            n = rnd.Next(0, 6)

            Select Case n
                Case 0
                    monst(I) = str1 & "×" & str2 & "×" & str6
                Case 1
                    monst(I) = str1 & "×" & str6 & "×" & str2
                Case 2
                    monst(I) = str2 & "×" & str1 & "×" & str6
                Case 3
                    monst(I) = str2 & "×" & str6 & "×" & str1
                Case 4
                    monst(I) = str6 & "×" & str2 & "×" & str1
                Case 5
                    monst(I) = str6 & "×" & str1 & "×" & str2

            End Select

            ' The answer coefficient is a²bc. Because a² is positive, its sign is the sign of bc.
            d = a * a * b * c

            ' A coefficient of 1 is left out and -1 becomes a bare minus sign. So d = -1 with x,
            ' y, z gives -x~yz^.
            Select Case d
                Case Is < -1
                    str4 = d.ToString
                Case -1
                    str4 = "-"
                Case 1
                    str4 = ""
                Case Is > 1
                    str4 = d.ToString
            End Select

            ' x is squared in the first factor and appears once more in the third, so it is cubed
            ' (~). z appears in the second and third factors, so it is squared (^).
            mkota(I) = str4 & set1 & "~" & set2 & set3 & "^"

            ' The worked line lists the numeric factors a², b and c, each followed by ×, and then
            ' writes every letter once per occurrence. For example, a = 2, b = -3, c = 1 gives
            ' 4×(-3)×x×x×x×y×z×z.
            str1 = (a * a).ToString & "×"
            ' a = -1 keeps the square visible as (-1)^ instead of printing 1. a = 1 drops the term
            ' entirely.
            If a = -1 Then
                str1 = "(-1)^×"
            End If
            If a = 1 Then str1 = ""
            ' Negative b and c are bracketed so that two signs never meet after a ×. A value of 1
            ' is dropped, but -1 stays as (-1).
            If b < 0 Then
                str2 = "(" & b.ToString & ")×"
            Else
                str2 = b.ToString & "×"
            End If
            If b = 1 Then
                str2 = ""
            End If
            If c < 0 Then
                str6 = "(" & c.ToString & ")×"
            Else
                str6 = c.ToString & "×"
            End If
            If c = 1 Then
                str6 = ""
            End If
            stkota(I) = str1 & str2 & str6 & set1 & "×" & set1 & "×" & set1 & "×" & set2 & "×" & set3 & "×" & set3
            ' Each problem occupies three slots ten apart: the worked line, a repeat of the
            ' answer, and an empty slot.
            stkota(I + 10) = mkota(I)
            stkota(I + 20) = ""

        Next
        ' Drawing starts only after all ten problems exist. The instruction line goes at y = 0.
        Gyou2(0, 0, monst(0), 15)
        For I = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (I - 1) + 55, "(" & I.ToString & ") " & monst(I) & "=" & mkota(I), 25)
            Else
                Gyou2(0, 55 * (I - 1) + 55, "(" & I.ToString & ") " & monst(I), 25)
            End If
        Next
        ' Assigning img to PictureBox1.Image after all rows are drawn displays the finished page.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds ax × (byz)² × cz, whose value is ab²c·xy²z³. The flow matches Mon1, but the square is
    ''' on the middle factor.
    ''' </summary>
    Public Sub Mon2()
        Dim n As Integer
        Dim a, b, c, d As Integer
        Dim str1, str2, str3, set1, set2, set3 As String
        Dim str4, str5, str6 As String

        syoki()

        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        For I = 1 To 10
            str1 = ""
            str2 = ""
            str3 = ""
            set1 = ""
            set2 = ""
            set3 = ""
            str4 = ""
            n = rnd.Next(0, 9)
            If n >= 0 And n <= 7 Then
                set1 = "x"
                set2 = "y"
                set3 = "z"
            ElseIf n = 8 Then
                set1 = "a"
                set2 = "b"
                set3 = "c"
            Else
            End If
            ' Redraws until |ab²c| is below 100. For example, a = 2, b = -3, c = 5 gives 2·9·5 =
            ' 90 and is kept.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then b = -1 * b
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then c = -1 * c
            Loop Until Math.Abs(a * b * b * c) < 100
            Select Case a
                Case Is < -1
                    str1 = "(" & a.ToString & set1 & ")"
                Case -1
                    str1 = "(-" & set1 & ")"
                Case 1
                    str1 = set1
                Case Is > 1
                    str1 = a.ToString & set1
            End Select
            ' Every b keeps the parentheses, including 1, because the square must cover both
            ' letters: b = 1 gives (yz)^ and b = -2 gives (-2yz)^.
            Select Case b
                Case Is < -1
                    str2 = "(" & b.ToString & set2 & set3 & ")^"
                Case -1
                    str2 = "(-" & set2 & set3 & ")^"
                Case 1
                    str2 = "(" & set2 & set3 & ")^"
                Case Is > 1
                    str2 = "(" & b.ToString & set2 & set3 & ")^"
            End Select
            ' The last factor carries only z, which combines with the squared z of the middle
            ' factor.
            Select Case c
                Case Is < -1
                    str6 = "(" & c.ToString & set3 & ")"
                Case -1
                    str6 = "(-" & set3 & ")"
                Case 1
                    str6 = set3
                Case Is > 1
                    str6 = c.ToString & set3
            End Select
            n = rnd.Next(0, 6)

            Select Case n
                Case 0
                    monst(I) = str1 & "×" & str2 & "×" & str6
                Case 1
                    monst(I) = str1 & "×" & str6 & "×" & str2
                Case 2
                    monst(I) = str2 & "×" & str1 & "×" & str6
                Case 3
                    monst(I) = str2 & "×" & str6 & "×" & str1
                Case 4
                    monst(I) = str6 & "×" & str2 & "×" & str1
                Case 5
                    monst(I) = str6 & "×" & str1 & "×" & str2

            End Select

            ' b² is positive, so the answer's sign is the sign of ac.
            d = a * b * b * c

            Select Case d
                Case Is < -1
                    str4 = d.ToString
                Case -1
                    str4 = "-"
                Case 1
                    str4 = ""
                Case Is > 1
                    str4 = d.ToString
            End Select
            ' y is squared by the middle factor. z is squared there and appears once more in the
            ' last factor, so it is cubed (~).
            mkota(I) = str4 & set1 & set2 & "^" & set3 & "~"
            ' The numeric part of the worked line is a, b² and c, each followed by ×, with a value
            ' of 1 dropped.
            If a < 0 Then
                str1 = "(" & a.ToString & ")×"
            Else
                str1 = a.ToString & "×"
            End If
            If a = 1 Then str1 = ""
            ' b² is written as its value and needs no brackets because it is positive. The b = 1
            ' check clears it, and b = -1 replaces the computed 1× with (-1)^× so the square of a
            ' negative stays visible.
            str2 = (b * b).ToString & "×"
            If b = 1 Then
                str2 = ""
            End If
            If b = -1 Then str2 = "(-1)^×"
            If c < 0 Then
                str6 = "(" & c.ToString & ")×"
            Else
                str6 = c.ToString & "×"
            End If
            If c = 1 Then
                str6 = ""
            End If
            ' Example: a = -2, b = 3, c = 1 gives (-2)×9×x×y×y×z×z×z.
            stkota(I) = str1 & str2 & str6 & set1 & "×" & set2 & "×" & set2 & "×" & set3 & "×" & set3 & "×" & set3
            stkota(I + 10) = mkota(I)
            stkota(I + 20) = ""

        Next
        Gyou2(0, 0, monst(0), 15)
        For I = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (I - 1) + 55, "(" & I.ToString & ") " & monst(I) & "=" & mkota(I), 25)
            Else
                Gyou2(0, 55 * (I - 1) + 55, "(" & I.ToString & ") " & monst(I), 25)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds ax × (by)³ × cz, whose value is ab³c·xy³z, with ~ marking the cube.
    ''' </summary>
    Public Sub Mon3()
        Dim n As Integer
        Dim a, b, c, d As Integer
        Dim str1, str2, str3, set1, set2, set3 As String
        Dim str4, str5, str6 As String

        syoki()

        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        For I = 1 To 10
            str1 = ""
            str2 = ""
            str3 = ""
            set1 = ""
            set2 = ""
            set3 = ""
            str4 = ""
            n = rnd.Next(0, 9)
            If n >= 0 And n <= 7 Then
                set1 = "x"
                set2 = "y"
                set3 = "z"
            ElseIf n = 8 Then
                set1 = "a"
                set2 = "b"
                set3 = "c"
            Else
            End If
            ' The bound |ab³c| < 100 only admits |b| up to 4, since 5³ = 125 already exceeds it.
            ' For b = ±4 the product 64·|ac| also needs |ac| = 1.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then b = -1 * b
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then c = -1 * c
            Loop Until Math.Abs(a * b * b * b * c) < 100
            Select Case a
                Case Is < -1
                    str1 = "(" & a.ToString & set1 & ")"
                Case -1
                    str1 = "(-" & set1 & ")"
                Case 1
                    str1 = set1
                Case Is > 1
                    str1 = a.ToString & set1
            End Select
            ' b = 1 writes y~ without brackets. Every other value brackets its coefficient
            ' together with y so that the cube covers both.
            Select Case b
                Case Is < -1
                    str2 = "(" & b.ToString & set2 & ")~"
                Case -1
                    str2 = "(-" & set2 & ")~"
                Case 1
                    str2 = set2 & "~"
                Case Is > 1
                    str2 = "(" & b.ToString & set2 & ")~"
            End Select
            Select Case c
                Case Is < -1
                    str6 = "(" & c.ToString & set3 & ")"
                Case -1
                    str6 = "(-" & set3 & ")"
                Case 1
                    str6 = set3
                Case Is > 1
                    str6 = c.ToString & set3
            End Select
            n = rnd.Next(0, 6)

            Select Case n
                Case 0
                    monst(I) = str1 & "×" & str2 & "×" & str6
                Case 1
                    monst(I) = str1 & "×" & str6 & "×" & str2
                Case 2
                    monst(I) = str2 & "×" & str1 & "×" & str6
                Case 3
                    monst(I) = str2 & "×" & str6 & "×" & str1
                Case 4
                    monst(I) = str6 & "×" & str2 & "×" & str1
                Case 5
                    monst(I) = str6 & "×" & str1 & "×" & str2

            End Select
            ' b³ keeps b's sign, so the answer's sign is the sign of abc.
            d = a * b * b * b * c

            Select Case d
                Case Is < -1
                    str4 = d.ToString
                Case -1
                    str4 = "-"
                Case 1
                    str4 = ""
                Case Is > 1
                    str4 = d.ToString
            End Select
            mkota(I) = str4 & set1 & set2 & "~" & set3
            If a < 0 Then
                str1 = "(" & a.ToString & ")×"
            Else
                str1 = a.ToString & "×"
            End If
            If a = 1 Then str1 = ""
            ' Unlike Mon1 and Mon2, the worked line keeps b cubed symbolically as b~ instead of
            ' multiplying it out. b = -1 becomes (-1)~ and b = 1 is dropped.
            If b < 0 Then
                str2 = "(" & b.ToString & ")~×"
            Else
                str2 = b.ToString & "~×"
            End If
            If b = 1 Then
                str2 = ""
            End If
            If b = -1 Then str2 = "(-1)~×"
            If c < 0 Then
                str6 = "(" & c.ToString & ")×"
            Else
                str6 = c.ToString & "×"
            End If
            If c = 1 Then
                str6 = ""
            End If
            ' Example: a = 3, b = -2, c = 1 gives 3×(-2)~×x×y×y×y×z.
            stkota(I) = str1 & str2 & str6 & set1 & "×" & set2 & "×" & set2 & "×" & set2 & "×" & set3
            stkota(I + 10) = mkota(I)
            stkota(I + 20) = ""
        Next
        ' The instruction line is drawn with 30 here, where the other generators pass 15.
        Gyou2(0, 0, monst(0), 30)
        For I = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (I - 1) + 55, "(" & I.ToString & ") " & monst(I) & "=" & mkota(I), 25)
            Else
                Gyou2(0, 55 * (I - 1) + 55, "(" & I.ToString & ") " & monst(I), 25)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds products with fractional coefficients, (a/e)x × (b/f)y × (c/h)z, with numerators from
    ''' ±1..±9 and denominators from 1..9. It reduces each factor on its own and then reduces the
    ''' product abc/efh once more.
    ''' </summary>
    Public Sub mon4()
        Dim n As Integer
        Dim a, b, c, d, e, f, h, i2, j, k, l As Integer
        Dim str1, str2, str3, set1, set2, set3 As String
        Dim str4, str5, str6, str7, str8, str9, str10 As String

        syoki()

        ' This generator writes 1 into miti(1).
        miti(1) = 1

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        For I = 1 To 10
            str1 = ""
            str2 = ""
            str3 = ""
            set1 = ""
            set2 = ""
            set3 = ""
            str4 = ""
            str6 = ""
            str5 = ""
            str7 = ""
            str8 = ""
            str9 = ""
            str10 = ""
            n = rnd.Next(0, 9)
            If n >= 0 And n <= 7 Then
                set1 = "x"
                set2 = "y"
                set3 = "z"
            ElseIf n = 8 Then
                set1 = "a"
                set2 = "b"
                set3 = "c"
            Else
            End If
            ' Retries until the fully reduced abc/efh has a numerator below 100 in size and a
            ' denominator below 100. Only j and k are reduced inside the loop; a, b, c, e, f and h
            ' keep their drawn values for the per-factor reduction that follows.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                e = rnd.Next(1, 10)
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then b = -1 * b
                f = rnd.Next(1, 10)
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then c = -1 * c
                h = rnd.Next(1, 10)

                ' The greatest common divisor is found by trying every divisor from 1 to 1000 and
                ' keeping the last one that divides both numbers. Since |abc| and efh are at most
                ' 729, this range covers every possible common divisor, and l is never 0 because 1
                ' always divides.
                j = a * b * c
                k = e * f * h
                l = 1
                For Ic = 1 To 1000
                    If j Mod Ic = 0 And k Mod Ic = 0 Then l = Ic
                Next
                ' j / l is a floating-point division stored back into an Integer. l divides j
                ' exactly, so no rounding happens: j = -24 and k = 36 give l = 12, then -2 and 3.
                j = j / l
                k = k / l
            Loop Until Math.Abs(j) < 100 And k < 100

            ' Each factor is reduced on its own. Searching up to 10 is enough because |a| and e
            ' are at most 9. For example, a = -6 and e = 4 give l = 2, so a becomes -3 and e
            ' becomes 2.
            j = a
            k = e
            l = 1
            For Ic = 1 To 10
                If j Mod Ic = 0 And k Mod Ic = 0 Then l = Ic
            Next
            a = j / l
            e = k / l
            ' A denominator of 1 gives an integer coefficient written as in Mon1. Otherwise the
            ' coefficient becomes #|a|/e# before the letter, and a negative one gets a minus plus
            ' the two marker characters around the whole term.
            If e = 1 Then
                Select Case a
                    Case Is < -1
                        str1 = "(" & a.ToString & set1 & ")"
                    Case -1
                        str1 = "(-" & set1 & ")"
                    Case 1
                        str1 = set1
                    Case Is > 1
                        str1 = a.ToString & set1
                End Select
            Else
                If a < 0 Then
                    str1 = "Í-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" + set1 + "Ì"
                Else
                    str1 = "#" & Math.Abs(a).ToString & "/" & e.ToString & "#" + set1
                End If
            End If

            j = b
            k = f
            l = 1
            For Ic = 1 To 10
                If j Mod Ic = 0 And k Mod Ic = 0 Then l = Ic
            Next
            b = j / l
            f = k / l
            ' Same formatting for the second factor, whose letter is y.
            If f = 1 Then
                Select Case b
                    Case Is < -1
                        str2 = "(" & b.ToString & set2 & ")"
                    Case -1
                        str2 = "(-" & set2 & ")"
                    Case 1
                        str2 = set2
                    Case Is > 1
                        str2 = b.ToString & set2
                End Select
            Else
                If b < 0 Then
                    str2 = "Í-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" + set2 + "Ì"
                Else
                    str2 = "#" & Math.Abs(b).ToString & "/" & f.ToString & "#" + set2
                End If
            End If

            j = c
            k = h
            l = 1
            For Ic = 1 To 10
                If j Mod Ic = 0 And k Mod Ic = 0 Then l = Ic
            Next
            c = j / l
            h = k / l
            ' Same formatting for the third factor, whose letter is z.
            If h = 1 Then
                Select Case c
                    Case Is < -1
                        str6 = "(" & c.ToString & set3 + ")"
                    Case -1
                        str6 = "(-" & set3 & ")"
                    Case 1
                        str6 = set3
                    Case Is > 1
                        str6 = c.ToString & set3
                End Select
            Else
                If c < 0 Then
                    str6 = "Í-#" & Math.Abs(c).ToString & "/" & h.ToString & "#" + set3 + "Ì"
                Else
                    str6 = "#" & Math.Abs(c).ToString & "/" & h.ToString & "#" + set3
                End If
            End If

            ' The six cases cover all orders of the three factor strings.
            n = rnd.Next(0, 6)

            Select Case n
                Case 0
                    monst(I) = str1 & "×" & str2 & "×" & str6
                Case 1
                    monst(I) = str1 & "×" & str6 & "×" & str2
                Case 2
                    monst(I) = str2 & "×" & str1 & "×" & str6
                Case 3
                    monst(I) = str2 & "×" & str6 & "×" & str1
                Case 4
                    monst(I) = str6 & "×" & str2 & "×" & str1
                Case 5
                    monst(I) = str6 & "×" & str1 & "×" & str2

            End Select

            ' The answer recomputes the product from the already reduced factors and reduces it
            ' again, because common divisors across factors remain. For example, (2/3)x × (3/4)y ×
            ' (-1)z gives j = -6, k = 12, l = 6, so d = -1 and i2 = 2.
            j = a * b * c
            k = e * f * h
            l = 1
            For Ic = 1 To 1000
                If j Mod Ic = 0 And k Mod Ic = 0 Then l = Ic
            Next
            d = j / l

            i2 = k / l
            If i2 = 1 Then
                Select Case d
                    Case Is < -1
                        str4 = d.ToString
                    Case -1
                        str4 = "-"
                    Case 1
                        str4 = ""
                    Case Is > 1
                        str4 = d.ToString
                End Select
            Else

                ' A negative fractional answer keeps its minus outside the #d/i2# form, so the
                ' example above becomes -#1/2#xyz.
                If d < 0 Then
                    str4 = "-#" & Math.Abs(d).ToString & "/" & i2.ToString & "#"
                Else
                    str4 = "#" & Math.Abs(d).ToString & "/" & i2.ToString & "#"

                End If
            End If
            ' Each letter occurs once across the factors, so the answer is the coefficient
            ' followed by the three letters.
            mkota(I) = str4 & set1 & set2 & set3


            ' The worked line is a single fraction. str5, str8 and str10 hold the numerators a, b
            ' and c; str7, str9 and str3 hold the denominators e, f and h. Each term is followed
            ' by × and a space, and numerators and denominators equal to 1 are dropped.
            If e = 1 Then
                Select Case a
                    Case Is < -1
                        str5 = "(" & a.ToString & ")× "
                    Case -1
                        str5 = "(-1)× "
                    Case 1
                        str5 = ""
                    Case Is > 1
                        str5 = a.ToString & "× "
                End Select
                str7 = ""


            Else
                ' When the factor is a fraction, a is still bracketed if negative and dropped if
                ' 1, and e becomes a denominator term.
                If a < 0 Then
                    str5 = "(" & a.ToString & ")× "
                Else
                    str5 = a.ToString + "× "

                    If a = 1 Then
                        str5 = ""
                    End If
                End If
                str7 = e.ToString + "× "
            End If
            If f = 1 Then
                Select Case b
                    Case Is < -1
                        str8 = "(" & b.ToString & ")× "
                    Case -1
                        str8 = "(-1)× "
                    Case 1
                        str8 = ""
                    Case Is > 1
                        str8 = b.ToString & "× "
                End Select
                str9 = ""


            Else
                If b < 0 Then
                    str8 = "(" & b.ToString & ")× "
                Else
                    str8 = b.ToString & "× "
                End If
                If b = 1 Then
                    str8 = ""
                End If
                str9 = f.ToString & "× "

            End If

            ' h is written last in the denominator, so str3 carries no trailing ×.
            If h = 1 Then
                Select Case c
                    Case Is < -1
                        str10 = "(" & c.ToString & ")× "
                    Case -1
                        str10 = "(-1)× "
                    Case 1
                        str10 = ""
                    Case Is > 1
                        str10 = c.ToString & "× "
                End Select
                str3 = ""


            Else
                If c < 0 Then
                    str10 = "(" & c.ToString & ")× "
                Else
                    str10 = c.ToString & "× "
                End If
                If c = 1 Then
                    str10 = ""
                End If
                str3 = h.ToString

            End If
            ' Clears trailing ×. When h adds no denominator term, f becomes the last term and is
            ' written bare. When c adds no numerator term, b becomes the last numerator and is
            ' written bare.
            If str3 = "" Then
                str9 = f.ToString

            End If
            If str10 = "" Then
                If b < 0 Then
                    str8 = "(" & b.ToString & ")"
                Else
                    str8 = b.ToString
                End If
                If b = 1 Then
                    str8 = ""
                End If
            End If
            ' When neither f nor h remains in the denominator, e is written bare as the only term.
            If str3 = "" And str9 = "" Then
                str7 = e.ToString

            End If

            ' Example: a/e = 2/3, b/f = -1, c/h = 5/7 gives #2× (-1)× 5× xyz/3× 7#.
            stkota(I) = "#" & str5 & str8 & str10 & set1 & set2 & set3 & "/" & str7 & str9 & str3 & "#"

            ' When there are no denominators at all, the worked line is the plain product of the
            ' coefficients followed by × and the letters. When c = 1 the trailing × is cleared
            ' back to b, and when b is 1 as well, back to a: a = 3, b = 1, c = 1 gives 3×xyz.
            If e = 1 And f = 1 And h = 1 Then
                If c < 0 Then
                    str10 = "(" & c.ToString & ")"
                Else
                    str10 = c.ToString
                End If
                If c = 1 Then
                    str10 = ""
                    If b < 0 Then
                        str8 = "(" & b.ToString & ")"
                    Else
                        str8 = b.ToString
                    End If
                    If b = 1 Then
                        str8 = ""
                        str5 = a.ToString
                    End If

                End If
                stkota(I) = str5 & str8 & str10 & "×" & set1 & set2 & set3
            End If

            ' The answer copy and the empty slot follow the same ten-apart layout as the other
            ' generators.
            stkota(I + 10) = mkota(I)
            stkota(I + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 15)
        For I = 1 To 10
            If RadioButton5.Checked = True Then
                ' Problem rows are drawn with 30 here, where Mon1 to Mon3 pass 25.
                Gyou2(0, 55 * (I - 1) + 55, "(" & I.ToString & ") " & monst(I) & "=" & mkota(I), 30)
            Else
                Gyou2(0, 55 * (I - 1) + 55, "(" & I.ToString & ") " & monst(I), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Same method as mon4, but the factors are (a/e)xy, (b/f)y and (c/h)xz, so the product is
    ''' (abc/efh)x²y²z.
    ''' </summary>
    Public Sub Mon5()
        ' j, k and l are scratch values for each reduction, and d over i2 holds the reduced answer
        ' coefficient, exactly as in mon4.
        Dim n As Integer
        Dim a, b, c, d, e, f, h, i2, j, k, l As Integer
        Dim str1, str2, str3, set1, set2, set3 As String
        Dim str4, str5, str6, str7, str8, str9, str10 As String

        syoki()

        ' This generator writes 22 into miti(1).
        miti(1) = 22

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        For I = 1 To 10
            str1 = ""
            str2 = ""
            str3 = ""
            set1 = ""
            set2 = ""
            set3 = ""
            str4 = ""
            str6 = ""
            str5 = ""
            str7 = ""
            str8 = ""
            str9 = ""
            str10 = ""
            n = rnd.Next(0, 9)
            If n >= 0 And n <= 7 Then
                set1 = "x"
                set2 = "y"
                set3 = "z"
            ElseIf n = 8 Then
                set1 = "a"
                set2 = "b"
                set3 = "c"
            Else
            End If
            ' Same rejection rule as mon4: the reduced product coefficient must stay below 100 in
            ' both numerator and denominator size.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                e = rnd.Next(1, 10)
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then b = -1 * b
                f = rnd.Next(1, 10)
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then c = -1 * c
                h = rnd.Next(1, 10)

                j = a * b * c
                k = e * f * h
                l = 1
                ' The search up to 1000 covers every common divisor because |abc| and efh are at
                ' most 729.
                For Ic = 1 To 1000
                    If j Mod Ic = 0 And k Mod Ic = 0 Then l = Ic
                Next
                j = j / l
                k = k / l
            Loop Until Math.Abs(j) < 100 And k < 100

            j = a
            k = e
            l = 1
            ' Reducing a/e before formatting means a factor such as 4/6 is printed as 2/3.
            For Ic = 1 To 10
                If j Mod Ic = 0 And k Mod Ic = 0 Then l = Ic
            Next
            a = j / l
            e = k / l
            ' The first factor carries two letters, xy.
            If e = 1 Then
                Select Case a
                    Case Is < -1
                        str1 = "(" & a.ToString & set1 & set2 & ")"
                    Case -1
                        str1 = "(-" & set1 & set2 & ")"
                    Case 1
                        str1 = set1 & set2
                    Case Is > 1
                        str1 = a.ToString & set1 & set2
                End Select
            Else
                If a < 0 Then
                    str1 = "Í-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" + set1 + set2 + "Ì"
                Else
                    str1 = "#" & Math.Abs(a).ToString & "/" & e.ToString & "#" + set1 + set2
                End If
            End If

            j = b
            k = f
            l = 1
            For Ic = 1 To 10
                If j Mod Ic = 0 And k Mod Ic = 0 Then l = Ic
            Next
            ' The middle factor carries y alone, which combines with the y of the first factor
            ' into y².
            b = j / l
            f = k / l
            If f = 1 Then
                Select Case b
                    Case Is < -1
                        str2 = "(" & b.ToString & set2 & ")"
                    Case -1
                        str2 = "(-" & set2 & ")"
                    Case 1
                        str2 = set2
                    Case Is > 1
                        str2 = b.ToString & set2
                End Select
            Else
                If b < 0 Then
                    str2 = "Í-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" + set2 + "Ì"
                Else
                    str2 = "#" & Math.Abs(b).ToString & "/" & f.ToString & "#" + set2
                End If
            End If

            j = c
            k = h
            l = 1
            For Ic = 1 To 10
                If j Mod Ic = 0 And k Mod Ic = 0 Then l = Ic
            Next
            c = j / l
            h = k / l
            ' The third factor is xz, so x appears in two factors.
            If h = 1 Then
                Select Case c
                    Case Is < -1
                        str6 = "(" & c.ToString & set1 & set3 + ")"
                    Case -1
                        str6 = "(-" & set1 & set3 & ")"
                    Case 1
                        str6 = set1 & set3
                    Case Is > 1
                        str6 = c.ToString & set1 & set3
                End Select
            Else
                If c < 0 Then
                    str6 = "Í-#" & Math.Abs(c).ToString & "/" & h.ToString & "#" + set1 + set3 + "Ì"
                Else
                    str6 = "#" & Math.Abs(c).ToString & "/" & h.ToString & "#" + set1 + set3
                End If
            End If

            ' Picks one of the six factor orders at random.
            n = rnd.Next(0, 6)

            Select Case n
                Case 0
                    monst(I) = str1 & "×" & str2 & "×" & str6
                Case 1
                    monst(I) = str1 & "×" & str6 & "×" & str2
                Case 2
                    monst(I) = str2 & "×" & str1 & "×" & str6
                Case 3
                    monst(I) = str2 & "×" & str6 & "×" & str1
                Case 4
                    monst(I) = str6 & "×" & str2 & "×" & str1
                Case 5
                    monst(I) = str6 & "×" & str1 & "×" & str2

            End Select

            ' For example, (1/2)xy × 3y × (-1)xz gives j = -3 and k = 2, which are already
            ' coprime, so the answer is -#3/2#x^y^z.
            j = a * b * c
            k = e * f * h
            l = 1
            For Ic = 1 To 1000
                If j Mod Ic = 0 And k Mod Ic = 0 Then l = Ic
            Next
            d = j / l

            i2 = k / l
            If i2 = 1 Then
                Select Case d
                    Case Is < -1
                        str4 = d.ToString
                    Case -1
                        str4 = "-"
                    Case 1
                        str4 = ""
                    Case Is > 1
                        str4 = d.ToString
                End Select
            Else

                If d < 0 Then
                    str4 = "-#" & Math.Abs(d).ToString & "/" & i2.ToString & "#"
                Else
                    str4 = "#" & Math.Abs(d).ToString & "/" & i2.ToString & "#"

                End If
            End If
            ' x·y·y·xz gives x²y²z.
            mkota(I) = str4 & set1 & "^" & set2 & "^" & set3


            ' The worked line is built exactly as in mon4, but the letters at its end are x^y^z.
            If e = 1 Then
                Select Case a
                    Case Is < -1
                        str5 = "(" & a.ToString & ")× "
                    Case -1
                        str5 = "(-1)× "
                    Case 1
                        str5 = ""
                    Case Is > 1
                        str5 = a.ToString & "× "
                End Select
                str7 = ""


            Else
                If a < 0 Then
                    str5 = "(" & a.ToString & ")× "
                Else
                    str5 = a.ToString + "× "

                    If a = 1 Then
                        str5 = ""
                    End If
                End If
                str7 = e.ToString + "× "
            End If
            If f = 1 Then
                Select Case b
                    Case Is < -1
                        str8 = "(" & b.ToString & ")× "
                    Case -1
                        str8 = "(-1)× "
                    Case 1
                        str8 = ""
                    Case Is > 1
                        str8 = b.ToString & "× "
                End Select
                str9 = ""


            Else
                If b < 0 Then
                    str8 = "(" & b.ToString & ")× "
                Else
                    str8 = b.ToString & "× "
                End If
                If b = 1 Then
                    str8 = ""
                End If
                ' f is not last in the denominator while h still has a term, so it keeps its ×.
                str9 = f.ToString & "× "

            End If

            If h = 1 Then
                Select Case c
                    Case Is < -1
                        str10 = "(" & c.ToString & ")× "
                    Case -1
                        str10 = "(-1)× "
                    Case 1
                        str10 = ""
                    Case Is > 1
                        str10 = c.ToString & "× "
                End Select
                str3 = ""


            Else
                If c < 0 Then
                    str10 = "(" & c.ToString & ")× "
                Else
                    str10 = c.ToString & "× "
                End If
                If c = 1 Then
                    str10 = ""
                End If
                str3 = h.ToString

            End If
            ' When h contributes no denominator, f becomes the last denominator term; a
            ' denominator of 1 is left out.
            If str3 = "" Then
                str9 = f.ToString
                If f = 1 Then
                    str9 = ""
                End If
            End If
            ' With no numerator term from c, b becomes the last numerator and loses its ×.
            If str10 = "" Then
                If b < 0 Then
                    str8 = "(" & b.ToString & ")"
                Else
                    str8 = b.ToString
                End If
                If b = 1 Then
                    str8 = ""
                End If
            End If
            ' If neither f nor h left a denominator term, e stands alone without ×.
            If str3 = "" And str9 = "" Then
                str7 = e.ToString

            End If

            ' Continuing the example above: the numerator 1 is dropped, giving #3× (-1)× x^y^z/2#.
            stkota(I) = "#" & str5 & str8 & str10 & set1 & "^" & set2 & "^" & set3 & "/" & str7 & str9 & str3 & "#"

            ' With every denominator 1, the fraction form is replaced by the plain coefficient
            ' product; the steps that clear a trailing × mirror mon4.
            If e = 1 And f = 1 And h = 1 Then
                If c < 0 Then
                    str10 = "(" & c.ToString & ")"
                Else
                    str10 = c.ToString
                End If
                If c = 1 Then
                    str10 = ""
                    If b < 0 Then
                        str8 = "(" & b.ToString & ")"
                    Else
                        str8 = b.ToString
                    End If
                    If b = 1 Then
                        str8 = ""
                        str5 = a.ToString
                    End If

                End If
                stkota(I) = str5 & str8 & str10 & "×" & set1 & "^" & set2 & "^" & set3
            End If

            stkota(I + 10) = mkota(I)
            stkota(I + 20) = ""
        Next
        ' The instruction line is drawn at the top with 15, and the ten rows follow at y = 55·I.
        Gyou2(0, 0, monst(0), 15)
        For I = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (I - 1) + 55, "(" & I.ToString & ") " & monst(I) & "=" & mkota(I), 30)
            Else
                Gyou2(0, 55 * (I - 1) + 55, "(" & I.ToString & ") " & monst(I), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Same method as Mon8, but here the first factor is squared: ((a/e)x)² × (b/f)yz × (c/k)xz,
    ''' so the product is (a²bc/e²fk)x³yz².
    ''' </summary>
    Public Sub Mon6()
        ' Clears the image and stkota first, then writes 22 into miti(1), like Mon5.
        syoki()
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        ' i serves as a loop counter and later holds the reduced answer denominator. r first holds
        ' the answer coefficient and is then reused for f's term in the worked line.
        Dim a, b, c, d, e, f, k, h, n, m, i As Integer
        Dim A1, A2, A3, B1, B2, B3, r, r1, r2, r3, r4, r5, r6 As String
        ' num counts problems from 1 and the outer loop stops after 10, so the same slots 1..10
        ' are filled as in the For-based generators.
        Dim num As Integer = 1
        Do
            A1 = ""
            A2 = ""
            A3 = ""
            B1 = ""
            B2 = ""
            B3 = ""
            r1 = ""
            r2 = ""
            r3 = ""
            r = ""
            r4 = ""
            r5 = ""
            r6 = ""
            ' Cases 0 To 7 and 8 cover every value Next(0, 9) can return.
            Select Case rnd.Next(0, 9)
                Case 0 To 7
                    A1 = "x"
                    A2 = "y"
                    A3 = "z"
                Case 8
                    A1 = "a"
                    A2 = "b"
                    A3 = "c"
            End Select

            ' Same retry as Mon8, but with a squared: a²·b·c / (e²·f·k).
            Do
                'a、eを作る
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                ' e, f and k are the denominators, always from 1 to 9. All signs come from a, b
                ' and c.
                e = rnd.Next(1, 10)

                'b、cを作る
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                f = rnd.Next(1, 10)

                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If
                k = rnd.Next(1, 10)
                'もとの形を作る　aを２乗
                m = a * a * b * c
                n = e * e * f * k
                'm/nを約分
                h = 1
                ' Searching up to 10000 covers every common divisor, because |a²bc| and e²fk are
                ' at most 81·9·9 = 6561.
                For i = 1 To 10000
                    If (m Mod i = 0) And (n Mod i = 0) Then
                        h = i
                    End If
                Next
                ' The division is exact because h divides both values, so storing the result in an
                ' Integer loses nothing.
                m = m / h
                n = n / h
            Loop Until Math.Abs(m) < 100 And n < 100
            '分数の約分　

            m = a
            n = e
            h = 1
            ' Per-factor reduction of a/e. Both values are at most 9 in size, so divisors up to 10
            ' are enough.
            For i = 1 To 10
                If (m Mod i = 0) And (n Mod i = 0) Then
                    h = i
                End If
            Next
            a = m / h
            e = n / h
            ' The squared factor keeps its parentheses unless it is the bare letter.
            If e = 1 Then
                Select Case a
                    Case Is < -1
                        B2 = "(" & a.ToString & A1 & ")^"
                    Case -1
                        B2 = "(-" & A1 & ")^"
                    Case 1
                        B2 = A1 & "^"
                    Case Is > 1
                        B2 = "(" & a.ToString & A1 & ")^"
                End Select
            Else
                If a < 0 Then
                    ' A fractional squared coefficient is written as #|a|/e# with the letter
                    ' inside the marker characters for both signs, followed by one more marker in
                    ' place of the ^.
                    B2 = "Í-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & A1 & "ÌÒ"
                Else
                    B2 = "Í#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & A1 & "ÌÒ"
                End If
            End If

            m = b
            n = f
            h = 1
            For i = 1 To 10
                If (m Mod i = 0) And (n Mod i = 0) Then
                    h = i
                End If
            Next
            b = m / h
            f = n / h
            ' The middle factor carries yz, so its coefficient stands before both letters.
            If f = 1 Then
                Select Case b
                    Case Is < -1
                        B1 = "(" & b.ToString & A2 & A3 & ")"
                    Case -1
                        B1 = "(-" & A2 & A3 & ")"
                    Case 1
                        B1 = A2 & A3
                    Case Is > 1
                        B1 = b.ToString & A2 & A3
                End Select
            Else
                If b < 0 Then
                    B1 = "Í-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & A2 & A3 & "Ì"
                Else
                    B1 = "#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & A2 & A3
                End If
            End If

            m = c
            n = k
            h = 1
            For i = 1 To 10
                If (m Mod i = 0) And (n Mod i = 0) Then
                    h = i
                End If
            Next
            c = m / h
            k = n / h
            ' The third factor carries xz, which supplies the third x together with the squared
            ' first factor.
            If k = 1 Then
                Select Case c
                    Case Is < -1
                        B3 = "(" & c.ToString & A1 & A3 & ")"
                    Case -1
                        B3 = "(-" & A1 & A3 & ")"
                    Case 1
                        B3 = A1 & A3
                    Case Is > 1
                        B3 = c.ToString & A1 & A3
                End Select
            Else
                If c < 0 Then
                    B3 = "Í-#" & Math.Abs(c).ToString & "/" & k.ToString & "#" & A1 & A3 & "Ì"
                Else
                    B3 = "#" & Math.Abs(c).ToString & "/" & k.ToString & "#" & A1 & A3
                End If
            End If

            ' Picks one of the six orders of the three factors at random.
            Select Case rnd.Next(0, 6)
                Case 0
                    monst(num) = B2 & "×" & B1 & "×" & B3
                Case 1
                    monst(num) = B2 & "×" & B3 & "×" & B1
                Case 2
                    monst(num) = B1 & "×" & B2 & "×" & B3
                Case 3
                    monst(num) = B1 & "×" & B3 & "×" & B2
                Case 4
                    monst(num) = B3 & "×" & B1 & "×" & B2
                Case 5
                    monst(num) = B3 & "×" & B2 & "×" & B1
            End Select
            '計算
            m = a * a * b * c
            ' The answer squares the reduced a and e. For example, a/e = -2/3, b/f = 1/2, c/k = 3
            ' gives m = 12, n = 18 and h = 6, so d = 2 and i = 3.
            n = e * e * f * k
            'm/nを約分
            h = 1
            For i = 1 To 10000
                If (m Mod i = 0) And (n Mod i = 0) Then
                    h = i
                End If
            Next
            d = m / h
            ' i now holds the answer denominator. The display loop below reassigns i before using
            ' it, so this value does not leak into the drawing.
            i = n / h
            If i = 1 Then
                Select Case d
                    Case Is < -1
                        r = d.ToString
                    Case -1
                        r = "-"
                    Case 1
                        r = ""
                    Case Is > 1
                        r = d.ToString
                End Select
            Else
                If d < 0 Then
                    r = "-#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
                Else
                    ' In the example this gives r = #2/3#, so the answer reads #2/3#x~yz^.
                    r = "#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
                End If
            End If
            ' x²·yz·xz = x³yz².
            mkota(num) = r & A1 & "~" & A2 & A3 & "^"
            ' In the step the first numerator and denominator carry ^ for the square.
            If e = 1 Then
                Select Case a
                    Case Is < -1
                        r4 = "(" & a.ToString & ")^× "
                    Case -1
                        r4 = "(-1)^× "
                    Case 1
                        r4 = ""
                    Case Is > 1
                        r4 = a.ToString & "^× "
                End Select
                r5 = ""
            Else
                If a < 0 Then
                    r4 = "(" & a.ToString & ")^× "
                Else
                    r4 = a.ToString & "^× "
                    If a = 1 Then
                        r4 = ""
                    End If
                End If
                ' The denominator e is squared too, so it is written with ^ and a following ×.
                r5 = e.ToString & "^× "
            End If
            If f = 1 Then
                Select Case b
                    Case Is < -1
                        r6 = "(" & b.ToString & ")× "
                    Case -1
                        r6 = "(-1)× "
                    Case 1
                        r6 = ""
                    Case Is > 1
                        r6 = b.ToString & "× "
                End Select
                ' r is reassigned here, after mkota(num) has already taken the answer coefficient
                ' from it. Moving this block above that line would change the answer text.
                r = ""
            Else
                If b < 0 Then
                    r6 = "(" & b.ToString & ")× "
                Else
                    r6 = b.ToString & "× "
                End If
                If b = 1 Then
                    r6 = ""
                End If
                r = f.ToString & "× "
            End If
            ' c is the last numerator term and k the last denominator term, so neither carries a
            ' trailing ×.
            If k = 1 Then
                Select Case c
                    Case Is < -1
                        r1 = "(" & c.ToString & ")"
                    Case -1
                        r1 = "(-1)"
                    Case 1
                        r1 = ""
                    Case Is > 1
                        r1 = c.ToString
                End Select
                r2 = ""
            Else
                If c < 0 Then
                    r1 = "(" & c.ToString & ")"
                Else
                    r1 = c.ToString
                    If c = 1 Then
                        r1 = ""
                    End If
                End If
                r2 = k.ToString
            End If
            ' A trailing × goes when nothing follows it: f's when k is 1, b's when c is 1.
            If r2 = "" Then
                r = f.ToString
                If f = 1 Then
                    r = ""
                End If
            End If
            If r1 = "" Then
                If b < 0 Then
                    r6 = "(" & b.ToString & ")"
                Else
                    r6 = b.ToString
                End If
                If b = 1 Then
                    r6 = ""
                End If
            End If
            ' When only a² is left in the numerator, its × goes too; a numerator of 1 is written.
            If r1 = "" And r6 = "" Then
                If a < 0 Then
                    r4 = "(" & a.ToString & ")^"
                Else
                    r4 = a.ToString & "^"
                End If
                If a = 1 Then
                    r4 = "1"
                End If
            End If
            ' When neither f nor k leaves a denominator term, e² stands alone, and a denominator
            ' of 1 is written as 1.
            If r2 = "" And r = "" Then
                r5 = e.ToString & "^"
                If e = 1 Then
                    r5 = "1"
                End If
            End If
            ' Example from above: a/e = -2/3, b/f = 1/2, c/k = 3 gives #(-2)^× 3/3^× 2#×x~yz^,
            ' with the letters after the fraction.
            stkota(num) = "#" & r4 & r6 & r1 & "/" & r5 & r & r2 & "#×" & A1 & "~" & A2 & A3 & "^"
            ' With every denominator 1, the fraction wrapper is dropped and only the coefficient
            ' product precedes × and the letters.
            If e = 1 And f = 1 And k = 1 Then
                stkota(num) = r4 & r6 & r1 & "×" & A1 & "~" & A2 & A3 & "^"
            End If
            stkota(num + 10) = mkota(num)
            stkota(num + 20) = ""
            ' num advances only after all of this problem's slots are written, so slots num, num +
            ' 10 and num + 20 always belong to the same problem.
            num = num + 1
        Loop Until num > 10

        ' Drawing uses the same layout as the other generators: the instruction at y = 0 and row i
        ' at y = 55·i.
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Same method as Mon6, but the third factor is (c/k)z: ((a/e)x)² × (b/f)yz × (c/k)z, so the
    ''' product is (a²bc/e²fk)x²yz².
    ''' </summary>
    Public Sub Mon7()
        ' Resets the output, then writes 22 into miti(1) like Mon5 and Mon6.
        syoki()
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, k, h, n, m, i As Integer
        Dim A1, A2, A3, B1, B2, B3, r, r1, r2, r3, r4, r5, r6 As String
        ' num runs from 1 to 10 through the outer Do loop and indexes monst, mkota and stkota.
        Dim num As Integer = 1
        Do
            A1 = ""
            A2 = ""
            A3 = ""
            B1 = ""
            B2 = ""
            B3 = ""
            r1 = ""
            r2 = ""
            r3 = ""
            r = ""
            r4 = ""
            r5 = ""
            r6 = ""
            ' x, y and z are chosen eight times in nine; otherwise a, b and c.
            Select Case rnd.Next(0, 9)
                Case 0 To 7
                    A1 = "x"
                    A2 = "y"
                    A3 = "z"
                Case 8
                    A1 = "a"
                    A2 = "b"
                    A3 = "c"
            End Select

            ' Same retry as Mon8, but with a squared: a²·b·c / (e²·f·k).
            Do
                'a、eを作る
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                ' Denominators are positive from 1 to 9, so every sign comes from the numerators.
                e = rnd.Next(1, 10)

                'b、cを作る
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                f = rnd.Next(1, 10)

                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If
                k = rnd.Next(1, 10)
                'もとの形を作る　aを２乗
                m = a * a * b * c
                n = e * e * f * k
                'm/nを約分
                h = 1
                ' Divisors up to 10000 cover |a²bc| and e²fk, which are at most 6561.
                For i = 1 To 10000
                    If (m Mod i = 0) And (n Mod i = 0) Then
                        h = i
                    End If
                Next
                m = m / h
                n = n / h
            Loop Until Math.Abs(m) < 100 And n < 100
            '分数の約分　

            m = a
            n = e
            h = 1
            ' Reduces a/e before the square is formatted, so for example 6/9 is printed as 2/3
            ' inside the squared term.
            For i = 1 To 10
                If (m Mod i = 0) And (n Mod i = 0) Then
                    h = i
                End If
            Next
            a = m / h
            e = n / h
            ' The squared factor keeps its parentheses unless it is the bare letter.
            If e = 1 Then
                Select Case a
                    Case Is < -1
                        B2 = "(" & a.ToString & A1 & ")^"
                    Case -1
                        B2 = "(-" & A1 & ")^"
                    Case 1
                        B2 = A1 & "^"
                    Case Is > 1
                        B2 = "(" & a.ToString & A1 & ")^"
                End Select
            Else
                If a < 0 Then
                    B2 = "Í-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & A1 & "ÌÒ"
                Else
                    B2 = "Í#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & A1 & "ÌÒ"
                End If
            End If

            m = b
            n = f
            h = 1
            For i = 1 To 10
                If (m Mod i = 0) And (n Mod i = 0) Then
                    h = i
                End If
            Next
            b = m / h
            f = n / h
            ' The middle factor carries yz, as in Mon6.
            If f = 1 Then
                Select Case b
                    Case Is < -1
                        B1 = "(" & b.ToString & A2 & A3 & ")"
                    Case -1
                        B1 = "(-" & A2 & A3 & ")"
                    Case 1
                        B1 = A2 & A3
                    Case Is > 1
                        B1 = b.ToString & A2 & A3
                End Select
            Else
                If b < 0 Then
                    B1 = "Í-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & A2 & A3 & "Ì"
                Else
                    B1 = "#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & A2 & A3
                End If
            End If

            m = c
            n = k
            h = 1
            For i = 1 To 10
                If (m Mod i = 0) And (n Mod i = 0) Then
                    h = i
                End If
            Next
            c = m / h
            k = n / h
            ' The third factor carries only z, so x appears only in the squared first factor and
            ' its power stays at 2.
            If k = 1 Then
                Select Case c
                    Case Is < -1
                        B3 = "(" & c.ToString & A3 & ")"
                    Case -1
                        B3 = "(-" & A3 & ")"
                    Case 1
                        B3 = A3
                    Case Is > 1
                        B3 = c.ToString & A3
                End Select
            Else
                If c < 0 Then
                    B3 = "Í-#" & Math.Abs(c).ToString & "/" & k.ToString & "#" & A3 & "Ì"
                Else
                    B3 = "#" & Math.Abs(c).ToString & "/" & k.ToString & "#" & A3
                End If
            End If

            ' Picks one of the six factor orders at random.
            Select Case rnd.Next(0, 6)
                Case 0
                    monst(num) = B2 & "×" & B1 & "×" & B3
                Case 1
                    monst(num) = B2 & "×" & B3 & "×" & B1
                Case 2
                    monst(num) = B1 & "×" & B2 & "×" & B3
                Case 3
                    monst(num) = B1 & "×" & B3 & "×" & B2
                Case 4
                    monst(num) = B3 & "×" & B1 & "×" & B2
                Case 5
                    monst(num) = B3 & "×" & B2 & "×" & B1
            End Select
            '計算
            m = a * a * b * c
            ' For example, a = 3, b = -1, c/k = 2/5 gives m = -18 and n = 5, which are coprime, so
            ' d = -18 and i = 5 and the answer is -#18/5#x^yz^.
            n = e * e * f * k
            'm/nを約分
            h = 1
            For i = 1 To 10000
                If (m Mod i = 0) And (n Mod i = 0) Then
                    h = i
                End If
            Next
            d = m / h
            ' i is overwritten here and then reassigned by the display loop before it is used for
            ' drawing.
            i = n / h
            If i = 1 Then
                Select Case d
                    Case Is < -1
                        r = d.ToString
                    Case -1
                        r = "-"
                    Case 1
                        r = ""
                    Case Is > 1
                        r = d.ToString
                End Select
            Else
                If d < 0 Then
                    r = "-#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
                Else
                    r = "#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
                End If
            End If
            ' x²·yz·z = x²yz².
            mkota(num) = r & A1 & "^" & A2 & A3 & "^"
            ' In the step the first numerator and denominator carry ^ for the square.
            If e = 1 Then
                Select Case a
                    Case Is < -1
                        r4 = "(" & a.ToString & ")^× "
                    Case -1
                        r4 = "(-1)^× "
                    Case 1
                        r4 = ""
                    Case Is > 1
                        r4 = a.ToString & "^× "
                End Select
                r5 = ""
            Else
                If a < 0 Then
                    r4 = "(" & a.ToString & ")^× "
                Else
                    r4 = a.ToString & "^× "
                    If a = 1 Then
                        r4 = ""
                    End If
                End If
                ' As in Mon6, a fractional square puts e² into the denominator with its own ×.
                r5 = e.ToString & "^× "
            End If
            If f = 1 Then
                Select Case b
                    Case Is < -1
                        r6 = "(" & b.ToString & ")× "
                    Case -1
                        r6 = "(-1)× "
                    Case 1
                        r6 = ""
                    Case Is > 1
                        r6 = b.ToString & "× "
                End Select
                ' r is reused for f's denominator term only after mkota(num) has captured the
                ' answer coefficient.
                r = ""
            Else
                If b < 0 Then
                    r6 = "(" & b.ToString & ")× "
                Else
                    r6 = b.ToString & "× "
                End If
                If b = 1 Then
                    r6 = ""
                End If
                r = f.ToString & "× "
            End If
            If k = 1 Then
                Select Case c
                    Case Is < -1
                        r1 = "(" & c.ToString & ")"
                    Case -1
                        r1 = "(-1)"
                    Case 1
                        r1 = ""
                    Case Is > 1
                        r1 = c.ToString
                End Select
                r2 = ""
            Else
                If c < 0 Then
                    r1 = "(" & c.ToString & ")"
                Else
                    r1 = c.ToString
                    If c = 1 Then
                        r1 = ""
                    End If
                End If
                ' k is the last denominator term and gets no trailing ×.
                r2 = k.ToString
            End If
            ' A trailing × goes when nothing follows it: f's when k is 1, b's when c is 1.
            If r2 = "" Then
                r = f.ToString
                If f = 1 Then
                    r = ""
                End If
            End If
            If r1 = "" Then
                If b < 0 Then
                    r6 = "(" & b.ToString & ")"
                Else
                    r6 = b.ToString
                End If
                If b = 1 Then
                    r6 = ""
                End If
            End If
            ' When only a² is left in the numerator, its × goes too; a numerator of 1 is written.
            If r1 = "" And r6 = "" Then
                If a < 0 Then
                    r4 = "(" & a.ToString & ")^"
                Else
                    r4 = a.ToString & "^"
                End If
                If a = 1 Then
                    r4 = "1"
                End If
            End If
            ' If only e² remains in the denominator, its × is dropped; e = 1 is written as 1.
            If r2 = "" And r = "" Then
                r5 = e.ToString & "^"
                If e = 1 Then
                    r5 = "1"
                End If
            End If
            ' Continuing the example: a = 3, b = -1, c/k = 2/5 gives #3^× (-1)× 2/5#×x^yz^.
            stkota(num) = "#" & r4 & r6 & r1 & "/" & r5 & r & r2 & "#×" & A1 & "^" & A2 & A3 & "^"
            ' With no denominators the plain coefficient product replaces the fraction.
            If e = 1 And f = 1 And k = 1 Then
                stkota(num) = r4 & r6 & r1 & "×" & A1 & "^" & A2 & A3 & "^"
            End If
            stkota(num + 10) = mkota(num)
            stkota(num + 20) = ""
            ' Advancing num last keeps the three slots of each problem consistent.
            num = num + 1
        Loop Until num > 10

        ' The page is drawn only after all ten problems exist, with answers appended to each row
        ' when RadioButton5 is checked.
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub

End Class
