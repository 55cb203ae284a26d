' Generates random practice problems that multiply a binomial by a coefficient. Siki9 and Siki10
' use a whole-number multiplier, placed before or after the bracket. Siki11 uses a reduced
' fraction, and Siki12 writes the product over a single denominator. Each method calls syoki
' first, then sets miti(1) and monst(0). It then writes the problem to monst0, the simplified
' result to mkota0, and up to three display lines to stkota0, stkota1 and stkota2. Coefficients
' are random values of 1–9 with a random sign. Each term is formatted with coefficient 1 dropped,
' -1 written as a bare minus, and explicit plus signs on later terms.
Partial Public Class Form101
    Inherits Form

    Public Sub Siki9()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim rni As Integer
        ' rni chooses the letter pair: 0–7 (eight chances in ten) gives x and y, 8 gives a and b,
        ' and 9 gives "x^" and "x".
        rni = rnd.Next(0, 10) '数字のタイプ
        Dim a As Integer
        Dim b As Integer
        Dim ans21 As Integer
        Dim ans31 As Integer

        Dim ans32 As Integer

        Dim hara51 As String = ""
        Dim hara52 As String = ""
        Dim hara21 As String = ""
        Dim hara31 As String = ""

        Dim hara41 As String = ""
        Dim hara42 As String = ""

        Dim hara101 As String = ""
        Dim hara102 As String = ""

        If 0 <= rni And rni <= 7 Then
            hara41 = "x"
            hara42 = "y"
        ElseIf rni = 8 Then
            hara41 = "a"
            hara42 = "b"
        ElseIf rni = 9 Then
            hara41 = "x^"
            hara42 = "x"
        End If

        ' Next's upper bound is exclusive, so a and b each get a magnitude of 1–9 and are negated
        ' with probability one half; neither can be zero.
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If

        ' ans21 is the outside multiplier. Because a drawn 1 is turned into -1, the multiplier is
        ' never 1, though -1 remains possible.
        ans21 = rnd.Next(1, 10)      '項が3つ
        If rnd.Next(0, 2) < 1 Then
            ans21 = -1 * ans21
        End If
        If ans21 = 1 Then
            ans21 = -1
        End If

        ' The first term gets no leading plus, and its coefficient 1 is written as the bare
        ' letter.
        Select Case a
            Case Is < -1
                hara51 = a.ToString + hara41
            Case -1
                hara51 = "-" + hara41
            Case 1
                hara51 = hara41
            Case Is > 1
                hara51 = a.ToString + hara41
        End Select

        ' The second term always carries its own sign, so positive values get "+" and the pieces
        ' can be concatenated directly.
        Select Case b
            Case Is < -1
                hara52 = b.ToString + hara42
            Case -1
                hara52 = "-" + hara42
            Case 1
                hara52 = "+" + hara42
            Case Is > 1
                hara52 = "+" + b.ToString + hara42
        End Select

        ' A multiplier of -1 becomes a lone minus, giving a problem such as "-(2x+3y)".
        Select Case ans21
            Case Is < -1
                hara21 = ans21.ToString
            Case -1
                hara21 = "-"
            Case 1
                hara21 = ""
            Case Is > 1
                hara21 = ans21.ToString
        End Select


        monst0 = hara21 + "(" + hara51 + hara52 + ")"


        ' Example: ans21=-3, a=2, b=-4 gives the problem "-3(2x-4y)", ans31=-6 ("-6x") and
        ' ans32=12, so mkota0 is "-6x+12y".
        ans31 = a * ans21

        Select Case ans31
            Case Is < -1
                hara101 = ans31.ToString + hara41
            Case -1
                hara101 = "-" + hara41
            Case 0
                hara101 = ""
            Case 1
                hara101 = hara41
            Case Is > 1
                hara101 = ans31.ToString + hara41
        End Select


        ans32 = ans21 * b

        Select Case ans32
            Case Is < -1
                mkota0 = hara101 + ans32.ToString + hara42
            Case -1
                mkota0 = hara101 + "-" + hara42
            Case 0
                mkota0 = hara101
            Case 1
                mkota0 = hara101 + "+" + hara42
            Case Is > 0
                mkota0 = hara101 + "+" + ans32.ToString + hara42
        End Select


        ' The working line multiplies each term separately and brackets negative terms. In the
        ' example above it becomes "-3×2x+(-3)×(-4y)".
        Select Case a
            Case Is < 0
                hara102 = ans21.ToString + "×(" + hara51 + ")"
            Case Else
                hara102 = ans21.ToString + "×" + hara51
        End Select

        Select Case ans21
            Case Is < 0
                Select Case b
                    Case Is < 0
                        hara31 = "+(" + ans21.ToString + ")×(" + hara52 + ")"
                    Case Else
                        hara31 = "+(" + ans21.ToString + ")×" + b.ToString + hara42
                        If b = 1 Then
                            hara31 = "+(" + ans21.ToString + ")×" + hara42
                        End If
                End Select
            Case Else
                Select Case b
                    Case Is < 0
                        hara31 = "+" + ans21.ToString + "×(" + hara52 + ")"
                    Case Else
                        hara31 = "+" + ans21.ToString + "×" + b.ToString + hara42
                        If b = 1 Then
                            hara31 = "+" + ans21.ToString + "×" + hara42
                        End If
                End Select
        End Select

        ' stkota0 holds the working, stkota1 the result and stkota2 is emptied, so two display
        ' lines are used.
        stkota0 = hara102 + hara31
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    Public Sub Siki10()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim rni As Integer
        rni = rnd.Next(0, 10) '数字のタイプ
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim ans31 As Integer
        Dim hara51 As String = ""
        Dim hara52 As String = ""
        Dim hara21 As String = ""
        Dim hara41 As String = ""
        Dim hara42 As String = ""
        Dim hara101 As String = ""

        If 0 <= rni And rni <= 7 Then
            hara41 = "x"
            hara42 = "y"
        ElseIf rni = 8 Then
            hara41 = "a"
            hara42 = "b"
        ElseIf rni = 9 Then
            hara41 = "x^"
            hara42 = "x"
        End If

        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If

        ' c is the multiplier written after the bracket and follows the same rule as in Siki9: a
        ' drawn 1 becomes -1.
        c = rnd.Next(1, 10)      '項が3つ
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If
        If c = 1 Then
            c = -1
        End If

        Select Case a
            Case Is < -1
                hara51 = a.ToString + hara41
            Case -1
                hara51 = "-" + hara41
            Case 1
                hara51 = hara41
            Case Is > 1
                hara51 = a.ToString + hara41
        End Select

        Select Case b
            Case Is < -1
                hara52 = b.ToString + hara42
            Case -1
                hara52 = "-" + hara42
            Case 1
                hara52 = "+" + hara42
            Case Is > 1
                hara52 = "+" + b.ToString + hara42
        End Select

        ' Negative multipliers are bracketed because they follow "×", so -4 appears as "(-4)".
        Select Case c
            Case Is < -1
                hara21 = "(" + c.ToString + ")"
            Case -1
                hara21 = "(-1)"
            Case 1
                hara21 = "0"
            Case Is > 1
                hara21 = c.ToString
        End Select

        monst0 = "(" + hara51 + hara52 + ")×" + hara21

        ' Example: a=3, b=-2, c=-4 gives the problem "(3x-2y)×(-4)", a·c=-12 ("-12x") and c·b=8,
        ' so the result is "-12x+8y".
        ans31 = a * c

        Select Case ans31
            Case Is < -1
                hara101 = ans31.ToString + hara41
            Case -1
                hara101 = "-" + hara41
            Case 0
                hara101 = ""
            Case 1
                hara101 = hara41
            Case Is > 1
                hara101 = ans31.ToString + hara41
        End Select

        ans31 = c * b

        Select Case ans31
            Case Is < -1
                mkota0 = hara101 + ans31.ToString + hara42
            Case -1
                mkota0 = hara101 + "-" + hara42
            Case 0
                mkota0 = hara101
            Case 1
                mkota0 = hara101 + "+" + hara42
            Case Is > 0
                mkota0 = hara101 + "+" + ans31.ToString + hara42
        End Select
        ' The working line repeats the multiplier after each term and does not bracket the terms,
        ' for example "3x×(-4)-2y×(-4)".
        stkota0 = hara51 + "×" + hara21 + hara52 + "×" + hara21
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    Public Sub Siki11()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim rni As Integer
        rni = rnd.Next(0, 10) '数字のタイプ
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer

        Dim ans21 As String = ""

        Dim bunsi2 As Integer
        Dim bunbo2 As Integer
        Dim syou As Integer

        Dim hara51 As String = ""
        Dim hara52 As String = ""
        Dim hara21 As String = ""

        Dim hara41 As String = ""
        Dim hara42 As String = ""

        If 0 <= rni And rni <= 7 Then
            hara41 = "x"
            hara42 = "y"
        ElseIf rni = 8 Then
            hara41 = "a"
            hara42 = "b"
        ElseIf rni = 9 Then
            hara41 = "x^"
            hara42 = "x"
        End If

        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If

        Select Case a
            Case Is < -1
                hara51 = a.ToString + hara41
            Case -1
                hara51 = "-" + hara41
            Case 1
                hara51 = hara41
            Case Is > 1
                hara51 = a.ToString + hara41
        End Select

        Select Case b
            Case Is < -1
                hara52 = b.ToString + hara42
            Case -1
                hara52 = "-" + hara42
            Case 1
                hara52 = "+" + hara42
            Case Is > 1
                hara52 = "+" + b.ToString + hara42
        End Select

        ' Draws numerator and denominator in 1–9 and retries while the reduced denominator is 1,
        ' so the coefficient is never a whole number. The inner loop keeps the largest x in 1–10
        ' that divides both values; since both are at most 9, that is their greatest common
        ' divisor. Dividing by it is exact, so the Integer assignments lose nothing.
        Do
            c = rnd.Next(1, 10)
            d = rnd.Next(1, 10)
            bunsi2 = c
            bunbo2 = d
            syou = 1
            For x = 1 To 10
                If bunsi2 Mod x = 0 And bunbo2 Mod x = 0 Then
                    syou = x
                End If
            Next
            bunsi2 = bunsi2 / syou
            bunbo2 = bunbo2 / syou
        Loop While bunbo2 = 1


        ' The loop leaves c and d unreduced, for example 6 and 4, so the sign is applied and the
        ' pair is reduced again below. That example becomes -3/2.
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If

        bunsi2 = c
        bunbo2 = d
        syou = 1
        For x = 1 To 10
            If bunsi2 Mod x = 0 And bunbo2 Mod x = 0 Then
                syou = x
            End If
        Next
        bunsi2 = bunsi2 / syou
        bunbo2 = bunbo2 / syou

        c = bunsi2
        d = bunbo2

        ' Fractions are written as "#numerator/denominator#" with any minus outside the marks. For
        ' a negative coefficient, hara21 also wraps the text in marker characters for the working
        ' line.
        If d = 1 Then
            ans21 = c.ToString
        Else
            If c < 0 Then
                ans21 = "-#" + Math.Abs(c).ToString + "/" + d.ToString + "#"
                hara21 = "Í" + ans21 + "Ì"
            Else
                ans21 = "#" + Math.Abs(c).ToString + "/" + d.ToString + "#"
                hara21 = ans21
            End If
        End If

        monst0 = ans21 + "(" + hara51 + hara52 + ")"


        ' Each result coefficient is the product over d, reduced the same way. Because d is at
        ' most 9, searching up to 10 still finds the full common divisor. Example: a=4, c=-3, d=2
        ' gives -12/2, which reduces to -6/1, shown as "-6x".
        bunsi2 = a * c
        bunbo2 = d
        syou = 1
        For x = 1 To 10
            If bunsi2 Mod x = 0 And bunbo2 Mod x = 0 Then
                syou = x
            End If
        Next
        bunsi2 = bunsi2 / syou
        bunbo2 = bunbo2 / syou

        If bunbo2 = 1 Then
            Select Case bunsi2
                Case Is < -1
                    mkota0 = bunsi2.ToString + hara41
                Case -1
                    mkota0 = "-" + hara41
                Case 0
                    mkota0 = ""
                Case 1
                    mkota0 = hara41
                Case Is > 1
                    mkota0 = bunsi2.ToString + hara41
            End Select

        Else
            If bunsi2 < 0 Then
                mkota0 = "-#" + Math.Abs(bunsi2).ToString + "/" + bunbo2.ToString + "#" + hara41
            Else
                mkota0 = "#" + Math.Abs(bunsi2).ToString + "/" + bunbo2.ToString + "#" + hara41
            End If

            If bunsi2 = 0 Then
                mkota0 = ""
            End If
        End If

        ' The second term always carries a sign. Continuing the example with b=-5, b·c=15 over 2
        ' stays a fraction, so mkota0 becomes "-6x+#15/2#y".
        bunsi2 = b * c
        bunbo2 = d
        syou = 1
        For x = 1 To 10
            If bunsi2 Mod x = 0 And bunbo2 Mod x = 0 Then
                syou = x
            End If
        Next
        bunsi2 = bunsi2 / syou
        bunbo2 = bunbo2 / syou

        If bunbo2 = 1 Then
            Select Case bunsi2
                Case Is < -1
                    mkota0 = mkota0 + bunsi2.ToString + hara42
                Case -1
                    mkota0 = mkota0 + "-" + hara42
                Case 0
                    mkota0 = mkota0
                Case 1
                    mkota0 = mkota0 + "+" + hara42
                Case Is > 1
                    mkota0 = mkota0 + "+" + bunsi2.ToString + hara42
            End Select
        Else
            If bunsi2 < 0 Then
                mkota0 = mkota0 + "-#" + Math.Abs(bunsi2).ToString + "/" + bunbo2.ToString + "#" + hara42
            Else
                mkota0 = mkota0 + "+#" + Math.Abs(bunsi2).ToString + "/" + bunbo2.ToString + "#" + hara42
            End If

            If bunsi2 = 0 Then
                mkota0 = mkota0
            End If
        End If

        ' An empty result is shown as "0".
        If mkota0 = "" Then
            mkota0 = "0"
        End If
        ' For the working line, negative terms are bracketed, and the positive second term loses
        ' its "+" because stkota0 writes the plus explicitly.
        Select Case a
            Case Is < 0
                hara51 = "(" + hara51 + ")"
            Case Else
                hara51 = hara51
        End Select

        Select Case b
            Case Is < 0
                hara52 = "(" + hara52 + ")"
            Case Else
                hara52 = hara52.Replace("+", "")
        End Select


        ' With the example values this reads: the coefficient "-#3/2#", then "×4x+", then the
        ' marked coefficient, then "×(-5y)".
        stkota0 = ans21 + "×" + hara51 + "+" + hara21 + "×" + hara52       '答えを隠しておく
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    Public Sub Siki12()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim rni As Integer
        rni = rnd.Next(0, 10) '数字のタイプ
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer

        Dim ans11 As String = ""

        Dim ans21 As Integer
        Dim ans22 As Integer
        Dim bunsi2 As Integer
        Dim bunbo2 As Integer
        Dim syou As Integer

        Dim hara1 As String = ""
        Dim hara61 As String = ""
        Dim hara62 As String = ""
        Dim hara2 As String = ""

        Dim hara51 As String = ""
        Dim hara52 As String = ""

        If 0 <= rni And rni <= 7 Then
            hara51 = "x"
            hara52 = "y"
        ElseIf rni = 8 Then
            hara51 = "a"
            hara52 = "b"
        ElseIf rni = 9 Then
            hara51 = "x^"
            hara52 = "x"
        End If

        ' The whole draw repeats until the reduced denominator d divides b; that condition is
        ' checked at the loop's end.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            ' b is a times 2–6, possibly negated, so b is always a multiple of a.
            b = rnd.Next(2, 7) * a      '必ず割り切れる。
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If

            Select Case a
                Case Is < -1
                    hara61 = a.ToString + hara51
                Case -1
                    hara61 = "-" + hara51
                Case 1
                    hara61 = hara51
                Case Is > 1
                    hara61 = a.ToString + hara51
            End Select
            ' hara1 and hara2 keep the original terms, because hara61 and hara62 are reused later
            ' for the result and the working.
            hara1 = hara61
            Select Case b
                Case Is < -1
                    hara62 = b.ToString + hara52
                Case -1
                    hara62 = "-" + hara52
                Case 1
                    hara62 = "+" + hara52
                Case Is > 1
                    hara62 = "+" + b.ToString + hara52
            End Select
            hara2 = hara62

            ' The same draw-and-reduce as in Siki11, which guarantees d is greater than 1.
            Do
                c = rnd.Next(1, 10)
                d = rnd.Next(1, 10)
                bunsi2 = c
                bunbo2 = d
                syou = 1
                For x = 1 To 10
                    If bunsi2 Mod x = 0 And bunbo2 Mod x = 0 Then
                        syou = x
                    End If
                Next
                bunsi2 = bunsi2 / syou
                bunbo2 = bunbo2 / syou
            Loop While bunbo2 = 1


            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If

            bunsi2 = c
            bunbo2 = d
            syou = 1
            For x = 1 To 10
                If bunsi2 Mod x = 0 And bunbo2 Mod x = 0 Then
                    syou = x
                End If
            Next
            bunsi2 = bunsi2 / syou
            bunbo2 = bunbo2 / syou
            c = bunsi2
            d = bunbo2
        Loop While Not b Mod d = 0 '必ず割り切れるようにするためwhileで回す

        ' The multiplier is formatted as in Siki11, with a whole number shown plainly and a
        ' fraction in "#" marks.
        If d = 1 Then
            ans11 = c.ToString
        Else
            If c < 0 Then
                ans11 = "-#" + Math.Abs(c).ToString + "/" + d.ToString + "#"
            Else
                ans11 = "#" + Math.Abs(c).ToString + "/" + d.ToString + "#"
            End If
        End If
        monst0 = ans11 + "(" + hara61 + hara62 + ")"



        '計算部分
        ans21 = a * c
        ' Both numerator products and the denominator are divided by the largest common divisor of
        ' all three. Example: a=3, b=6, c=1, d=3 gives 3, 6 and 3; dividing by 3 leaves 1, 2 and
        ' 1, so the result is "x+2y" with no fraction.
        ans22 = b * c
        bunbo2 = d
        syou = 1
        For x = 1 To 10
            If ans21 Mod x = 0 And bunbo2 Mod x = 0 And ans22 Mod x = 0 Then
                syou = x
            End If
        Next
        ans21 = ans21 / syou
        ans22 = ans22 / syou
        bunbo2 = bunbo2 / syou

        Select Case ans21
            Case Is < -1
                hara61 = ans21.ToString + hara51
            Case -1
                hara61 = "-" + hara51
            Case 1
                hara61 = hara51
            Case Is > 1
                hara61 = ans21.ToString + hara51
        End Select

        Select Case ans22
            Case Is < -1
                hara62 = ans22.ToString + hara52
            Case -1
                hara62 = "-" + hara52
            Case 1
                hara62 = "+" + hara52
            Case Is > 1
                hara62 = "+" + ans22.ToString + hara52
        End Select

        mkota0 = hara61 + hara62
        ' Otherwise the whole numerator is wrapped over the denominator. For example, a=2, b=-6,
        ' c=-1, d=3 gives "#-2x+6y/3#".
        If bunbo2 = 1 Then
            mkota0 = mkota0
        Else
            mkota0 = "#" + mkota0 + "/" + bunbo2.ToString + "#"
        End If
        If mkota0 = "" Then
            mkota0 = "0"
        End If

        ' stkota0 rewrites the problem as a single fraction. A c of -1 or 1 is then rewritten
        ' without the 1, as in "#-(2x-6y)/3#".
        stkota0 = "#" + c.ToString + "(" + hara1 + hara2 + ")/" + d.ToString + "#"        '答えを隠しておく

        If c = -1 Then
            stkota0 = "#-(" + hara1 + hara2 + ")/" + d.ToString + "#"
        End If
        If c = 1 Then
            stkota0 = "#" + hara1 + hara2 + "/" + d.ToString + "#"
        End If

        ' These terms use the unreduced products c·a and c·b, so the intermediate line shows the
        ' multiplication before any reduction.
        Select Case c * a
            Case Is < -1
                hara61 = (c * a).ToString + hara51
            Case -1
                hara61 = "-" + hara51
            Case 1
                hara61 = hara51
            Case Is > 1
                hara61 = (c * a).ToString + hara51
        End Select

        Select Case c * b
            Case Is < -1
                hara62 = (c * b).ToString + hara52
            Case -1
                hara62 = "-" + hara52
            Case 1
                hara62 = "+" + hara52
            Case Is > 1
                hara62 = "+" + (c * b).ToString + hara52
        End Select


        ' Working lines identical to the result are dropped, so nothing repeats. In the a=2, b=-6,
        ' c=-1, d=3 example, stkota1 equals mkota0, so stkota2 is cleared.
        If stkota0 = mkota0 Then
            stkota1 = ""
            stkota2 = ""
        Else
            stkota1 = "#" + hara61 + hara62 + "/" + d.ToString + "#"
            If stkota1 = mkota0 Then
                stkota2 = ""
            Else
                stkota2 = mkota0
            End If
        End If
        ' When c is 1 the multiplied form would just repeat the original terms, so it is skipped
        ' and stkota1 receives the result directly.
        If c = 1 Then
            stkota0 = "#" + hara1 + hara2 + "/" + d.ToString + "#"        '答えを隠しておく
            If stkota0 = mkota0 Then
                stkota1 = ""
                stkota2 = ""
            Else
                stkota1 = mkota0
                stkota2 = ""
            End If
        End If
    End Sub
End Class
