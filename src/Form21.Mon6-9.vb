' Generates and draws four kinds of ten-question algebra worksheets. The first is a whole number
' times a bracket of two fractional-coefficient terms and a constant. The next two are expansions
' of the form c(...)+f(...), without and with constants. The last is a two-term polynomial divided
' by an integer. Each of Mon6 to Mon9 calls syoki, paints a 600 by 610 white rectangle, puts the
' heading in monst(0), then fills monst, mkota and stkota for indices 1 to 10 from values drawn
' with rnd: the problem text goes to monst(n), the final answer to mkota(n), and worked or answer
' strings to stkota(n), stkota(n+10) and stkota(n+20). After the loop each method draws the
' heading and ten problems with Gyou2, adds "=" and the answer when RadioButton5 is checked, then
' assigns img to PictureBox1.
Partial Public Class Form21
    Inherits Form

    ''' <summary>
    ''' Builds problems of the form e × (a/b·v1 + c/d·v2 + f/h), where e is the least common
    ''' multiple of the three denominators, so every term of the distributed answer is an integer.
    ''' </summary>
    Public Sub Mon6()
        '1次式の乗除混合（1つ）　既決答３要素
        syoki()
        miti(1) = 1
        miti(10) = 6

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim op As Integer
        Dim a, b, c, d, e, f, h, i, j, k, l, m, n, o, p As Integer
        Dim op1, op2, op3, op4, op5, op6, op7, op8, op9 As String
        ' One pass per problem; all op strings are reset first so no text carries over from the
        ' previous problem. In eight of ten draws the variable names are x and y, in one a and b,
        ' and in one "x^" and x.
        For iti = 1 To 10
            op1 = ""
            op2 = ""
            op4 = ""
            op3 = ""
            op5 = ""
            op6 = ""
            op7 = ""
            op8 = ""
            op9 = ""
            op = rnd.Next(0, 10)
            If op >= 0 And op <= 7 Then
                op4 = "x"
                op5 = "y"
            ElseIf op = 8 Then
                op4 = "a"
                op5 = "b"
            ElseIf op = 9 Then
                op4 = "x^"
                op5 = "x"
            End If

            ' The outer Do redraws every coefficient until the resulting multiplier e is below
            ' 100.
            Do
                Do
                    Do
                        ' a is drawn from ±1..9 and b from 1..9, then both are divided by their
                        ' largest common divisor up to 10, which is their gcd because both
                        ' magnitudes are at most 9; e.g. a=-6, b=4 gives l=2 and the fraction
                        ' -3/4. VB's Mod gives -6 Mod 2 = 0, so negative numerators reduce the
                        ' same way.
                        a = rnd.Next(1, 10)
                        If rnd.Next(0, 2) < 1 Then a = -1 * a
                        b = rnd.Next(1, 10)
                        i = a : j = b : l = 1
                        For k = 1 To 10
                            If i Mod k = 0 And j Mod k = 0 Then l = k
                        Next k
                        ' / yields a Double, but l divides both values exactly, so assigning back
                        ' to Integer loses nothing.
                        i = i / l : j = j / l
                    Loop Until j <> 1
                    a = i : b = j
                    Do
                        c = rnd.Next(1, 10)
                        If rnd.Next(0, 2) < 1 Then c = -1 * c
                        d = rnd.Next(1, 10)
                        i = c : j = d : l = 1
                        For k = 1 To 10
                            If i Mod k = 0 And j Mod k = 0 Then l = k
                        Next k
                        i = i / l : j = j / l
                    Loop Until j <> 1
                    c = i : d = j
                Loop Until b <> d
                ' The constant f/h is reduced the same way but is allowed to end with h=1, in
                ' which case it is a plain integer.
                f = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then f = -1 * f
                h = rnd.Next(1, 10)
                i = f : j = h : l = 1
                For k = 1 To 10
                    If i Mod k = 0 And j Mod k = 0 Then l = k
                Next k
                f = i / l : h = j / l
                ' op3 is the constant as it appears inside the bracket, always with a sign. op9 is
                ' the same value as the right operand of a product in the worked step: a negative
                ' integer is parenthesised and a negative fraction is wrapped in the Í and Ì
                ' markers that also enclose the bracket in monst.
                If h = 1 Then
                    If f < 0 Then
                        op3 = f.ToString
                        op9 = "(" & f.ToString & ")"
                    Else
                        op3 = "+" & f.ToString
                        op9 = f.ToString
                    End If
                Else
                    If f < 0 Then
                        ' Fractions are written as absolute numerator and denominator between #
                        ' markers, with the sign placed outside them.
                        op3 = "-#" & (Math.Abs(f)).ToString & "/" & h.ToString & "#"
                        op9 = "Í" & op3 & "Ì"
                    Else
                        op3 = "+#" & (Math.Abs(f)).ToString & "/" & h.ToString & "#"
                        op9 = "#" & (Math.Abs(f)).ToString & "/" & h.ToString & "#"
                    End If
                End If

                ' Computes e as the least common multiple of b, d and h. m removes the factor
                ' shared by all three, then n, o and p remove the factors shared by each pair, and
                ' e multiplies the leftovers with every removed factor. Example b=2, d=4, h=6: m=2
                ' leaves 1, 2, 3, no pair shares a factor, so e=1·2·3·2=12. For b=4, d=6, h=1:
                ' m=1, n=2 leaves 2, 3, 1, so e=2·3·1·2=12.
                i = b : j = d : k = h : m = 1
                For l = 1 To 10
                    If i Mod l = 0 And j Mod l = 0 And k Mod l = 0 Then
                        m = l
                    End If
                Next l
                i = i / m : j = j / m : k = k / m
                n = 1
                For l = 1 To 10
                    If i Mod l = 0 And j Mod l = 0 Then
                        n = l
                    End If
                Next l
                i = i / n : j = j / n
                o = 1
                For l = 1 To 10
                    If i Mod l = 0 And k Mod l = 0 Then
                        o = l
                    End If
                Next l
                i = i / o : k = k / o
                p = 1
                For l = 1 To 10
                    If k Mod l = 0 And j Mod l = 0 Then
                        p = l
                    End If
                Next l
                k = k / p : j = j / p
                ' e is at least 2 because b and d are both above 1; a value of 100 or more sends
                ' the loop back for a full redraw.
                e = i * j * k * m * n * o * p

            Loop Until e < 100
            ' The sign is chosen after the bound check, so the limit applies to the magnitude
            ' only.
            If rnd.Next(0, 2) < 1 Then e = -1 * e

            op2 = e.ToString()
            ' A numerator of ±1 drops the digit and puts the variable alone over the denominator,
            ' e.g. -#x/3#. The first term has no "+" when positive, while the second always
            ' carries its sign.
            If a < 0 Then
                op1 = "-#" & (Math.Abs(a)).ToString & "/" & b.ToString & "#" & op4
                If a = -1 Then op1 = "-#" & op4 & "/" & b.ToString & "#"
            Else
                op1 = "#" & (Math.Abs(a)).ToString & "/" & b.ToString & "#" & op4
                If a = 1 Then op1 = "#" & op4 & "/" & b.ToString & "#"
            End If
            If c < 0 Then
                op8 = "-#" & (Math.Abs(c)).ToString & "/" & d.ToString & "#" & op5
                If c = -1 Then op8 = "-#" & op5 & "/" & d.ToString & "#"
            Else
                op8 = "+#" & (Math.Abs(c)).ToString & "/" & d.ToString & "#" & op5
                If c = 1 Then op8 = "+#" & op5 & "/" & d.ToString & "#"
            End If

            ' The problem is e followed by the three bracket terms between the Í and Ì markers.
            monst(iti) = op2 & "Í" & op1 & op8 & op3 & "Ì"

            ' Each answer coefficient is numerator × e / denominator, which is an integer because
            ' the denominator divides e. It is never 0, since a, c and f are nonzero. Example:
            ' e=12, a=-3, b=4 gives -9 and the text "-9x". Only this first term goes without a
            ' leading "+".
            i = a * e / b
            Select Case i
                Case Is < -1
                    mkota(iti) = i.ToString & op4
                Case -1
                    mkota(iti) = "-" & op4
                Case 1
                    mkota(iti) = op4
                Case Is > 1
                    mkota(iti) = i.ToString & op4
            End Select
            i = c * e / d
            Select Case i
                Case Is < -1
                    mkota(iti) &= i.ToString & op5
                Case -1
                    mkota(iti) &= "-" & op5
                Case 1
                    mkota(iti) &= "+" & op5
                Case Is > 1
                    mkota(iti) &= "+" & i.ToString & op5
            End Select
            ' The constant always gets a sign because it follows the variable terms.
            i = f * e / h
            If i < 0 Then
                mkota(iti) &= i.ToString
            Else
                mkota(iti) &= "+" & i.ToString
            End If

            ' op7 is e as the multiplier of the second and third products in the worked step,
            ' parenthesised when negative; op2 stays bare because it starts the line.
            If e < 0 Then
                op7 = "(" & op2 & ")"
            Else
                op7 = op2
            End If
            If e = -1 Then
                op2 = "-1"
                op7 = "(-1)"
            End If
            ' In the worked step negative fraction terms are enclosed in Í and Ì, and the leading
            ' "+" of positive ones is removed because an explicit "+" already joins the products.
            If a < 0 Then
                op1 = "Í" & op1 & "Ì"
            Else
                op1 = op1.Replace("+", "")
            End If
            If c < 0 Then
                op8 = "Í" & op8 & "Ì"
            Else
                op8 = op8.Replace("+", "")
            End If

            ' stkota(iti) holds the distributed form e×(first term) + e×(second term) +
            ' e×(constant), stkota(iti+10) holds the answer, and stkota(iti+20) is left empty.
            stkota(iti) = op2 & "×" & op1 & "+" & op7 & "×" & op8 & "+" & op7 & "×" & op9
            stkota(iti + 10) = mkota(iti)
            stkota(iti + 20) = ""

        Next iti

        ' The heading is drawn at the top, then problem n at y = 55n (55 to 550); RadioButton5
        ' decides whether "=answer" is appended.
        Gyou2(0, 0, monst(0), 15)
        For iti = 1 To 10
            If RadioButton5.Checked Then Gyou2(0, 55 * (iti - 1) + 55, "(" & iti.ToString & ") " & monst(iti) & "=" & mkota(iti), 25) Else Gyou2(0, 55 * (iti - 1) + 55, "(" & iti.ToString & ") " & monst(iti), 25)
        Next iti
        Me.PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds problems c(a·v1 + b·v2) + f(d·v1 + e·v2), with the expanded products and the
    ''' collected answer stored alongside.
    ''' </summary>
    Public Sub Mon7()
        '2 a(px+q)-b(cx+d)型 展開 3種類の既決答　8か9と一緒に出題
        syoki()
        miti(1) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, h, i As Integer
        Dim op, op1, op2, op3, op4, op5, op6, op7, op8 As String
        Dim idx As Integer
        For iti = 1 To 10
            op = ""
            op1 = ""
            op2 = ""
            op4 = ""
            op3 = ""
            op5 = ""
            op6 = ""
            op7 = ""
            op8 = ""
            idx = rnd.Next(0, 10)
            If idx >= 0 And idx <= 7 Then
                op4 = "x"
                op5 = "y"
            ElseIf idx = 8 Then
                op4 = "a"
                op5 = "b"
            ElseIf idx = 9 Then
                op4 = "x^"
                op5 = "x"
            End If
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            ' A drawn +1 is turned into -1 for both c and f, so the first multiplier always shows
            ' as a number or a minus sign. The second multiplier always carries the sign that
            ' joins it to the first bracket.
            If c = 1 Then c = -1
            ' Inside each bracket the first term has no sign when positive and drops the digit for
            ' ±1, while the second term always carries its sign because it follows.
            Select Case a
                Case Is < -1
                    op = a.ToString & op4
                Case -1
                    op = "-" & op4
                Case 1
                    op = op4
                Case Is > 1
                    op = a.ToString & op4
            End Select
            Select Case b
                Case Is < -1
                    op1 = b.ToString & op5
                Case -1
                    op1 = "-" & op5
                Case 1
                    op1 = "+" & op5
                Case Is > 1
                    op1 = "+" & b.ToString & op5
            End Select
            Select Case c
                Case Is < -1
                    op2 = c.ToString
                Case -1
                    op2 = "-"
                Case 1
                    op2 = ""
                Case Is > 1
                    op2 = c.ToString
            End Select
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            e = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then e = -1 * e
            f = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then f = -1 * f
            If f = 1 Then f = -1
            Select Case d
                Case Is < -1
                    op3 = d.ToString & op4
                Case -1
                    op3 = "-" & op4
                Case 1
                    op3 = op4
                Case Is > 1
                    op3 = d.ToString & op4
            End Select
            Select Case e
                Case Is < -1
                    op7 = e.ToString & op5
                Case -1
                    op7 = "-" & op5
                Case 1
                    op7 = "+" & op5
                Case Is > 1
                    op7 = "+" & e.ToString & op5
            End Select
            Select Case f
                Case Is < -1
                    op8 = f.ToString
                Case -1
                    op8 = "-"
                Case 1
                    op8 = "+"
                Case Is > 1
                    op8 = "+" & f.ToString
            End Select
            ' Example: c=2, a=3, b=-1, f=-3, d=1, e=2 gives "2(3x-y)-3(x+2y)".
            monst(iti) = op2 & "(" & op & op1 & ")" & op8 & "(" & op3 & op7 & ")"

            ' Collected coefficients: h = ac + df for v1 and i = cb + fe for v2. With the example
            ' h=3 and i=-8, so the answer is "3x-8y".
            h = a * c + d * f
            Select Case h
                Case Is < -1
                    op6 = h.ToString & op4
                Case -1
                    op6 = "-" & op4
                Case 0
                    op6 = ""
                Case 1
                    op6 = op4
                Case Is > 1
                    op6 = h.ToString & op4
            End Select
            i = c * b + f * e

            ' When h is zero the v2 term leads and takes no "+"; when i is zero as well the answer
            ' is "0". When only i is zero the answer is the v1 term alone.
            If h = 0 Then
                Select Case i
                    Case Is < -1
                        mkota(iti) = i.ToString & op5
                    Case -1
                        mkota(iti) = "-" & op5
                    Case 0
                        mkota(iti) = "0"
                    Case 1
                        mkota(iti) = op5
                    Case Is > 0
                        mkota(iti) = i.ToString & op5
                End Select
            Else
                Select Case i
                    Case Is < -1
                        mkota(iti) = op6 & i.ToString & op5
                    Case -1
                        mkota(iti) = op6 & "-" & op5
                    Case 0
                        mkota(iti) = op6
                    Case 1
                        mkota(iti) = op6 & "+" & op5
                    Case Is > 0
                        mkota(iti) = op6 & "+" & i.ToString & op5
                End Select
            End If
            If h = 0 And i = 0 Then
                mkota(iti) = "0"
            End If
            ' Rebuilds op, op1, op3 and op7 as the four products after distribution; only the
            ' first lacks a leading "+".
            Select Case c * a
                Case Is < -1
                    op = (c * a).ToString & op4
                Case -1
                    op = "-" & op4
                Case 1
                    op = op4
                Case Is > 1
                    op = (c * a).ToString & op4
            End Select
            Select Case c * b
                Case Is < -1
                    op1 = (c * b).ToString & op5
                Case -1
                    op1 = "-" & op5
                Case 1
                    op1 = "+" & op5
                Case Is > 1
                    op1 = "+" & (c * b).ToString & op5
            End Select
            Select Case f * d
                Case Is < -1
                    op3 = (f * d).ToString & op4
                Case -1
                    op3 = "-" & op4
                Case 1
                    op3 = "+" & op4
                Case Is > 1
                    op3 = "+" & (f * d).ToString & op4
            End Select
            Select Case f * e
                Case Is < -1
                    op7 = (f * e).ToString & op5
                Case -1
                    op7 = "-" & op5
                Case 1
                    op7 = "+" & op5
                Case Is > 1
                    op7 = "+" & (f * e).ToString & op5
            End Select

            ' stkota(iti) lists the products in bracket order and stkota(iti+10) groups like terms
            ' with v1 first; for the example these are "6x-2y-3x-6y" and "6x-3x-2y-6y".
            ' stkota(iti+20) holds the answer.
            stkota(iti) = op & op1 & op3 & op7
            stkota(iti + 10) = op & op3 & op1 & op7
            stkota(iti + 20) = mkota(iti)

        Next iti

        Gyou2(0, 0, monst(0), 15)
        For iti = 1 To 10
            If RadioButton5.Checked Then Gyou2(0, 55 * (iti - 1) + 55, "(" & iti.ToString & ") " & monst(iti) & "=" & mkota(iti), 25) Else Gyou2(0, 55 * (iti - 1) + 55, "(" & iti.ToString & ") " & monst(iti), 25)
        Next iti
        Me.PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds problems c(a·v1 + b·v2 + d) + h(e·v1 + f·v2 + i), which add constants to the
    ''' two-bracket expansion.
    ''' </summary>
    Public Sub Mon8()
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim op, op1, op2, op3, op4, op5, op6, op7, op8, op9, op0 As String
        Dim idx As Integer
        For iti = 1 To 10
            op = ""
            op1 = ""
            op2 = ""
            op4 = ""
            op3 = ""
            op5 = ""
            op6 = ""
            op7 = ""
            op8 = ""
            op9 = ""
            op0 = ""
            idx = rnd.Next(0, 10)
            If idx >= 0 And idx <= 7 Then
                op4 = "x"
                op5 = "y"
            ElseIf idx = 8 Then
                op4 = "a"
                op5 = "b"
            ElseIf idx = 9 Then
                op4 = "x^"
                op5 = "x"
            End If
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            If c = 1 Then c = -1
            Select Case a
                Case Is < -1
                    op = a.ToString & op4
                Case -1
                    op = "-" & op4
                Case 1
                    op = op4
                Case Is > 1
                    op = a.ToString & op4
            End Select
            Select Case b
                Case Is < -1
                    op1 = b.ToString & op5
                Case -1
                    op1 = "-" & op5
                Case 1
                    op1 = "+" & op5
                Case Is > 1
                    op1 = "+" & b.ToString & op5
            End Select
            Select Case c
                Case Is < -1
                    op2 = c.ToString
                Case -1
                    op2 = "-"
                Case 1
                    op2 = ""
                Case Is > 1
                    op2 = c.ToString
            End Select
            ' d is ±1..9 and never zero, so the first bracket always has a signed constant.
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            If d < 0 Then
                op3 = d.ToString
            Else
                op3 = "+" & d.ToString
            End If
            If d = 0 Then op3 = ""
            e = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then e = -1 * e
            f = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then f = -1 * f
            h = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then h = -1 * h
            ' As with c, a drawn +1 for h becomes -1, so the second multiplier is never shown as a
            ' bare "+".
            If h = 1 Then h = -1
            Select Case e
                Case Is < -1
                    op9 = e.ToString & op4
                Case -1
                    op9 = "-" & op4
                Case 1
                    op9 = op4
                Case Is > 1
                    op9 = e.ToString & op4
            End Select
            Select Case f
                Case Is < -1
                    op0 = f.ToString & op5
                Case -1
                    op0 = "-" & op5
                Case 1
                    op0 = "+" & op5
                Case Is > 1
                    op0 = "+" & f.ToString & op5
            End Select
            Select Case h
                Case Is < -1
                    op6 = h.ToString
                Case -1
                    op6 = "-"
                Case 1
                    op6 = "+"
                Case Is > 1
                    op6 = "+" & h.ToString
            End Select
            ' i ranges from -9 to 9 and includes 0; when it is 0 the second bracket has no
            ' constant.
            i = rnd.Next(1, 20) - 10
            If i > 0 Then
                op7 = "+" & i.ToString
            Else
                op7 = i.ToString
            End If
            If i = 0 Then op7 = ""
            ' Example: c=-2, a=1, b=3, d=4, h=3, e=2, f=-1, i=-5 gives "-2(x+3y+4)+3(2x-y-5)".
            monst(iti) = op2 & "(" & op & op1 & op3 & ")" & op6 & "(" & op9 & op0 & op7 & ")"
            ' j, k and l are the v1, v2 and constant totals: ac+he, cb+hf and cd+hi. For the
            ' example these are 4, -9 and -23, so the answer is "4x-9y-23".
            j = a * c + h * e
            Select Case j
                Case Is < -1
                    op8 = j.ToString & op4
                Case -1
                    op8 = "-" & op4
                Case 0
                    op8 = ""
                Case 1
                    op8 = op4
                Case Is > 1
                    op8 = j.ToString & op4
            End Select
            k = c * b + h * f
            ' When j and k are both zero mkota is left empty, and the following Select uses that
            ' empty string to decide that the constant leads.
            If j = 0 Then
                Select Case k
                    Case Is < -1
                        mkota(iti) = k.ToString & op5
                    Case -1
                        mkota(iti) = "-" & op5
                    Case 0
                        mkota(iti) = ""
                    Case 1
                        mkota(iti) = op5
                    Case Is > 0
                        mkota(iti) = k.ToString & op5
                End Select
            Else
                Select Case k
                    Case Is < -1
                        mkota(iti) = op8 & k.ToString & op5
                    Case -1
                        mkota(iti) = op8 & "-" & op5
                    Case 0
                        mkota(iti) = op8
                    Case 1
                        mkota(iti) = op8 & "+" & op5
                    Case Is > 0
                        mkota(iti) = op8 & "+" & k.ToString & op5
                End Select
            End If
            l = c * d + h * i
            ' If no variable term was written, the constant stands alone without "+", or becomes
            ' "0" when it is zero too. Otherwise it is appended with its sign, and nothing is
            ' appended when it is zero.
            Select Case mkota(iti)
                Case ""
                    Select Case l
                        Case Is < 0
                            mkota(iti) = l.ToString
                        Case 0
                            If mkota(iti) = "" Then
                                mkota(iti) = "0"
                            Else
                                mkota(iti) = mkota(iti)
                            End If
                        Case Is > 0
                            mkota(iti) = l.ToString
                    End Select
                Case Else
                    Select Case l
                        Case Is < 0
                            mkota(iti) &= l.ToString
                        Case 0
                            If mkota(iti) = "" Then
                                mkota(iti) = "0"
                            Else
                                mkota(iti) = mkota(iti)
                            End If
                        Case Is > 0
                            mkota(iti) &= "+" & l.ToString
                    End Select
            End Select

            If j = 0 And k = 0 And l = 0 Then
                mkota(iti) = "0"
            End If
            Select Case c * a
                Case Is < -1
                    op = (c * a).ToString & op4
                Case -1
                    op = "-" & op4
                Case 1
                    op = op4
                Case Is > 1
                    op = (c * a).ToString & op4
            End Select
            Select Case c * b
                Case Is < -1
                    op1 = (c * b).ToString & op5
                Case -1
                    op1 = "-" & op5
                Case 1
                    op1 = "+" & op5
                Case Is > 1
                    op1 = "+" & (c * b).ToString & op5
            End Select
            Select Case h * e
                Case Is < -1
                    op9 = (h * e).ToString & op4
                Case -1
                    op9 = "-" & op4
                Case 1
                    op9 = "+" & op4
                Case Is > 1
                    op9 = "+" & (h * e).ToString & op4
            End Select
            Select Case h * f
                Case Is < -1
                    op0 = (h * f).ToString & op5
                Case -1
                    op0 = "-" & op5
                Case 1
                    op0 = "+" & op5
                Case Is > 1
                    op0 = "+" & (h * f).ToString & op5
            End Select
            ' c·d is never zero; h·i is zero when i is 0, and then that product contributes no
            ' text.
            Select Case c * d
                Case Is < 0
                    op3 = (c * d).ToString
                Case 0
                    op3 = ""
                Case Is > 0
                    op3 = "+" & (c * d).ToString
            End Select
            Select Case h * i
                Case Is < 0
                    op7 = (h * i).ToString
                Case 0
                    op7 = ""
                Case Is > 0
                    op7 = "+" & (h * i).ToString
            End Select

            ' stkota(iti) gives the six products in bracket order. stkota(iti+10) groups them as
            ' the two v1 terms, the two v2 terms, then the constants. stkota(iti+20) holds the
            ' answer.
            stkota(iti) = op & op1 & op3 & op9 & op0 & op7
            stkota(iti + 10) = op & op9 & op1 & op0 & op3 & op7
            stkota(iti + 20) = mkota(iti)

        Next iti
        Gyou2(0, 0, monst(0), 15)
        For iti = 1 To 10
            If RadioButton5.Checked Then Gyou2(0, 55 * (iti - 1) + 55, "(" & iti.ToString & ") " & monst(iti) & "=" & mkota(iti), 25) Else Gyou2(0, 55 * (iti - 1) + 55, "(" & iti.ToString & ") " & monst(iti), 25)
        Next iti
        Me.PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds problems (ac·v1 + cb·v2) ÷ c by multiplying a chosen answer a·v1 + b·v2 by c, so the
    ''' division always comes out exactly.
    ''' </summary>
    Public Sub Mon9()
        syoki()
        miti(1) = 1
        miti(10) = 4
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e As Integer
        Dim op, op1, op2, op3, op4, op5, op6 As String
        For iti = 1 To 10
            op = ""
            op1 = ""
            op2 = ""
            op4 = ""
            op3 = ""
            op6 = ""
            op5 = ""
            Dim idx As Integer
            idx = rnd.Next(0, 10)
            If idx >= 0 And idx <= 7 Then
                op4 = "x"
                op5 = "y"
            ElseIf idx = 8 Then
                op4 = "a"
                op5 = "b"
            ElseIf idx = 9 Then
                op4 = "x^"
                op5 = "x"
            End If
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            ' c is never 1, so a division by one is never asked; a negative c is shown in
            ' parentheses after ÷.
            If c = 1 Then c = -1
            Select Case a
                Case Is < -1
                    op = a.ToString & op4
                Case -1
                    op = "-" & op4
                Case 1
                    op = op4
                Case Is > 1
                    op = a.ToString & op4
            End Select
            Select Case b
                Case Is < -1
                    op1 = b.ToString & op5
                Case -1
                    op1 = "-" & op5
                Case 1
                    op1 = "+" & op5
                Case Is > 1
                    op1 = "+" & b.ToString & op5
            End Select
            Select Case c
                Case Is < -1
                    op2 = "(" & c.ToString & ")"
                Case -1
                    op2 = "(-1)"
                Case 1
                    op2 = "1"
                Case Is > 1
                    op2 = c.ToString
            End Select
            ' d and e are products of nonzero numbers and so are never zero. e always carries its
            ' sign because it is the second term in the bracket.
            d = a * c
            Select Case d
                Case Is < -1
                    op3 = d.ToString & op4
                Case -1
                    op3 = "-" & op4
                Case 0
                    op3 = ""
                Case 1
                    op3 = op4
                Case Is > 1
                    op3 = d.ToString & op4
            End Select
            e = c * b
            Select Case e
                Case Is < -1
                    op6 = e.ToString & op5
                Case -1
                    op6 = "-" & op5
                Case 0
                    op6 = op3
                Case 1
                    op6 = "+" & op5
                Case Is > 0
                    op6 = "+" & e.ToString & op5
            End Select

            ' Example: a=2, b=-3, c=-4 gives d=-8 and e=12. The problem is "(-8x+12y)÷(-4)", the
            ' answer "2x-3y", and stkota(iti) "-8x÷(-4)+12y÷(-4)", with each term divided
            ' separately.
            monst(iti) = "(" & op3 & op6 & ")" & "÷" & op2
            mkota(iti) = op & op1

            stkota(iti) = op3 & "÷" & op2 & op6 & "÷" & op2
            stkota(iti + 10) = mkota(iti)
            stkota(iti + 20) = ""

        Next iti
        Gyou2(0, 0, monst(0), 15)
        For iti = 1 To 10
            ' Same layout as the other methods, but 15 is passed as the last Gyou2 argument for
            ' each problem line where the others pass 25.
            If RadioButton5.Checked Then Gyou2(0, 55 * (iti - 1) + 55, "(" & iti.ToString & ") " & monst(iti) & "=" & mkota(iti), 15) Else Gyou2(0, 55 * (iti - 1) + 55, "(" & iti.ToString & ") " & monst(iti), 15)
        Next iti

        Me.PictureBox1.Image = img
    End Sub

End Class
