Partial Public Class Form104
    Inherits Form

    ''' <summary>
    ''' Builds one exercise that adds or subtracts two fractions of two-term linear expressions, and
    ''' writes the results to shared fields: monst0 holds the problem, stkota0 the step over a
    ''' common denominator, stkota1 the expanded numerator, and mkota0 and stkota2 the reduced
    ''' answer. Each fraction is written as "#numerator/denominator#". The sign of f carries the
    ''' operation, so it drives both the operator shown and the arithmetic of the answer.
    ''' </summary>
    Sub Siki13()
        Dim a, b, c, d, e, f, g1, h, i, j, k As Integer
        Dim p1 As String = ""
        Dim p2 As String = ""
        Dim p3 As String = ""
        Dim kyou As String
        Dim kotae As String
        Dim st0, st1, bunbo1, bunsi1, bunsi2 As String

        kyou = ""
        kotae = ""
        st0 = ""
        st1 = ""
        bunbo1 = ""
        bunsi1 = ""
        bunsi2 = ""
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        ' oo is uniform over 0 to 9. Values 0 through 7 (eight in ten) give x and y, 8 gives a and
        ' b, and 9 gives "x^" with "x". kotae follows every first-variable coefficient and kyou
        ' follows every second-variable coefficient.
        Dim oo As Integer = rnd.Next(0, 10)
        If Math.Sign(oo - 7) = -1 Or Math.Sign(oo - 7) = 0 Then
            kotae = "x"
            kyou = "y"
        ElseIf Math.Sign(oo - 7) = 1 Then
            If oo = 8 Then
                kotae = "a"
                kyou = "b"
            Else
                kotae = "x^"
                kyou = "x"
            End If
        End If
        ' Draws the first fraction (a·kotae + b·kyou)/c with a and b in ±1..9 and c in 2..9, then
        ' divides all three by the largest ii up to 10 that divides each. The loop repeats while
        ' the reduced denominator is 1, so the first fraction always keeps a denominator of at
        ' least 2. For example, a=4, b=-6, c=2 reduces to 2, -3, 1 and is drawn again.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            c = rnd.Next(2, 10)
            g1 = a
            h = b
            i = c
            j = 1
            For ii = 1 To 10
                If g1 Mod ii = 0 And i Mod ii = 0 And h Mod ii = 0 Then
                    j = ii
                End If
            Next
            ' j divides g1, h and i exactly, so the Double from / converts back to Integer without
            ' rounding. ii=1 always passes, so j is at least 1.
            g1 = g1 / j
            h = h / j
            i = i / j
        Loop While i = 1
        a = g1
        b = h
        c = i
        ' a is never 0 here, so the four cases cover every value. A coefficient of 1 or -1 is
        ' written as the bare letter, or as "-" and the letter.
        Select Case a
            Case Is < -1
                p1 = a.ToString & kotae
            Case -1
                p1 = "-" & kotae
            Case 1
                p1 = kotae
            Case Is > 1
                p1 = a.ToString & kotae
        End Select
        ' p2 follows p1 in the numerator, so a positive b gets an explicit "+" while a negative b
        ' relies on the minus from ToString.
        Select Case b
            Case Is < -1
                p2 = b.ToString & kyou
            Case -1
                p2 = "-" & kyou
            Case 1
                p2 = "+" & kyou
            Case Is > 1
                p2 = "+" & b.ToString & kyou
        End Select
        p3 = c.ToString
        ' The second fraction uses the same ranges, but f may also be negative, and its sign
        ' selects subtraction. It is reduced once without a redraw, so f can end at ±1: d=2, e=4,
        ' f=-2 gives j=2 and f=-1.
        d = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            d = -1 * d
        End If
        e = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            e = -1 * e
        End If
        f = rnd.Next(2, 10)
        If rnd.Next(0, 2) < 1 Then
            f = -1 * f
        End If
        g1 = d
        h = e
        i = f
        j = 1
        For ii = 1 To 10
            If g1 Mod ii = 0 And i Mod ii = 0 And h Mod ii = 0 Then
                j = ii
            End If
        Next
        g1 = g1 / j
        h = h / j
        i = i / j
        d = g1
        e = h
        f = i

        ' bunbo1 and bunsi1 first hold the terms of the second numerator. They are rebuilt below
        ' with adjusted signs once the second fraction is folded into the first.
        Select Case d
            Case Is < -1
                bunbo1 = d.ToString & kotae
            Case -1
                bunbo1 = "-" & kotae
            Case 1
                bunbo1 = kotae
            Case Is > 1
                bunbo1 = d.ToString & kotae
        End Select
        Select Case e
            Case Is < -1
                bunsi1 = e.ToString & kyou
            Case -1
                bunsi1 = "-" & kyou
            Case 1
                bunsi1 = "+" & kyou
            Case Is > 1
                bunsi1 = "+" & e.ToString & kyou
        End Select
        ' k is used as the common denominator. The step strings multiply the first numerator by
        ' k/c and the second by k/|f| (both Doubles) and write the result over k.
        k = Smallbai(c, Math.Abs(f))
        ' Each case writes monst0 with the operator that matches f's sign. When |f| is 1, the
        ' second term is shown as a parenthesized expression with no denominator, and the steps
        ' use c as the shared denominator instead of k.
        Select Case f
            Case Is < -1
                monst0 = "#" & p1 & p2 & "/" & p3 & "#-#" & bunbo1 & bunsi1 & "/" & Math.Abs(f).ToString & "#"
                stkota0 = "#" & (k / c).ToString & "(" & p1 & p2 & ")-" & (k / Math.Abs(f)).ToString & "(" & bunbo1 & bunsi1 & ")/" & k.ToString & "#"
                ' These overrides drop a multiplier that equals 1. They run in order, so when c =
                ' |f| the last one wins. With c=3, |f|=6 and k=6, only the k/|f| test passes,
                ' giving "#2(...)-(...)/6#".
                If k / c = 1 Then
                    stkota0 = "#" & "(" & p1 & p2 & ")-" & (k / Math.Abs(f)).ToString & "(" & bunbo1 & bunsi1 & ")/" & k.ToString & "#"
                End If
                If k / Math.Abs(f) = 1 Then
                    stkota0 = "#" & (k / c).ToString & "(" & p1 & p2 & ")-" & "(" & bunbo1 & bunsi1 & ")/" & k.ToString & "#"
                End If
                If c = Math.Abs(f) Then
                    stkota0 = "#" & "(" & p1 & p2 & ")-" & "(" & bunbo1 & bunsi1 & ")/" & k.ToString & "#"
                End If
                ' p1 and p2 are rebuilt from the first numerator multiplied by k/c, so stkota1
                ' shows the expanded terms. A product of 1 or -1 again collapses to the bare
                ' letter.
                Select Case (k / c) * a
                    Case Is < -1
                        p1 = ((k / c) * a).ToString & kotae
                    Case -1D
                        p1 = "-" & kotae
                    Case 1
                        p1 = kotae
                    Case Is > 1
                        p1 = ((k / c) * a).ToString & kotae
                End Select

                Select Case (k / c) * b
                    Case Is < -1
                        p2 = ((k / c) * b).ToString & kyou
                    Case -1D
                        p2 = "-" & kyou
                    Case 1
                        p2 = "+" & kyou
                    Case Is > 1
                        p2 = "+" & ((k / c) * b).ToString & kyou
                End Select

                ' Subtraction is distributed into the second numerator. A negative product is
                ' written with "+" and a positive one with "-", using the absolute value; d=2 with
                ' k/|f|=3 gives "-6" followed by kotae.
                Select Case (k / Math.Abs(f)) * d
                    Case Is < -1
                        bunbo1 = "+" & (Math.Abs((k / Math.Abs(f)) * d)).ToString & kotae
                    Case -1
                        bunbo1 = "+" & kotae
                    Case 1
                        bunbo1 = "-" & kotae
                    Case Is > 1
                        bunbo1 = "-" & (Math.Abs((k / Math.Abs(f)) * d)).ToString & kotae
                End Select
                Select Case (k / Math.Abs(f)) * e
                    Case Is < -1
                        bunsi1 = "+" & (Math.Abs((k / Math.Abs(f)) * e)).ToString & kyou
                    Case -1
                        bunsi1 = "+" & kyou
                    Case 1
                        bunsi1 = "-" & kyou
                    Case Is > 1
                        bunsi1 = "-" & (Math.Abs((k / Math.Abs(f)) * e)).ToString & kyou
                End Select
                ' stkota1 lists the four expanded terms over k without combining like terms; they
                ' are combined only in the final answer.
                stkota1 = "#" & p1 & p2 & bunbo1 & bunsi1 & "/" & k.ToString & "#"
            Case -1
                ' With f=-1 the second fraction is a plain expression. The step rewrites it over c
                ' by multiplying by p3, and subtraction flips the signs of c·d and c·e.
                monst0 = "#" & p1 & p2 & "/" & p3 & "#-(" & bunbo1 & bunsi1 & ")"
                stkota0 = "#" & p1 & p2 & "-" & p3 & "(" & bunbo1 & bunsi1 & ")/" & p3 & "#"
                Select Case (c * d)
                    Case Is < -1
                        bunbo1 = "+" & (Math.Abs(c * d)).ToString & kotae
                    Case -1
                        bunbo1 = "+" & kotae
                    Case 1
                        bunbo1 = "-" & kotae
                    Case Is > 1
                        bunbo1 = "-" & (Math.Abs(c * d)).ToString & kotae
                End Select

                Select Case (c * e)
                    Case Is < -1
                        bunsi1 = "+" & (Math.Abs(c * e)).ToString & kyou
                    Case -1
                        bunsi1 = "+" & kyou
                    Case 1
                        bunsi1 = "-" & kyou
                    Case Is > 1
                        bunsi1 = "-" & (Math.Abs(c * e)).ToString & kyou
                End Select
                stkota1 = "#" & p1 & p2 & bunbo1 & bunsi1 & "/" & p3 & "#"
            Case 1
                ' Same as the f=-1 case, but addition keeps the signs of c·d and c·e.
                monst0 = "#" & p1 & p2 & "/" & p3 & "#+(" & bunbo1 & bunsi1 & ")"
                stkota0 = "#" & p1 & p2 & "+" & p3 & "(" & bunbo1 & bunsi1 & ")/" & p3 & "#"
                Select Case (c * d)
                    Case Is < -1
                        bunbo1 = "-" & (Math.Abs(c * d)).ToString & kotae
                    Case -1
                        bunbo1 = "-" & kotae
                    Case 1
                        bunbo1 = "+" & kotae
                    Case Is > 1
                        bunbo1 = "+" & (Math.Abs(c * d)).ToString & kotae
                End Select

                Select Case (c * e)
                    Case Is < -1
                        bunsi1 = "-" & (Math.Abs(c * e)).ToString & kyou
                    Case -1
                        bunsi1 = "-" & kyou
                    Case 1
                        bunsi1 = "+" & kyou
                    Case Is > 1
                        bunsi1 = "+" & (Math.Abs(c * e)).ToString & kyou
                End Select
                stkota1 = "#" & p1 & p2 & bunbo1 & bunsi1 & "/" & p3 & "#"
            Case Is > 1
                ' Mirrors the f < -1 case for addition, so the expanded second numerator keeps its
                ' signs.
                monst0 = "#" & p1 & p2 & "/" & p3 & "#+#" & bunbo1 & bunsi1 & "/" & Math.Abs(f).ToString & "#"
                stkota0 = "#" & (k / c).ToString & "(" & p1 & p2 & ")+" & (k / Math.Abs(f)).ToString & "(" & bunbo1 & bunsi1 & ")/" & k.ToString & "#"
                If k / c = 1 Then
                    stkota0 = "#" & "(" & p1 & p2 & ")+" & (k / Math.Abs(f)).ToString & "(" & bunbo1 & bunsi1 & ")/" & k.ToString & "#"
                End If
                If k / Math.Abs(f) = 1 Then
                    stkota0 = "#" & (k / c).ToString & "(" & p1 & p2 & ")+" & "(" & bunbo1 & bunsi1 & ")/" & k.ToString & "#"
                End If
                If c = Math.Abs(f) Then
                    stkota0 = "#" & "(" & p1 & p2 & ")+" & "(" & bunbo1 & bunsi1 & ")/" & k.ToString & "#"
                End If

                Select Case (k / c) * a
                    Case Is < -1
                        p1 = ((k / c) * a).ToString & kotae
                    Case -1
                        p1 = "-" & kotae
                    Case 1
                        p1 = kotae
                    Case Is > 1
                        p1 = ((k / c) * a).ToString & kotae
                End Select

                Select Case (k / c) * b
                    Case Is < -1
                        p2 = ((k / c) * b).ToString & kyou
                    Case -1
                        p2 = "-" & kyou
                    Case 1
                        p2 = "+" & kyou
                    Case Is > 1
                        p2 = "+" & ((k / c) * b).ToString & kyou
                End Select

                Select Case (k / Math.Abs(f)) * d
                    Case Is < -1
                        bunbo1 = "-" & (Math.Abs((k / Math.Abs(f)) * d)).ToString & kotae
                    Case -1
                        bunbo1 = "-" & kotae
                    Case 1
                        bunbo1 = "+" & kotae
                    Case Is > 1
                        bunbo1 = "+" & (Math.Abs((k / Math.Abs(f)) * d)).ToString & kotae
                End Select
                Select Case (k / Math.Abs(f)) * e
                    Case Is < -1
                        bunsi1 = "-" & (Math.Abs((k / Math.Abs(f)) * e)).ToString & kyou
                    Case -1
                        bunsi1 = "-" & kyou
                    Case 1
                        bunsi1 = "+" & kyou
                    Case Is > 1
                        bunsi1 = "+" & (Math.Abs((k / Math.Abs(f)) * e)).ToString & kyou
                End Select
                stkota1 = "#" & p1 & p2 & bunbo1 & bunsi1 & "/" & k.ToString & "#"
        End Select
        ' Each coefficient of the answer is (a·f + d·c)/(c·f). Because f is negative for
        ' subtraction, this equals a/c - d/|f|. Example: a=1, b=2, c=3, d=1, e=-1, f=-2 gives
        ' g1=1, h=-7, i=-6.
        g1 = (a * f) + (d * c)
        h = (b * f) + (e * c)
        i = c * f
        ' The denominator is made positive by negating all three values, so the example becomes
        ' g1=-1, h=7, i=6.
        If i < 0 Then
            g1 = -1 * g1
            h = -1 * h
            i = -1 * i
        End If
        j = 1
        ' The divisor search runs to 100 because i = c·f can reach 81. When g1 or h is 0, 0 Mod ii
        ' is always 0, so only the other values limit j. If both are 0, j becomes i and i drops to
        ' 1.
        For ii = 1 To 100
            If g1 Mod ii = 0 And i Mod ii = 0 And h Mod ii = 0 Then
                j = ii
            End If
        Next
        g1 = g1 / j
        h = h / j
        i = i / j
        ' st0 holds the first-variable term and stays empty for a zero coefficient. The cases for
        ' h below check it to decide whether a "+" is needed.
        Select Case g1
            Case Is < -1
                st0 = g1.ToString & kotae
            Case -1
                st0 = "-" & kotae
            Case 0
                st0 = ""
            Case 1
                st0 = kotae
            Case Is > 1
                st0 = g1.ToString & kotae
        End Select
        Select Case h
            Case Is < -1
                mkota0 = st0 & h.ToString & kyou
            Case -1
                mkota0 = st0 & "-" & kyou
            Case 0
                If st0 = "" Then
                    mkota0 = "0"
                Else
                    mkota0 = st0
                End If
            Case 1
                If st0 = "" Then
                    mkota0 = kyou
                Else
                    mkota0 = st0 & "+" & kyou
                End If
            Case Is > 1
                If st0 = "" Then
                    mkota0 = h.ToString & kyou
                Else
                    mkota0 = st0 & "+" & h.ToString & kyou
                End If
        End Select
        ' When the reduced denominator is 1, the combined text is the answer. Otherwise it is
        ' wrapped as one fraction, such as "#-x+7y/6#" for the example above.
        If i = 1 Then
            If mkota0 = "" Then
                mkota0 = "0"
            Else
                mkota0 = mkota0
            End If
        Else
            If mkota0 = "0" Then
                mkota0 = "0"
            Else
                If mkota0 = "" Then
                    mkota0 = "0"
                Else
                    mkota0 = "#" & mkota0 & "/" & i.ToString & "#"
                End If
            End If
            ' When one coefficient is zero, the answer is rewritten as a single fractional
            ' coefficient before the remaining letter, with the minus moved outside. For example,
            ' h=-7 and i=6 give "-#7/6#y".
            If g1 = 0 Then
                Select Case h
                    Case Is < 0
                        mkota0 = "-#" & Math.Abs(h).ToString & "/" & i.ToString & "#" & kyou
                    Case 0
                        mkota0 = "0"
                    Case Is > 0
                        mkota0 = "#" & Math.Abs(h).ToString & "/" & i.ToString & "#" & kyou
                End Select
            End If
            If h = 0 Then
                Select Case g1
                    Case Is < 0
                        mkota0 = "-#" & Math.Abs(g1).ToString & "/" & i.ToString & "#" & kotae
                    Case 0
                        mkota0 = "0"
                    Case Is > 0
                        mkota0 = "#" & Math.Abs(g1).ToString & "/" & i.ToString & "#" & kotae
                End Select
            End If
        End If
        ' stkota2 receives the same answer text as mkota0.
        stkota2 = mkota0

    End Sub
    ''' <summary>
    ''' Builds the same kind of exercise as Siki13, but the answer keeps a separate fractional
    ''' coefficient for each variable instead of one shared denominator. stkota0 splits the two
    ''' fractions into four single-letter terms, stkota1 regroups them by letter over common
    ''' denominators, and mkota0 and stkota2 hold the combined coefficients.
    ''' </summary>
    Sub Siki14()
        Dim a, b, c, d, e, f, g1, h, i, j, k, m, n As Integer
        Dim p, q, r, s, t, u As Integer
        Dim p1 As String = ""
        Dim p2 As String = ""
        Dim p3 As String = ""
        Dim kyou As String
        Dim kotae As String
        syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim p4, p5, p6, bunbo1, bunsi2 As String
        bunsi2 = ""
        bunbo1 = ""
        p4 = ""
        p5 = ""
        p6 = ""
        ' The letter choice and both fractions are drawn and reduced exactly as in Siki13.
        Dim oo As Integer = rnd.Next(0, 10)
        If Math.Sign(oo - 7) = -1 Or Math.Sign(oo - 7) = 0 Then
            kotae = "x"
            kyou = "y"
        ElseIf Math.Sign(oo - 7) = 1 Then
            If oo = 8 Then
                kotae = "a"
                kyou = "b"
            Else
                kotae = "x^"
                kyou = "x"
            End If
        End If
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            c = rnd.Next(2, 10)
            g1 = a
            h = b
            i = c
            j = 1
            For ii = 1 To 10
                If g1 Mod ii = 0 And i Mod ii = 0 And h Mod ii = 0 Then
                    j = ii
                End If
            Next
            g1 = g1 / j
            h = h / j
            i = i / j
        Loop While i = 1
        a = g1
        b = h
        c = i
        Select Case a
            Case Is < -1
                p1 = a.ToString & kotae
            Case -1
                p1 = "-" & kotae
            Case 1
                p1 = kotae
            Case Is > 1
                p1 = a.ToString & kotae
        End Select
        Select Case b
            Case Is < -1
                p2 = b.ToString & kyou
            Case -1
                p2 = "-" & kyou
            Case 1
                p2 = "+" & kyou
            Case Is > 1
                p2 = "+" & b.ToString & kyou
        End Select
        p3 = c.ToString
        d = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            d = -1 * d
        End If
        e = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            e = -1 * e
        End If
        f = rnd.Next(2, 10)
        If rnd.Next(0, 2) < 1 Then
            f = -1 * f
        End If
        g1 = d
        h = e
        i = f
        j = 1
        For ii = 1 To 10
            If g1 Mod ii = 0 And i Mod ii = 0 And h Mod ii = 0 Then
                j = ii
            End If
        Next
        g1 = g1 / j
        h = h / j
        i = i / j
        d = g1
        e = h
        f = i

        Select Case d
            Case Is < -1
                p4 = d.ToString & kotae
            Case -1
                p4 = "-" & kotae
            Case 1
                p4 = kotae
            Case Is > 1
                p4 = d.ToString & kotae
        End Select
        Select Case e
            Case Is < -1
                p5 = e.ToString & kyou
            Case -1
                p5 = "-" & kyou
            Case 1
                p5 = "+" & kyou
            Case Is > 1
                p5 = "+" & e.ToString & kyou
        End Select
        ' Only the problem text is built here; the step strings are written at the end from the
        ' per-term fractions.
        Select Case f
            Case Is < -1
                monst0 = "#" & p1 & p2 & "/" & p3 & "#-#" & p4 & p5 & "/" & Math.Abs(f).ToString & "#"
            Case -1
                monst0 = "#" & p1 & p2 & "/" & p3 & "#-(" & p4 & p5 & ")"
            Case 1
                monst0 = "#" & p1 & p2 & "/" & p3 & "#+(" & p4 & p5 & ")"
            Case Is > 1
                monst0 = "#" & p1 & p2 & "/" & p3 & "#+#" & p4 & p5 & "/" & Math.Abs(f).ToString & "#"
        End Select
        ' mkota0 starts empty because the zero case of the second coefficient below reads it.
        mkota0 = ""

        bunsi2 = ""
        ' The first-variable coefficient alone is (a·f + d·c)/(c·f), made sign-positive in the
        ' denominator and reduced by the largest common divisor up to 100. A zero numerator
        ' reduces i to 1 and leaves bunsi2 empty. Example: a=1, c=3, d=1, f=-2 gives 1/-6, then
        ' -1/6, so with x and y bunsi2 = "-#1/6#x".
        g1 = (a * f) + (d * c)
        i = c * f
        If i < 0 Then
            g1 = -1 * g1
            i = -1 * i
        End If
        j = 1
        For ii = 1 To 100
            If g1 Mod ii = 0 And i Mod ii = 0 Then
                j = ii
            End If
        Next
        g1 = g1 / j
        i = i / j

        ' A whole coefficient is written like an ordinary term. A fractional one puts the minus
        ' outside the fraction, and the fraction comes before the letter.
        If i = 1 Then
            Select Case g1
                Case Is < -1
                    bunsi2 = g1.ToString & kotae
                Case -1
                    bunsi2 = "-" & kotae
                Case 0
                    bunsi2 = ""
                Case 1
                    bunsi2 = kotae
                Case Is > 1
                    bunsi2 = g1.ToString & kotae
            End Select
        Else
            Select Case g1
                Case Is < 0
                    bunsi2 = "-#" & Math.Abs(g1).ToString & "/" & i.ToString & "#" & kotae
                Case 0
                    bunsi2 = ""
                Case Is > 0
                    bunsi2 = "#" & Math.Abs(g1).ToString & "/" & i.ToString & "#" & kotae
            End Select
        End If

        ' The second-variable coefficient (b·f + e·c)/(c·f) is reduced the same way and appended
        ' to bunsi2, with "+" inserted only when bunsi2 already holds a term. Continuing the
        ' example with b=2 and e=-1 gives -7/-6, which becomes 7/6, so mkota0 = "-#1/6#x+#7/6#y".
        g1 = (b * f) + (e * c)

        i = c * f
        If i < 0 Then
            g1 = -1 * g1
            i = -1 * i
        End If
        j = 1
        For ii = 1 To 100
            If g1 Mod ii = 0 And i Mod ii = 0 Then
                j = ii
            End If
        Next
        g1 = g1 / j
        i = i / j
        If i = 1 Then
            Select Case g1
                Case Is < -1
                    mkota0 = bunsi2 & g1.ToString & kyou
                Case -1
                    mkota0 = bunsi2 & "-" & kyou
                Case 0
                    If bunsi2 = "" Then
                        mkota0 = "0"
                    Else
                        mkota0 = bunsi2
                    End If
                Case 1
                    If bunsi2 = "" Then
                        mkota0 = kyou
                    Else
                        mkota0 = bunsi2 & "+" & kyou
                    End If
                Case Is > 1
                    If bunsi2 = "" Then
                        mkota0 = g1.ToString & kyou
                    Else
                        mkota0 = bunsi2 & "+" & g1.ToString & kyou
                    End If
            End Select
        Else
            Select Case g1
                Case Is < 0
                    mkota0 = bunsi2 & "-#" & Math.Abs(g1).ToString & "/" & i.ToString & "#" & kyou
                Case 0
                    If mkota0 = "" Then
                        mkota0 = "0"
                    Else
                        mkota0 = bunsi2
                    End If
                Case Is > 0
                    mkota0 = bunsi2 & If(bunsi2 = "", "", "+") & "#" & Math.Abs(g1).ToString & "/" & i.ToString & "#" & kyou
            End Select
        End If
        ' Each of the four terms is now reduced on its own for stkota0. a/c can shrink further
        ' even though a, b and c were reduced together: a=2, b=3, c=4 gives 1/2. Testing divisors
        ' up to 20 covers denominators up to 9.
        g1 = a
        i = c
        j = 1
        For ii = 1 To 20
            If g1 Mod ii = 0 And i Mod ii = 0 Then
                j = ii
            End If
        Next
        g1 = g1 / j
        i = i / j

        ' p and q keep the reduced a/c so stkota1 can rescale it later. r and s, t and u, and m
        ' and n do the same for the other three terms.
        p = g1
        q = i

        ' As the leading term, p1 gets no "+"; each later term carries an explicit sign.
        If i = 1 Then
            Select Case g1
                Case Is < -1
                    p1 = g1.ToString & kotae
                Case -1
                    p1 = "-" & kotae
                Case 1
                    p1 = kotae
                Case Is > 1
                    p1 = g1.ToString & kotae
            End Select
        Else
            If g1 < 0 Then
                p1 = "-#" & Math.Abs(g1).ToString & "/" & i.ToString & "#" & kotae
            Else
                p1 = "#" & Math.Abs(g1).ToString & "/" & i.ToString & "#" & kotae
            End If

        End If

        g1 = b
        i = c
        j = 1

        For ii = 1 To 20
            If g1 Mod ii = 0 And i Mod ii = 0 Then
                j = ii
            End If
        Next
        g1 = g1 / j
        i = i / j

        r = g1
        s = i

        If i = 1 Then
            Select Case g1
                Case Is < -1
                    p2 = g1.ToString & kyou
                Case -1
                    p2 = "-" & kyou
                Case 1
                    p2 = "+" & kyou
                Case Is > 1
                    p2 = "+" & g1.ToString & kyou
            End Select
        Else
            If g1 < 0 Then
                p2 = "-#" & Math.Abs(g1).ToString & "/" & i.ToString & "#" & kyou
            Else
                p2 = "+#" & Math.Abs(g1).ToString & "/" & i.ToString & "#" & kyou
            End If
        End If
        ' The operation's sign is folded into d's numerator so the denominator stays positive.
        ' With f=-2 and d=1, the term becomes -1/2 and p4 = "-#1/2#x".
        If f < 0 Then
            g1 = -1 * d
            i = Math.Abs(f)
        Else
            g1 = d
            i = Math.Abs(f)
        End If
        j = 1
        For ii = 1 To 20
            If g1 Mod ii = 0 And i Mod ii = 0 Then
                j = ii
            End If
        Next
        g1 = g1 / j
        i = i / j
        ' t and u keep the d term after reduction.
        t = g1
        u = i
        If i = 1 Then
            Select Case g1
                Case Is < -1
                    p4 = g1.ToString & kotae
                Case -1
                    p4 = "-" & kotae
                Case 1
                    p4 = "+" & kotae
                Case Is > 1
                    p4 = "+" & g1.ToString & kotae
            End Select
        Else
            If g1 < 0 Then
                p4 = "-#" & Math.Abs(g1).ToString & "/" & i.ToString & "#" & kotae
            Else
                p4 = "+#" & Math.Abs(g1).ToString & "/" & i.ToString & "#" & kotae
            End If
        End If
        ' The same folding is applied to e, and the reduced pair goes to m and n.
        If f < 0 Then
            g1 = -1 * e
            i = Math.Abs(f)
        Else
            g1 = e
            i = Math.Abs(f)
        End If
        j = 1
        For ii = 1 To 20
            If g1 Mod ii = 0 And i Mod ii = 0 Then
                j = ii
            End If
        Next
        g1 = g1 / j
        i = i / j

        m = g1
        n = i

        If i = 1 Then
            Select Case g1
                Case Is < -1
                    p5 = g1.ToString & kyou
                Case -1
                    p5 = "-" & kyou
                Case 1
                    p5 = "+" & kyou
                Case Is > 1
                    p5 = "+" & g1.ToString & kyou
            End Select
        Else
            If g1 < 0 Then
                p5 = "-#" & Math.Abs(g1).ToString & "/" & i.ToString & "#" & kyou
            Else
                p5 = "+#" & Math.Abs(g1).ToString & "/" & i.ToString & "#" & kyou
            End If
        End If

        ' stkota0 lists the terms in their original order: first fraction, then second.
        stkota0 = p1 & p2 & p4 & p5

        ' k is used as the shared denominator for the two first-variable terms, and each numerator
        ' is rescaled by k/q or k/u. Every term is written as a fraction here, even one whose
        ' denominator was 1. For q=3, u=2 and k=6, p=1 and t=-1 give "#2/6#x" and "-#3/6#x".
        k = Smallbai(q, u)
        If k / q * p < 0 Then
            p1 = "-#" & (Math.Abs(k / q * p)).ToString & "/" & k.ToString & "#" & kotae
        Else
            p1 = "#" & (Math.Abs(k / q * p)).ToString & "/" & k.ToString & "#" & kotae
        End If

        If k / u * t < 0 Then
            p4 = "-#" & (Math.Abs(k / u * t)).ToString & "/" & k.ToString & "#" & kotae
        Else
            p4 = "+#" & (Math.Abs(k / u * t)).ToString & "/" & k.ToString & "#" & kotae
        End If

        ' k is then reused for the two second-variable terms, so p2 and p5 share a denominator
        ' that can differ from the one used by p1 and p4.
        k = Smallbai(s, n)
        If k / s * r < 0 Then
            p2 = "-#" & (Math.Abs(k / s * r)).ToString & "/" & k.ToString & "#" & kyou
        Else
            p2 = "+#" & (Math.Abs(k / s * r)).ToString & "/" & k.ToString & "#" & kyou
        End If

        If (k / n * m) < 0 Then
            p5 = "-#" & (Math.Abs(k / n * m)).ToString & "/" & k.ToString & "#" & kyou
        Else
            p5 = "+#" & (Math.Abs(k / n * m)).ToString & "/" & k.ToString & "#" & kyou
        End If

        ' stkota1 regroups like terms: both first-variable terms, then both second-variable terms.
        stkota1 = p1 & p4 & p2 & p5
        stkota2 = mkota0
    End Sub

End Class
