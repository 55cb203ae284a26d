' Each Siki method builds one random exercise in dividing a monomial by two others and stores it
' in the form's fields. monst(0) gets a fixed instruction and monst0 the question. stkota0 gets a
' working line where each division becomes multiplication by a reciprocal, and mkota0 gets the
' answer, which is copied to stkota1 while stkota2 is cleared. Every method calls syoki() and sets
' miti(1) before writing these fields, and draws all values from the shared rnd. Siki76 uses
' integer coefficients, and Siki77 to Siki79 use fractions reduced by keeping the largest common
' divisor found in a range. In the strings "~" follows a cubed factor, "^" a squared one, "#n/d#"
' is a fraction and negative fractions are wrapped as "Í-…Ì".
Partial Public Class Form104
    Inherits Form

    ''' <summary>
    ''' Builds (a·buf3·ai)³ ÷ (b·buf3·ai²) ÷ (c·buf3·ai). The ai powers cancel (3 - 2 - 1 = 0) and
    ''' buf3 is left once (3 - 1 - 1 = 1), so the answer is the integer a³/(b·c) followed by buf3.
    ''' </summary>
    Sub Siki76()
        syoki()
        miti(1) = 1

        monst(0) = "次の計算をしなさい。"
        Dim buf1 As String = ""
        Dim buf2 As String = ""
        Dim buf3 As String = ""
        Dim ai As String = ""
        Dim bi As String = ""
        Dim buf0 As String = ""
        Dim abuf0 As String = ""
        Dim abuf1 As String = ""
        Dim abuf2 As String = ""
        Dim abuf3 As String = ""

        Dim buf1a As String = ""
        Dim buf2a As String = ""
        Dim buf3a As String = ""
        Dim a, b, c, ans, v As Integer
        ' With Random's exclusive upper bound v runs from 0 to 8, so the letters are x and y for
        ' eight draws in nine and a and b otherwise; both branches together cover every v, so buf3
        ' and ai are always set.
        v = rnd.Next(0, 9)
        If v >= 0 And v <= 7 Then
            buf3 = "x"
            ai = "y"
            bi = "z"
        ElseIf v = 8 Then
            buf3 = "a"
            ai = "b"
            bi = "c"
        End If
        ' Redraws until a³ divides evenly by b·c and the quotient is below 100 in size. Mod binds
        ' looser than *, so the test is (a³) Mod (b·c). With a = -2, b = 2, c = -4, a³ = -8 over
        ' b·c = -8 leaves no remainder and the quotient 1 passes. None of a, b, c can be zero, and
        ' a³ stays under a million for |a| up to 99, so the Integer product cannot overflow.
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
        Loop While a * a * a Mod (b * c) <> 0 Or Math.Abs(a * a * a / b / c) >= 100
        ' buf1 is the cubed question term, and buf1a spells the cube out as three copies of a for
        ' the working. When a is 1 the 1×1×1 is left out, and when a is -1 the question shows a
        ' bare minus while the working keeps (-1) three times.
        Select Case a
            Case Is < -1
                buf1 = "(" + a.ToString() + buf3 + ai + ")~"
                buf1a = "(" + a.ToString() + ")×" + "(" + a.ToString() + ")×" + "(" + a.ToString() + ")×" + buf3 + "~" + ai + "~"
            Case Is = -1
                buf1 = "(-" + buf3 + ai + ")~"
                buf1a = "(-1)×" + "(-1)×" + "(-1)×" + buf3 + "~" + ai + "~"
            Case Is = 1
                buf1 = "(" + buf3 + ai + ")~"
                buf1a = buf3 + "~" + ai + "~"
            Case Is > 1
                buf1 = "(" + a.ToString() + buf3 + ai + ")~"
                buf1a = a.ToString() + "×" + a.ToString() + "×" + a.ToString() + "×" + buf3 + "~" + ai + "~"
        End Select
        ' buf2 is the first divisor with ai squared; ±1 drops the digit and negative coefficients
        ' get round brackets, and buf3a below follows the same rules for c.
        Select Case b
            Case Is < -1
                buf2 = "(" + b.ToString() + buf3 + ai + "^)"
            Case Is = -1
                buf2 = "(-" + buf3 + ai + "^)"
            Case Is = 1
                buf2 = buf3 + ai + "^"
            Case Is > 1
                buf2 = b.ToString() + buf3 + ai + "^"
        End Select
        Select Case c
            Case Is < -1
                buf3a = "(" + c.ToString() + buf3 + ai + ")"
            Case Is = -1
                buf3a = "(-" + buf3 + ai + ")"
            Case Is = 1
                buf3a = buf3 + ai
            Case Is > 1
                buf3a = c.ToString() + buf3 + ai
        End Select

        ' abuf1 and abuf3 are the reciprocals of the two divisors. The sign is moved outside the
        ' fraction and the whole is wrapped, so b = -3 with letters x, y gives Í-#1/3xy^#Ì.
        Select Case b
            Case Is < -1
                abuf1 = "Í-#1/" + (-1 * b).ToString() + buf3 + ai + "^#Ì"
            Case Is = -1
                abuf1 = "Í-#1/" + buf3 + ai + "^#Ì"
            Case Is = 1
                abuf1 = "#1/" + buf3 + ai + "^#"
            Case Is > 1
                abuf1 = "#1/" + b.ToString() + buf3 + ai + "^#"
        End Select
        Select Case c
            Case Is < -1
                abuf3 = "Í-#1/" + (-1 * c).ToString() + buf3 + ai + "#Ì"
            Case Is = -1
                abuf3 = "Í-#1/" + buf3 + ai + "#Ì"
            Case Is = 1
                abuf3 = "#1/" + buf3 + ai + "#"
            Case Is > 1
                abuf3 = "#1/" + c.ToString() + buf3 + ai + "#"
        End Select
        ' A coin flip picks the order of the two divisors, and the working always lists the
        ' reciprocals in the same order as the question so each one lines up with its term.
        If rnd.Next(0, 2) < 1 Then
            monst0 = buf1 + "÷" + buf2 + "÷" + buf3a
            stkota0 = buf1a + "×" + abuf1 + "×" + abuf3
        Else
            monst0 = buf1 + "÷" + buf3a + "÷" + buf2
            stkota0 = buf1a + "×" + abuf3 + "×" + abuf1
        End If

        ' The loop guaranteed divisibility, so the Double quotient is a whole number when stored
        ' back into the Integer; ans is never 0 because a is never 0.
        ans = a * a * a / b / c
        ' A coefficient of 1 is dropped and -1 becomes a bare minus, because buf3 is appended
        ' after it; with the example above the answer is just x.
        Select Case ans
            Case Is < -1
                buf0 = ans.ToString()
            Case Is = -1
                buf0 = "-"
            Case Is = 1
                buf0 = ""
            Case Is > 1
                buf0 = ans.ToString()
        End Select

        ' stkota1 repeats the answer and stkota2 is cleared, so no text is left in it from an
        ' earlier exercise.
        mkota0 = buf0 + buf3
        stkota1 = mkota0
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Builds (a/f)·buf3·ai ÷ (b/g)·ai ÷ (c/h)·buf3. The letters cancel completely, so the answer
    ''' is the pure number a·h·g / (f·c·b) with no variable after it.
    ''' </summary>
    Sub Siki77()
        syoki()
        miti(1) = 1

        monst(0) = "次の計算をしなさい。"
        Dim buf1 As String = ""
        Dim buf2 As String = ""
        Dim buf3 As String = ""
        Dim ai As String = ""
        Dim bi As String = ""
        Dim buf0 As String = ""
        Dim buf3a As String = ""
        Dim abuf1 As String = ""
        Dim abuf3 As String = ""

        Dim buf1b As String = ""
        Dim buf2b As String = ""
        Dim buf3b As String = ""
        Dim a, b, c, ans, v As Integer
        Dim f, g, h, aa, bb, abc, abcg, w As Integer
        v = rnd.Next(0, 9)
        If v >= 0 And v <= 7 Then
            buf3 = "x"
            ai = "y"
            bi = "z"
        ElseIf v = 8 Then
            buf3 = "a"
            ai = "b"
            bi = "c"
        End If

        ' a, b, c are signed numerators from 1 to 9 in size and f, g, h positive denominators from
        ' 1 to 9. The loop redraws while the reduced answer has a numerator or denominator of 100
        ' or more.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            f = rnd.Next(1, 10)
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            g = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            h = rnd.Next(1, 10)

            abc = a * h * g
            abcg = f * c * b
            w = 1
            ' Each pass keeps the largest aa up to 100 that divides both. A product can reach 729,
            ' so one pass may leave a common factor and a second pass runs: -729 over 729 is
            ' divided by 81 to -9 over 9, then by 9 to -1 over 1. Mod keeps the dividend's sign,
            ' so a zero remainder still marks a divisor when abc or abcg is negative.
            For aa = 1 To 100
                If abc Mod aa = 0 And abcg Mod aa = 0 Then
                    w = aa
                End If
            Next
            abc = abc / w
            abcg = abcg / w
            w = 1
            For aa = 1 To 100
                If abc Mod aa = 0 And abcg Mod aa = 0 Then
                    w = aa
                End If
            Next
            abc = abc / w
            abcg = abcg / w
        Loop While Math.Abs(abc) >= 100 Or Math.Abs(abcg) >= 100

        ' Each term's fraction is reduced on its own. Both parts are at most 9, so divisors up to
        ' 10 find the full common factor, and the ratios do not change, so the answer computed
        ' later from these values is the same.
        abc = a
        abcg = f
        w = 1
        For aa = 1 To 10
            If abc Mod aa = 0 And abcg Mod aa = 0 Then
                w = aa
            End If
        Next
        a = abc / w
        f = abcg / w

        ' With denominator 1 the term prints as an integer coefficient, with 1 omitted and
        ' negatives bracketed. Otherwise it prints as #|a|/f# before the letters, and a negative
        ' fraction is wrapped in Í-…Ì.
        If f = 1 Then
            Select Case a
                Case Is < -1
                    buf1 = "(" + a.ToString() + buf3 + ai + ")"
                Case Is = -1
                    buf1 = "(-" + buf3 + ai + ")"
                Case Is = 1
                    buf1 = buf3 + ai
                Case Is > 1
                    buf1 = a.ToString() + buf3 + ai
            End Select
        Else
            If a < 0 Then
                buf1 = "Í-#" + Math.Abs(a).ToString() + "/" + f.ToString() + "#" + buf3 + ai + "Ì"
            Else
                buf1 = "#" + Math.Abs(a).ToString() + "/" + f.ToString() + "#" + buf3 + ai
            End If
        End If

        abc = b
        abcg = g
        w = 1
        For aa = 1 To 10
            If abc Mod aa = 0 And abcg Mod aa = 0 Then
                w = aa
            End If
        Next
        b = abc / w
        g = abcg / w

        ' buf2 and its reciprocal carry ai only, so dividing by them cancels the ai of buf1, and
        ' buf3a carries buf3 only.
        If g = 1 Then
            Select Case b
                Case Is < -1
                    buf2 = "(" + b.ToString() + ai + ")"
                Case Is = -1
                    buf2 = "(-" + ai + ")"
                Case Is = 1
                    buf2 = ai
                Case Is > 1
                    buf2 = b.ToString() + ai
            End Select
        Else
            If b < 0 Then
                buf2 = "Í-#" + Math.Abs(b).ToString() + "/" + g.ToString() + "#" + ai + "Ì"
            Else
                buf2 = "#" + Math.Abs(b).ToString() + "/" + g.ToString() + "#" + ai
            End If
        End If

        abc = c
        abcg = h
        w = 1
        For aa = 1 To 10
            If abc Mod aa = 0 And abcg Mod aa = 0 Then
                w = aa
            End If
        Next
        c = abc / w
        h = abcg / w

        If h = 1 Then
            Select Case c
                Case Is < -1
                    buf3a = "(" + c.ToString() + buf3 + ")"
                Case Is = -1
                    buf3a = "(-" + buf3 + ")"
                Case Is = 1
                    buf3a = buf3
                Case Is > 1
                    buf3a = c.ToString() + buf3
            End Select
        Else
            If c < 0 Then
                buf3a = "Í-#" + Math.Abs(c).ToString() + "/" + h.ToString() + "#" + buf3 + "Ì"
            Else
                buf3a = "#" + Math.Abs(c).ToString() + "/" + h.ToString() + "#" + buf3
            End If
        End If

        ' abuf1 is the reciprocal g/b of the second term. With g = 1 it is 1 over b and the
        ' letter; otherwise it is g over |b| and the letter, and |b| = 1 drops the digit, so g =
        ' 3, b = -1 with ai = y prints as Í-#3/y#Ì.
        If g = 1 Then
            Select Case b
                Case Is < -1
                    abuf1 = "Í-#1/" + (-1 * b).ToString() + ai + "#Ì"
                Case Is = -1
                    abuf1 = "Í-#1/" + ai + "#Ì"
                Case Is = 1
                    abuf1 = "#1/" + ai + "#"
                Case Is > 1
                    abuf1 = "#1/" + b.ToString() + ai + "#"
            End Select
        Else
            If b < 0 Then
                abuf1 = "Í-#" + g.ToString() + "/" + Math.Abs(b).ToString() + ai + "#Ì"
                If Math.Abs(b) = 1 Then
                    abuf1 = "Í-#" + g.ToString() + "/" + ai + "#Ì"
                End If
            Else
                abuf1 = "#" + g.ToString() + "/" + Math.Abs(b).ToString() + ai + "#"
                If Math.Abs(b) = 1 Then
                    abuf1 = "#" + g.ToString() + "/" + ai + "#"
                End If
            End If
        End If

        ' abuf3 is the reciprocal h/c of the third term, built by the same rules as abuf1 but over
        ' buf3.
        If h = 1 Then
            Select Case c
                Case Is < -1
                    abuf3 = "Í-#1/" + (-1 * c).ToString() + buf3 + "#Ì"
                Case Is = -1
                    abuf3 = "Í-#1/" + buf3 + "#Ì"
                Case Is = 1
                    abuf3 = "#1/" + buf3 + "#"
                Case Is > 1
                    abuf3 = "#1/" + c.ToString() + buf3 + "#"
            End Select
        Else
            If c < 0 Then
                abuf3 = "Í-#" + h.ToString() + "/" + Math.Abs(c).ToString() + buf3 + "#Ì"
                If Math.Abs(c) = 1 Then
                    abuf3 = "Í-#" + h.ToString() + "/" + buf3 + "#Ì"
                End If
            Else
                abuf3 = "#" + h.ToString() + "/" + Math.Abs(c).ToString() + buf3 + "#"
                If Math.Abs(c) = 1 Then
                    abuf3 = "#" + h.ToString() + "/" + buf3 + "#"
                End If
            End If
        End If


        If rnd.Next(0, 2) < 1 Then
            monst0 = buf1 + "÷" + buf2 + "÷" + buf3a
            stkota0 = buf1 + "×" + abuf1 + "×" + abuf3
        Else
            monst0 = buf1 + "÷" + buf3a + "÷" + buf2
            stkota0 = buf1 + "×" + abuf3 + "×" + abuf1
        End If


        ' The answer is recomputed from the reduced terms. If the denominator is negative both
        ' parts flip sign so the minus ends up on the numerator. For terms 1/2, -1/2 and 2/1, abc
        ' = 1·1·2 = 2 and abcg = 2·2·(-1) = -4; these flip to -2 over 4, which is reduced by 2 to
        ' -1/2.
        abc = a * h * g
        abcg = f * c * b
        If abcg < 0 Then
            abc = -1 * abc
            abcg = -1 * abcg
        End If
        w = 1
        For aa = 1 To 100
            If abc Mod aa = 0 And abcg Mod aa = 0 Then
                w = aa
            End If
        Next
        abc = abc / w
        abcg = abcg / w

        w = 1
        For aa = 1 To 100
            If abc Mod aa = 0 And abcg Mod aa = 0 Then
                w = aa
            End If
        Next
        ans = abc / w
        bb = abcg / w

        ' Because no letter follows, a whole answer keeps its 1 or -1. A fractional answer puts a
        ' plain minus in front rather than the Í…Ì wrapper, so the example gives -#1/2#.
        If bb = 1 Then
            Select Case ans
                Case Is < -1
                    buf0 = ans.ToString()
                Case Is = -1
                    buf0 = "-1"
                Case Is = 1
                    buf0 = "1"
                Case Is > 1
                    buf0 = ans.ToString()
            End Select
        Else
            If ans < 0 Then
                buf0 = "-#" + Math.Abs(ans).ToString() + "/" + bb.ToString() + "#"
            Else
                buf0 = "#" + Math.Abs(ans).ToString() + "/" + bb.ToString() + "#"
            End If
        End If
        mkota0 = buf0
        stkota1 = mkota0
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Follows the same scheme as Siki77, but the terms are (a/f)·buf3³·ai ÷ (b/g)·buf3·ai ÷
    ''' (c/h)·buf3. buf3 is left once, so the reduced a·h·g / (f·c·b) is followed by buf3.
    ''' </summary>
    Sub Siki78()
        syoki()
        miti(1) = 1

        monst(0) = "次の計算をしなさい。"
        Dim buf1 As String = ""
        Dim buf2 As String = ""
        Dim buf3 As String = ""
        Dim ai As String = ""
        Dim bi As String = ""
        Dim buf0 As String = ""
        Dim buf3a As String = ""
        Dim abuf1 As String = ""
        Dim abuf3 As String = ""

        Dim buf1b As String = ""
        Dim buf2b As String = ""
        Dim buf3b As String = ""
        Dim a, b, c, ans, v As Integer
        Dim f, g, h, aa, bb, abc, abcg, w As Integer
        v = rnd.Next(0, 9)
        If v >= 0 And v <= 7 Then
            buf3 = "x"
            ai = "y"
            bi = "z"
        ElseIf v = 8 Then
            buf3 = "a"
            ai = "b"
            bi = "c"
        End If

        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            f = rnd.Next(1, 10)
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            g = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            h = rnd.Next(1, 10)

            abc = a * h * g
            abcg = f * c * b
            w = 1
            For aa = 1 To 100
                If abc Mod aa = 0 And abcg Mod aa = 0 Then
                    w = aa
                End If
            Next
            abc = abc / w
            abcg = abcg / w
            w = 1
            For aa = 1 To 100
                If abc Mod aa = 0 And abcg Mod aa = 0 Then
                    w = aa
                End If
            Next
            abc = abc / w
            abcg = abcg / w
        Loop While Math.Abs(abc) >= 100 Or Math.Abs(abcg) >= 100

        abc = a
        abcg = f
        w = 1
        For aa = 1 To 10
            If abc Mod aa = 0 And abcg Mod aa = 0 Then
                w = aa
            End If
        Next
        a = abc / w
        f = abcg / w

        If f = 1 Then
            Select Case a
                Case Is < -1
                    buf1 = "(" + a.ToString() + buf3 + "~" + ai + ")"
                Case Is = -1
                    buf1 = "(-" + buf3 + "~" + ai + ")"
                Case Is = 1
                    buf1 = buf3 + "~" + ai
                Case Is > 1
                    buf1 = a.ToString() + buf3 + "~" + ai
            End Select
        Else
            If a < 0 Then
                buf1 = "Í-#" + Math.Abs(a).ToString() + "/" + f.ToString() + "#" + buf3 + "~" + ai + "Ì"
            Else
                buf1 = "#" + Math.Abs(a).ToString() + "/" + f.ToString() + "#" + buf3 + "~" + ai
            End If
        End If

        abc = b
        abcg = g
        w = 1
        For aa = 1 To 10
            If abc Mod aa = 0 And abcg Mod aa = 0 Then
                w = aa
            End If
        Next
        b = abc / w
        g = abcg / w

        ' Here buf2 and its reciprocal carry both buf3 and ai, so together with buf3a they remove
        ' all of ai and two of the three powers of buf3.
        If g = 1 Then
            Select Case b
                Case Is < -1
                    buf2 = "(" + b.ToString() + buf3 + ai + ")"
                Case Is = -1
                    buf2 = "(-" + buf3 + ai + ")"
                Case Is = 1
                    buf2 = buf3 + ai
                Case Is > 1
                    buf2 = b.ToString() + buf3 + ai
            End Select
        Else
            If b < 0 Then
                buf2 = "Í-#" + Math.Abs(b).ToString() + "/" + g.ToString() + "#" + buf3 + ai + "Ì"
            Else
                buf2 = "#" + Math.Abs(b).ToString() + "/" + g.ToString() + "#" + buf3 + ai
            End If
        End If

        abc = c
        abcg = h
        w = 1
        For aa = 1 To 10
            If abc Mod aa = 0 And abcg Mod aa = 0 Then
                w = aa
            End If
        Next
        c = abc / w
        h = abcg / w

        If h = 1 Then
            Select Case c
                Case Is < -1
                    buf3a = "(" + c.ToString() + buf3 + ")"
                Case Is = -1
                    buf3a = "(-" + buf3 + ")"
                Case Is = 1
                    buf3a = buf3
                Case Is > 1
                    buf3a = c.ToString() + buf3
            End Select
        Else
            If c < 0 Then
                buf3a = "Í-#" + Math.Abs(c).ToString() + "/" + h.ToString() + "#" + buf3 + "Ì"
            Else
                buf3a = "#" + Math.Abs(c).ToString() + "/" + h.ToString() + "#" + buf3
            End If
        End If

        ' These reciprocals follow Siki77's rules, except that abuf1 includes buf3 to match buf2.
        If g = 1 Then
            Select Case b
                Case Is < -1
                    abuf1 = "Í-#1/" + (-1 * b).ToString() + buf3 + ai + "#Ì"
                Case Is = -1
                    abuf1 = "Í-#1/" + buf3 + ai + "#Ì"
                Case Is = 1
                    abuf1 = "#1/" + buf3 + ai + "#"
                Case Is > 1
                    abuf1 = "#1/" + b.ToString() + buf3 + ai + "#"
            End Select
        Else
            If b < 0 Then
                abuf1 = "Í-#" + g.ToString() + "/" + Math.Abs(b).ToString() + buf3 + ai + "#Ì"
                If Math.Abs(b) = 1 Then
                    abuf1 = "Í-#" + g.ToString() + "/" + buf3 + ai + "#Ì"
                End If
            Else
                abuf1 = "#" + g.ToString() + "/" + Math.Abs(b).ToString() + buf3 + ai + "#"
                If Math.Abs(b) = 1 Then
                    abuf1 = "#" + g.ToString() + "/" + buf3 + ai + "#"
                End If
            End If
        End If

        If h = 1 Then
            Select Case c
                Case Is < -1
                    abuf3 = "Í-#1/" + (-1 * c).ToString() + buf3 + "#Ì"
                Case Is = -1
                    abuf3 = "Í-#1/" + buf3 + "#Ì"
                Case Is = 1
                    abuf3 = "#1/" + buf3 + "#"
                Case Is > 1
                    abuf3 = "#1/" + c.ToString() + buf3 + "#"
            End Select
        Else
            If c < 0 Then
                abuf3 = "Í-#" + h.ToString() + "/" + Math.Abs(c).ToString() + buf3 + "#Ì"
                If Math.Abs(c) = 1 Then
                    abuf3 = "Í-#" + h.ToString() + "/" + buf3 + "#Ì"
                End If
            Else
                abuf3 = "#" + h.ToString() + "/" + Math.Abs(c).ToString() + buf3 + "#"
                If Math.Abs(c) = 1 Then
                    abuf3 = "#" + h.ToString() + "/" + buf3 + "#"
                End If
            End If
        End If


        If rnd.Next(0, 2) < 1 Then
            monst0 = buf1 + "÷" + buf2 + "÷" + buf3a
            stkota0 = buf1 + "×" + abuf1 + "×" + abuf3
        Else
            monst0 = buf1 + "÷" + buf3a + "÷" + buf2
            stkota0 = buf1 + "×" + abuf3 + "×" + abuf1
        End If

        abc = a * h * g
        abcg = f * c * b
        If abcg < 0 Then
            abc = -1 * abc
            abcg = -1 * abcg
        End If
        w = 1
        For aa = 1 To 100
            If abc Mod aa = 0 And abcg Mod aa = 0 Then
                w = aa
            End If
        Next
        abc = abc / w
        abcg = abcg / w

        w = 1
        For aa = 1 To 100
            If abc Mod aa = 0 And abcg Mod aa = 0 Then
                w = aa
            End If
        Next
        ans = abc / w
        bb = abcg / w

        ' Because buf3 is appended, a 1 is dropped and -1 becomes a bare minus, as in Siki76.
        If bb = 1 Then
            Select Case ans
                Case Is < -1
                    buf0 = ans.ToString()
                Case Is = -1
                    buf0 = "-"
                Case Is = 1
                    buf0 = ""
                Case Is > 1
                    buf0 = ans.ToString()
            End Select
        Else
            If ans < 0 Then
                buf0 = "-#" + Math.Abs(ans).ToString() + "/" + bb.ToString() + "#"
            Else
                buf0 = "#" + Math.Abs(ans).ToString() + "/" + bb.ToString() + "#"
            End If
        End If

        mkota0 = buf0 + buf3
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds (a/e)·buf3³·ai² ÷ ((b/f)·buf3)² ÷ (c/h)·ai, with a and e chosen so the coefficient
    ''' comes out whole. buf3³·ai² ÷ buf3² ÷ ai leaves buf3 and ai, which both end the answer.
    ''' </summary>
    Sub Siki79()
        syoki()
        miti(1) = 1

        monst(0) = "次の計算をしなさい。"
        Dim buf1 As String = ""
        Dim buf2 As String = ""
        Dim buf3 As String = ""
        Dim ai As String = ""
        Dim bi As String = ""
        Dim buf0 As String = ""
        Dim buf3a As String = ""
        Dim abuf1 As String = ""
        Dim abuf3 As String = ""

        Dim buf1b As String = ""
        Dim buf2b As String = ""
        Dim buf3b As String = ""
        Dim a, b, c, ans, v As Integer
        Dim e, f, h, aa, bb, abc, abcg, w As Integer
        v = rnd.Next(0, 9)
        If v >= 0 And v <= 7 Then
            buf3 = "x"
            ai = "y"
            bi = "z"
        ElseIf v = 8 Then
            buf3 = "a"
            ai = "b"
            bi = "c"
        End If

        ' b/f and c/h are drawn and reduced first. Then a = b²·c·k and e = f²·h for k from 1 to 5,
        ' so a/e divided by (b/f)² and by c/h is exactly k. The loop redraws while the reduced a
        ' or e reaches 100.
        Do
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            f = rnd.Next(1, 10)
            ' The reduction by divisors up to 10 runs inside the loop here because a and e are
            ' built from the reduced b, f, c and h.
            abc = b
            abcg = f
            w = 1
            For aa = 1 To 10
                If abc Mod aa = 0 And abcg Mod aa = 0 Then
                    w = aa
                End If
            Next
            b = abc / w
            f = abcg / w

            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            h = rnd.Next(1, 10)
            abc = c
            abcg = h
            w = 1
            For aa = 1 To 10
                If abc Mod aa = 0 And abcg Mod aa = 0 Then
                    w = aa
                End If
            Next
            c = abc / w
            h = abcg / w

            ' With b = 3, f = 2, c = 5, h = 8 and k = 2, a = 90 and e = 32, and the passes below
            ' divide both by 2 to give 45/16, which passes the size check.
            a = b * c * b * rnd.Next(1, 6) '係数一の倍数に
            e = f * f * h '係数一の倍数に

            abc = a
            abcg = e

            ' Two passes with divisors up to 100 run as in Siki77; a can reach 9·9·9·5 = 3645, so
            ' a common factor above 100 may survive the first pass.
            w = 1
            For aa = 1 To 100
                If abc Mod aa = 0 And abcg Mod aa = 0 Then
                    w = aa
                End If
            Next
            abc = abc / w
            abcg = abcg / w

            w = 1
            For aa = 1 To 100
                If abc Mod aa = 0 And abcg Mod aa = 0 Then
                    w = aa
                End If
            Next
            a = abc / w
            e = abcg / w

        Loop While Math.Abs(a) >= 100 Or Math.Abs(e) >= 100

        abc = a
        abcg = e
        w = 1
        For aa = 1 To 10
            If abc Mod aa = 0 And abcg Mod aa = 0 Then
                w = aa
            End If
        Next
        a = abc / w
        e = abcg / w


        If e = 1 Then
            Select Case a
                Case Is < -1
                    buf1 = "(" + a.ToString() + buf3 + "~" + ai + "^)"
                Case Is = -1
                    buf1 = "(-" + buf3 + "~" + ai + "^)"
                Case Is = 1
                    buf1 = buf3 + "~" + ai + "^"
                Case Is > 1
                    buf1 = a.ToString() + buf3 + "~" + ai + "^"
            End Select
        Else
            If a < 0 Then
                buf1 = "Í-#" + Math.Abs(a).ToString() + "/" + e.ToString() + "#" + buf3 + "~" + ai + "^Ì"
            Else
                buf1 = "#" + Math.Abs(a).ToString() + "/" + e.ToString() + "#" + buf3 + "~" + ai + "^"
            End If
        End If

        abc = b
        abcg = f
        w = 1
        For aa = 1 To 10
            If abc Mod aa = 0 And abcg Mod aa = 0 Then
                w = aa
            End If
        Next
        b = abc / w
        f = abcg / w

        ' The second term is squared as a whole. Integer forms close with ^ or )^, keeping the
        ' brackets for b > 1 so the square covers the coefficient, while a fraction is wrapped as
        ' Í…ÌÒ; the example prints Í#3/2#xÌÒ when buf3 is x.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    buf2 = "(" + b.ToString() + buf3 + ")^"
                Case Is = -1
                    buf2 = "(-" + buf3 + ")^"
                Case Is = 1
                    buf2 = buf3 + "^"
                Case Is > 1
                    buf2 = "(" + b.ToString() + buf3 + ")^"
            End Select
        Else
            If b < 0 Then
                buf2 = "Í-#" + Math.Abs(b).ToString() + "/" + f.ToString() + "#" + buf3 + "ÌÒ"
            Else
                buf2 = "Í#" + Math.Abs(b).ToString() + "/" + f.ToString() + "#" + buf3 + "ÌÒ"
            End If
        End If

        abc = c
        abcg = h
        w = 1
        For aa = 1 To 10
            If abc Mod aa = 0 And abcg Mod aa = 0 Then
                w = aa
            End If
        Next
        c = abc / w
        h = abcg / w

        If h = 1 Then
            Select Case c
                Case Is < -1
                    buf3a = "(" + c.ToString() + ai + ")"
                Case Is = -1
                    buf3a = "(-" + ai + ")"
                Case Is = 1
                    buf3a = ai
                Case Is > 1
                    buf3a = c.ToString() + ai
            End Select
        Else
            If c < 0 Then
                buf3a = "Í-#" + Math.Abs(c).ToString() + "/" + h.ToString() + "#" + ai + "Ì"
            Else
                buf3a = "#" + Math.Abs(c).ToString() + "/" + h.ToString() + "#" + ai
            End If
        End If

        ' The reciprocal of the squared term is f²/b². Squaring removes the sign, so no Í-…Ì is
        ' needed, and b² = 1 drops the digit; the example gives #4/9x^#, and abuf3 below gives
        ' #8/5y#.
        If f = 1 Then
            abuf1 = "#1/" + (b * b).ToString() + buf3 + "^#"
            If Math.Abs(b) = 1 Then
                abuf1 = "#1/" + buf3 + "^#"
            End If
        Else
            abuf1 = "#" + (f * f).ToString() + "/" + (b * b).ToString() + buf3 + "^#"
            If Math.Abs(b) = 1 Then
                abuf1 = "#" + (f * f).ToString() + "/" + buf3 + "^#"
            End If
        End If

        If h = 1 Then
            Select Case c
                Case Is < -1
                    abuf3 = "Í-#1/" + (-1 * c).ToString() + ai + "#Ì"
                Case Is = -1
                    abuf3 = "Í-#1/" + ai + "#Ì"
                Case Is = 1
                    abuf3 = "#1/" + ai + "#"
                Case Is > 1
                    abuf3 = "#1/" + c.ToString() + ai + "#"
            End Select
        Else
            If c < 0 Then
                abuf3 = "Í-#" + h.ToString() + "/" + Math.Abs(c).ToString() + ai + "#Ì"
                If Math.Abs(c) = 1 Then
                    abuf3 = "Í-#" + h.ToString() + "/" + ai + "#Ì"
                End If
            Else
                abuf3 = "#" + h.ToString() + "/" + Math.Abs(c).ToString() + ai + "#"
                If Math.Abs(c) = 1 Then
                    abuf3 = "#" + h.ToString() + "/" + ai + "#"
                End If
            End If
        End If

        If rnd.Next(0, 2) < 1 Then
            monst0 = buf1 + "÷" + buf2 + "÷" + buf3a
            stkota0 = buf1 + "×" + abuf1 + "×" + abuf3
        Else
            monst0 = buf1 + "÷" + buf3a + "÷" + buf2
            stkota0 = buf1 + "×" + abuf3 + "×" + abuf1
        End If



        ' This is the same product the working shows: a·h·f² over e·c·b², from a/e × (f/b)² ×
        ' (h/c). With the example above it is 1440/720. The first pass, trying divisors up to the
        ' denominator, brings that to 2/1 (by 720); the second finds nothing more.
        abc = a * h * f * f
        abcg = e * c * b * b
        ' abcg has the sign of c because e and b² are positive, and abc has the same sign because
        ' a carries c's sign, so after the flip both parts are positive.
        If abcg < 0 Then
            abc = -1 * abc
            abcg = -1 * abcg
        End If
        w = 1
        For aa = 1 To abcg
            If abc Mod aa = 0 And abcg Mod aa = 0 Then
                w = aa
            End If
        Next
        abc = abc / w
        abcg = abcg / w

        w = 1
        For aa = 1 To 100
            If abc Mod aa = 0 And abcg Mod aa = 0 Then
                w = aa
            End If
        Next
        ans = abc / w
        bb = abcg / w


        ' abc is k times abcg and the first pass tries every divisor up to abcg, so it divides by
        ' abcg itself and leaves ans = k over bb = 1. With k = 1 the coefficient is dropped and
        ' the answer is just the two letters.
        If bb = 1 Then
            Select Case ans
                Case Is < -1
                    buf0 = ans.ToString()
                Case Is = -1
                    buf0 = "-"
                Case Is = 1
                    buf0 = ""
                Case Is > 1
                    buf0 = ans.ToString()
            End Select
        Else
            If ans < 0 Then
                buf0 = "-#" + Math.Abs(ans).ToString() + "/" + bb.ToString() + "#"
            Else
                buf0 = "#" + Math.Abs(ans).ToString() + "/" + bb.ToString() + "#"
            End If
        End If

        mkota0 = buf0 + buf3 + ai
        stkota1 = mkota0
        stkota2 = ""


    End Sub

End Class
