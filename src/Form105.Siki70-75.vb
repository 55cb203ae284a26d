' Generates randomized monomial multiplication and division exercises for Form105, with one Siki
' method per exercise kind. Each method calls syoki, sets miti and the prompt in monst(0), and
' picks a letter set. It then draws signed coefficients in a retry loop until the answer stays
' under 100 in magnitude, and formats each factor as text. The problem goes to monst0 and a
' rewritten form, with each division turned into multiplication by a reciprocal, goes to stkota0.
' The simplified answer goes to mkota0, which is copied to stkota1, and stkota2 is cleared.
Partial Public Class Form105
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds a three-factor exercise with fractional coefficients a/e, b/f and c/h. The answer
    ''' coefficient is computed as a·c·f²/(e·h·b²), so the second factor's coefficient counts as
    ''' squared when it is divided out.
    ''' </summary>
    Sub Siki70()
        syoki()

        ' Siki70, 71, 72, 74 and 75 set miti(1) to 22, while Siki73 sets both miti(1) and miti(2)
        ' to 3.
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim t0, t1, t2 As String
        Dim st1, st2, st2p2, st3, st3p2, st4 As String
        Dim st5 As String = ""
        Dim st6 As String = ""
        t0 = ""
        st1 = ""
        t1 = ""
        t2 = ""
        st2 = ""
        st2p2 = ""
        st3 = ""
        st3p2 = ""
        st4 = ""

        ' Values 0 to 4 choose x, y, z and values 5 to 9 choose a, b, c, so each letter set comes
        ' up half the time.
        Select Case rnd.Next(0, 10)
            Case 0 To 4
                t0 = "x"
                t1 = "y"
                t2 = "z"
            Case 5 To 9
                t0 = "a"
                t1 = "b"
                t2 = "c"
        End Select

        ' Redraws all six numbers until the reduced answer numerator and denominator are both
        ' below 100 in magnitude. Here j and k serve only as a size test; they are recomputed
        ' after the per-factor reductions below. Signs are applied only to a, b and c, so e, f and
        ' h stay positive throughout.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a *= -1
            End If
            e = rnd.Next(1, 10)
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b *= -1
            End If
            f = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c *= -1
            End If
            h = rnd.Next(1, 10)
            j = a * c * f * f
            k = e * h * b * b
            l = 1
            ' Keeps the largest i up to 1000 that divides both j and k, so l is their largest
            ' common divisor in that range.
            For i = 1 To 1000
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            ' l divides both values, so the Double produced by / converts back to Integer without
            ' rounding.
            j = j / l
            k = k / l
        Loop Until (Math.Abs(j) < 100 And Math.Abs(k) < 100)

        ' Reduces a/e by the largest common divisor up to 10, which is the full greatest common
        ' divisor because both are at most 9 in size. Example: a = -6 and e = 4 give l = 2, then a
        ' = -3 and e = 2.
        j = a
        k = e
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        a = j / l
        e = k / l
        ' With a denominator of 1 the coefficient is written plainly: 1 is dropped, -1 becomes a
        ' bare minus, and negative coefficients are wrapped in parentheses.
        If e = 1 Then
            Select Case a
                Case Is < -1
                    st1 = "(" & a.ToString & t0 & "^" & t1 & ")"
                Case -1
                    st1 = "(-" & t0 & "^" & t1 & ")"
                Case 1
                    st1 = t0 & "^" & t1
                Case Is > 1
                    st1 = a.ToString & t0 & "^" & t1
            End Select
        Else
            ' For a true fraction, the absolute value goes between the # marks and any minus sign
            ' goes before them. A negative term is also enclosed in Í and Ì.
            If a < 0 Then
                st1 = "Í-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & t0 & "^" & t1 & "Ì"
            Else
                st1 = "#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & t0 & "^" & t1
            End If
        End If

        j = b
        k = f
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        b = j / l
        f = k / l
        ' Only b = 1 leaves t0 unparenthesized; every other value puts the coefficient and t0 in
        ' parentheses ahead of the trailing ^.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    st2 = "(" & b.ToString & t0 & ")^"
                Case -1
                    st2 = "(-" & t0 & ")^"
                Case 1
                    st2 = t0 & "^"
                Case Is > 1
                    st2 = "(" & b.ToString & t0 & ")^"
            End Select
        Else
            If b < 0 Then
                st2 = "Í-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & t0 & "ÌÒ"
            Else
                st2 = "Í#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & t0 & "ÌÒ"
            End If
        End If
        ' st2p2 is the reciprocal written into stkota0: f² over b² followed by t0 and ^, with the
        ' 1 dropped when |b| = 1. Squaring discards the sign of b. Example: b = -3 and f = 2 give
        ' "#4/9" & t0 & "^#".
        If f = 1 Then
            st2p2 = "#1/" & (b * b).ToString & t0 & "^#"
            If Math.Abs(b) = 1 Then
                st2p2 = "#1/" & t0 & "^#"
            End If
        Else
            st2p2 = "#" & (f * f).ToString & "/" & (b * b).ToString & t0 & "^#"
            If Math.Abs(b) = 1 Then
                st2p2 = "Í#" & (f * f).ToString & "/" & t0 & "^#Ì"
            End If
        End If

        ' Same reduction as for a/e, applied to c/h and written with t1 instead of t0 and ^.
        j = c
        k = h
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        c = j / l
        h = k / l
        If h = 1 Then
            Select Case c
                Case Is < -1
                    st3 = "(" & c.ToString & t1 & ")"
                Case -1
                    st3 = "(-" & t1 & ")"
                Case 1
                    st3 = t1
                Case Is > 1
                    st3 = c.ToString & t1
            End Select
        Else
            If c < 0 Then
                st3 = "Í-#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & t1 & "Ì"
            Else
                st3 = "#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & t1
            End If
        End If

        ' Picks one of four factor orders. stkota0 mirrors monst0 except that ÷ st2 becomes ×
        ' st2p2.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = st1 & "÷" & st2 & "×" & st3
                stkota0 = st1 & "×" & st2p2 & "×" & st3
            Case 1
                monst0 = st1 & "×" & st3 & "÷" & st2
                stkota0 = st1 & "×" & st3 & "×" & st2p2
            Case 2
                monst0 = st3 & "÷" & st2 & "×" & st1
                stkota0 = st3 & "×" & st2p2 & "×" & st1
            Case 3
                monst0 = st3 & "×" & st1 & "÷" & st2
                stkota0 = st3 & "×" & st1 & "×" & st2p2
        End Select


        ' Recomputes the answer from the reduced values, which leaves the ratio unchanged. The
        ' sign moves into the numerator so that k is positive and the loop below can run from 1 to
        ' k.
        j = a * c * f * f
        k = e * h * b * b
        If k < 0 Then
            j = -1 * j
            k = -1 * k
        End If
        l = 1
        ' With k positive and at least 1, this loop finds the exact greatest common divisor.
        ' Example: a = 2, e = 1, b = -3, f = 1, c = 3, h = 2 give j = 6 and k = 18, so l = 6, d =
        ' 1 and the reduced denominator is 3.
        For i = 1 To k
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        d = j / l
        ' The loop variable i is reused from here on as the reduced denominator.
        i = k / l
        ' A letter follows this coefficient, so 1 becomes an empty string and -1 a bare minus. In
        ' the example above, d = 1 over i = 3 gives "#1/3#".
        If i = 1 Then
            Select Case d
                Case Is < -1
                    st4 = d.ToString
                Case -1
                    st4 = "-"
                Case 1
                    st4 = ""
                Case Is > 1
                    st4 = d.ToString
            End Select
        Else
            If d < 0 Then
                st4 = "-#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            Else
                st4 = "#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            End If
        End If


        ' The answer is the coefficient followed by t1 and ^; no t0 term is written.
        mkota0 = st4 & t1 & "^"
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Uses the same draws, retry test and reductions as Siki70, but the second factor holds both
    ''' t0 and t1. The answer is the coefficient alone, with no letters.
    ''' </summary>
    Sub Siki71()
        syoki()
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim t0, t1, t2 As String
        Dim st1, st2, st2p2, st3, st3p2, st4 As String
        Dim st5 As String = ""
        Dim st6 As String = ""
        t0 = ""
        st1 = ""
        t1 = ""
        t2 = ""
        st2 = ""
        st2p2 = ""
        st3 = ""
        st3p2 = ""
        st4 = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 4
                t0 = "x"
                t1 = "y"
                t2 = "z"
            Case 5 To 9
                t0 = "a"
                t1 = "b"
                t2 = "c"
        End Select

        ' Same retry rule as Siki70: the reduced a·c·f² and e·h·b² must both stay under 100 in
        ' magnitude.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a *= -1
            End If
            e = rnd.Next(1, 10)
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b *= -1
            End If
            f = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c *= -1
            End If
            h = rnd.Next(1, 10)
            j = a * c * f * f
            k = e * h * b * b
            l = 1
            For i = 1 To 1000
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            j = j / l
            k = k / l
        Loop Until (Math.Abs(j) < 100 And Math.Abs(k) < 100)

        j = a
        k = e
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        a = j / l
        e = k / l
        If e = 1 Then
            Select Case a
                Case Is < -1
                    st1 = "(" & a.ToString & t0 & "^" & t1 & ")"
                Case -1
                    st1 = "(-" & t0 & "^" & t1 & ")"
                Case 1
                    st1 = t0 & "^" & t1
                Case Is > 1
                    st1 = a.ToString & t0 & "^" & t1
            End Select
        Else
            If a < 0 Then
                st1 = "Í-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & t0 & "^" & t1 & "Ì"
            Else
                st1 = "#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & t0 & "^" & t1
            End If
        End If

        j = b
        k = f
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        b = j / l
        f = k / l
        ' Unlike Siki70, every case here, including b = 1, puts t0 and t1 inside parentheses
        ' before the ^.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    st2 = "(" & b.ToString & t0 & t1 & ")^"
                Case -1
                    st2 = "(-" & t0 & t1 & ")^"
                Case 1
                    st2 = "(" & t0 & t1 & ")^"
                Case Is > 1
                    st2 = "(" & b.ToString & t0 & t1 & ")^"
            End Select
        Else
            If b < 0 Then
                st2 = "Í-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & t0 & t1 & "ÌÒ"
            Else
                st2 = "Í#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & t0 & t1 & "ÌÒ"
            End If
        End If
        ' The reciprocal f²/b² is followed by t0^ and t1^. When |b| = 1 the denominator shows only
        ' the letters, and the f ≠ 1 case is enclosed in Í and Ì.
        If f = 1 Then
            st2p2 = "#1/" & (b * b).ToString & t0 & "^" & t1 & "^#"
            If Math.Abs(b) = 1 Then
                st2p2 = "#1/" & t0 & "^" & t1 & "^#"
            End If
        Else
            st2p2 = "#" & (f * f).ToString & "/" & (b * b).ToString & t0 & "^" & t1 & "^#"
            If Math.Abs(b) = 1 Then
                st2p2 = "Í#" & (f * f).ToString & "/" & t0 & "^" & t1 & "^#Ì"
            End If
        End If
        j = c
        k = h
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        c = j / l
        h = k / l
        If h = 1 Then
            Select Case c
                Case Is < -1
                    st3 = "(" & c.ToString & t1 & ")"
                Case -1
                    st3 = "(-" & t1 & ")"
                Case 1
                    st3 = t1
                Case Is > 1
                    st3 = c.ToString & t1
            End Select
        Else
            If c < 0 Then
                st3 = "Í-#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & t1 & "Ì"
            Else
                st3 = "#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & t1
            End If
        End If

        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = st1 & "÷" & st2 & "×" & st3
                stkota0 = st1 & "×" & st2p2 & "×" & st3
            Case 1
                monst0 = st1 & "×" & st3 & "÷" & st2
                stkota0 = st1 & "×" & st3 & "×" & st2p2
            Case 2
                monst0 = st3 & "÷" & st2 & "×" & st1
                stkota0 = st3 & "×" & st2p2 & "×" & st1
            Case 3
                monst0 = st3 & "×" & st1 & "÷" & st2
                stkota0 = st3 & "×" & st1 & "×" & st2p2
        End Select


        ' Same sign normalization and exact common-divisor reduction as in Siki70, giving
        ' coefficient d over denominator i.
        j = a * c * f * f
        k = e * h * b * b
        If k < 0 Then
            j = -1 * j
            k = -1 * k
        End If
        l = 1
        For i = 1 To k
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        d = j / l
        i = k / l
        ' No letter follows this coefficient, so ±1 is written as "-1" and "1" rather than "-" and
        ' an empty string.
        If i = 1 Then
            Select Case d
                Case Is < -1
                    st4 = d.ToString
                Case -1
                    st4 = "-1"
                Case 1
                    st4 = "1"
                Case Is > 1
                    st4 = d.ToString
            End Select
        Else
            If d < 0 Then
                st4 = "-#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            Else
                st4 = "#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            End If
        End If


        mkota0 = st4
        stkota1 = mkota0
        stkota2 = ""
    End Sub


    ''' <summary>
    ''' Builds a ÷ b ÷ c from the monomials a·t0·t1, b·t1 and c·t0. The letters cancel, so the
    ''' answer is the integer a/(b·c).
    ''' </summary>
    Sub Siki72()
        syoki()
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d As Integer

        Dim t0, t1, t2 As String
        Dim st1, st2, st2p2, st3, st3p2, st4 As String
        Dim st5 As String = ""
        Dim st6 As String = ""
        Dim st7 As String = ""
        t0 = ""
        st1 = ""
        t1 = ""
        t2 = ""
        st2 = ""
        st2p2 = ""
        st3 = ""
        st3p2 = ""
        st4 = ""
        st7 = ""


        ' Values 0 to 7 out of 0 to 8 choose x, y, z, so that set comes up eight times in nine.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                t0 = "x"
                t1 = "y"
                t2 = "z"
            Case 8
                t0 = "a"
                t1 = "b"
                t2 = "c"
        End Select

        ' a ranges over ±1 to 99, and b and c over ±1 to 9. The loop stops only when b·c divides a
        ' and the quotient is under 100 in magnitude; a zero remainder holds whatever the signs.
        ' Example: a = -24, b = 3, c = -4 give b·c = -12 and quotient 2.
        Do
            a = rnd.Next(1, 100)
            If rnd.Next(0, 2) < 1 Then
                a *= -1
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b *= -1
            End If
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c *= -1
            End If

        Loop Until (a Mod (b * c) = 0 And Math.Abs(a / b / c) < 100)


        Select Case a
            Case Is < -1
                st1 = "(" & a.ToString & t0 & t1 & ")"
            Case -1
                st1 = "(-" & t0 & t1 & ")"
            Case 1
                st1 = t0 & t1
            Case Is > 1
                st1 = a.ToString & t0 & t1
        End Select

        Select Case b
            Case Is < -1
                st2 = "(" & b.ToString & t1 & ")"
            Case -1
                st2 = "(-" & t1 & ")"
            Case 1
                st2 = t1
            Case Is > 1
                st2 = b.ToString & t1
        End Select

        ' st5 is the reciprocal of st2 used in stkota0. For negative b, the minus sign goes before
        ' #1/…#, -b supplies the positive coefficient, and the term is enclosed in Í and Ì.
        Select Case b
            Case Is < -1
                st5 = "Í-#1/" & (-1 * b).ToString & t1 & "#Ì"
            Case -1
                st5 = "Í-#1/" & t1 & "#Ì"
            Case 1
                st5 = "#1/" & t1 & "#"
            Case Is > 1
                st5 = "#1/" & b.ToString & t1 & "#"
        End Select

        Select Case c
            Case Is < -1
                st3 = "(" & c.ToString & t0 & ")"
            Case -1
                st3 = "(-" & t0 & ")"
            Case 1
                st3 = t0
            Case Is > 1
                st3 = c.ToString & t0
        End Select

        ' st6 is the reciprocal of st3, built with the same sign handling as st5.
        Select Case c
            Case Is < -1
                st6 = "Í-#1/" & (-1 * c).ToString & t0 & "#Ì"
            Case -1
                st6 = "Í-#1/" & t0 & "#Ì"
            Case 1
                st6 = "#1/" & t0 & "#"
            Case Is > 1
                st6 = "#1/" & c.ToString & t0 & "#"
        End Select

        ' Chooses which divisor comes first. stkota0 keeps the same order, with each divisor
        ' replaced by its reciprocal.
        If rnd.Next(0, 2) < 1 Then
            monst0 = st1 & "÷" & st2 & "÷" & st3
            stkota0 = st1 & "×" & st5 & "×" & st6
        Else
            monst0 = st1 & "÷" & st3 & "÷" & st2
            stkota0 = st1 & "×" & st6 & "×" & st5
        End If
        ' Exact, because the loop guaranteed that b·c divides a. With the example above, -24 / 3 =
        ' -8 and -8 / -4 = 2.
        d = a / b / c

        ' d is never 0, since a is nonzero and b·c divides it. ±1 is written with its digit
        ' because no letter follows.
        Select Case d
            Case Is < -1
                st4 = d.ToString
            Case -1
                st4 = "-1"
            Case 1
                st4 = "1"
            Case Is > 1
                st4 = d.ToString
        End Select

        mkota0 = st4
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Uses the same draw and divisibility test as Siki72. Here the first term puts ~ between t0
    ''' and t1 and the second term is b·t0·t1, and the answer is the quotient followed by t0.
    ''' </summary>
    Sub Siki73()
        syoki()
        ' This exercise sets miti(1) and miti(2) to 3, whereas the other methods set miti(1) to
        ' 22.
        miti(1) = 3
        miti(2) = 3
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d As Integer

        Dim t0, t1, t2 As String
        Dim st1, st2, st2p2, st3, st3p2, st4 As String
        Dim st5 As String = ""
        Dim st6 As String = ""
        Dim st7 As String = ""
        t0 = ""
        st1 = ""
        t1 = ""
        t2 = ""
        st2 = ""
        st2p2 = ""
        st3 = ""
        st3p2 = ""
        st4 = ""
        st7 = ""


        Select Case rnd.Next(0, 9)
            Case 0 To 7
                t0 = "x"
                t1 = "y"
                t2 = "z"
            Case 8
                t0 = "a"
                t1 = "b"
                t2 = "c"
        End Select

        Do
            a = rnd.Next(1, 100)
            If rnd.Next(0, 2) < 1 Then
                a *= -1
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b *= -1
            End If
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c *= -1
            End If

        Loop Until (a Mod (b * c) = 0 And Math.Abs(a / b / c) < 100)


        Select Case a
            Case Is < -1
                st1 = "(" & a.ToString & t0 & "~" & t1 & ")"
            Case -1
                st1 = "(-" & t0 & "~" & t1 & ")"
            Case 1
                st1 = t0 & "~" & t1
            Case Is > 1
                st1 = a.ToString & t0 & "~" & t1
        End Select

        Select Case b
            Case Is < -1
                st2 = "(" & b.ToString & t0 & t1 & ")"
            Case -1
                st2 = "(-" & t0 & t1 & ")"
            Case 1
                st2 = t0 & t1
            Case Is > 1
                st2 = b.ToString & t0 & t1
        End Select


        Select Case c
            Case Is < -1
                st3 = "(" & c.ToString & t0 & ")"
            Case -1
                st3 = "(-" & t0 & ")"
            Case 1
                st3 = t0
            Case Is > 1
                st3 = c.ToString & t0
        End Select

        ' Reciprocal of the b·t0·t1 term. It follows the same sign and Í/Ì handling as the other
        ' reciprocals, with both letters in the denominator.
        Select Case b
            Case Is < -1
                st5 = "Í-#1/" & (-1 * b).ToString & t0 & t1 & "#Ì"
            Case -1
                st5 = "Í-#1/" & t0 & t1 & "#Ì"
            Case 1
                st5 = "#1/" & t0 & t1 & "#"
            Case Is > 1
                st5 = "#1/" & b.ToString & t0 & t1 & "#"
        End Select

        Select Case c
            Case Is < -1
                st6 = "Í-#1/" & (-1 * c).ToString & t0 & "#Ì"
            Case -1
                st6 = "Í-#1/" & t0 & "#Ì"
            Case 1
                st6 = "#1/" & t0 & "#"
            Case Is > 1
                st6 = "#1/" & c.ToString & t0 & "#"
        End Select

        If rnd.Next(0, 2) < 1 Then
            monst0 = st1 & "÷" & st2 & "÷" & st3
            stkota0 = st1 & "×" & st5 & "×" & st6
        Else
            monst0 = st1 & "÷" & st3 & "÷" & st2
            stkota0 = st1 & "×" & st6 & "×" & st5
        End If
        ' Exact by the loop's divisibility test. Example: a = 18, b = -3, c = 2 give d = -3.
        d = a / b / c

        ' t0 follows this coefficient, so 1 becomes an empty string and -1 a bare minus.
        Select Case d
            Case Is < -1
                st4 = d.ToString
            Case -1
                st4 = "-"
            Case 1
                st4 = ""
            Case Is > 1
                st4 = d.ToString
        End Select

        mkota0 = st4 & t0
        stkota1 = mkota0
        stkota2 = ""
    End Sub


    ''' <summary>
    ''' Builds a ÷ (b·t0)^ ÷ c·t1, where the first term holds t0, ~, t1 and ^. The answer
    ''' coefficient is a/(b²·c), followed by t0 and t1.
    ''' </summary>
    Sub Siki74()
        syoki()
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d As Integer

        Dim t0, t1, t2 As String
        Dim st1, st2, st2p2, st3, st3p2, st4 As String
        Dim st5 As String = ""
        Dim st6 As String = ""
        Dim st7 As String = ""
        t0 = ""
        st1 = ""
        t1 = ""
        t2 = ""
        st2 = ""
        st2p2 = ""
        st3 = ""
        st3p2 = ""
        st4 = ""
        st7 = ""


        Select Case rnd.Next(0, 9)
            Case 0 To 7
                t0 = "x"
                t1 = "y"
                t2 = "z"
            Case 8
                t0 = "a"
                t1 = "b"
                t2 = "c"
        End Select

        ' a is constructed as b²·c·n, with n from 1 to 5 and a random sign, so b²·c always divides
        ' a and only the |a| < 100 check can force a retry. Example: b = -2, c = 3, n = 4 give a =
        ' 48 or -48.
        Do
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b *= -1
            End If
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c *= -1
            End If
            a = b * b * c * rnd.Next(1, 6)

            If rnd.Next(0, 2) < 1 Then
                a *= -1
            End If
        Loop Until (Math.Abs(a) < 100)


        Select Case a
            Case Is < -1
                st1 = "(" & a.ToString & t0 & "~" & t1 & "^)"
            Case -1
                st1 = "(-" & t0 & "~" & t1 & "^)"
            Case 1
                st1 = t0 & "~" & t1 & "^"
            Case Is > 1
                st1 = a.ToString & t0 & "~" & t1 & "^"
        End Select

        Select Case b
            Case Is < -1
                st2 = "(" & b.ToString & t0 & ")^"
            Case -1
                st2 = "(-" & t0 & ")^"
            Case 1
                st2 = t0 & "^"
            Case Is > 1
                st2 = "(" & b.ToString & t0 & ")^"
        End Select


        Select Case c
            Case Is < -1
                st3 = "(" & c.ToString & t1 & ")"
            Case -1
                st3 = "(-" & t1 & ")"
            Case 1
                st3 = t1
            Case Is > 1
                st3 = c.ToString & t1
        End Select

        ' Reciprocal of the squared second factor: b² in the denominator with t0 and ^. The 1 is
        ' dropped when |b| = 1, and no sign is needed because b² is positive.
        st5 = "#1/" & (b * b).ToString & t0 & "^#"
        If Math.Abs(b) = 1 Then
            st5 = "#1/" & t0 & "^#"
        End If

        Select Case c
            Case Is < -1
                st6 = "Í-#1/" & (-1 * c).ToString & t1 & "#Ì"
            Case -1
                st6 = "Í-#1/" & t1 & "#Ì"
            Case 1
                st6 = "#1/" & t1 & "#"
            Case Is > 1
                st6 = "#1/" & c.ToString & t1 & "#"
        End Select

        If rnd.Next(0, 2) < 1 Then
            monst0 = st1 & "÷" & st2 & "÷" & st3
            stkota0 = st1 & "×" & st5 & "×" & st6
        Else
            monst0 = st1 & "÷" & st3 & "÷" & st2
            stkota0 = st1 & "×" & st6 & "×" & st5
        End If
        ' Dividing by b twice accounts for b², and the result is ±n. Example: a = -48, b = -2, c =
        ' 3 give -48 / -2 = 24, then 24 / 3 = 8, then 8 / -2 = -4.
        d = a / b / c / b

        Select Case d
            Case Is < -1
                st4 = d.ToString
            Case -1
                st4 = "-"
            Case 1
                st4 = ""
            Case Is > 1
                st4 = d.ToString
        End Select

        ' Letters follow, so a coefficient of 1 or -1 is written as an empty string or a bare
        ' minus.
        mkota0 = st4 & t0 & t1
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Builds (a·t0·t1)^ ÷ b·t0·t1 ÷ c·t0. The loop requires b·c to divide a² and the quotient to
    ''' stay under 100 in magnitude, and the answer is that quotient followed by t1.
    ''' </summary>
    Sub Siki75()
        syoki()
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d As Integer

        Dim t0, t1, t2 As String
        Dim st1, st2, st2p2, st3, st3p2, st4 As String
        Dim st5 As String = ""
        Dim st6 As String = ""
        Dim st7 As String = ""
        t0 = ""
        st1 = ""
        t1 = ""
        t2 = ""
        st2 = ""
        st2p2 = ""
        st3 = ""
        st3p2 = ""
        st4 = ""
        st7 = ""


        Select Case rnd.Next(0, 9)
            Case 0 To 7
                t0 = "x"
                t1 = "y"
                t2 = "z"
            Case 8
                t0 = "a"
                t1 = "b"
                t2 = "c"
        End Select

        ' Example: a = 6, b = -4, c = 3 give a² = 36 and b·c = -12, which divides 36 with quotient
        ' -3, so the loop stops.
        Do
            a = rnd.Next(1, 100)
            If rnd.Next(0, 2) < 1 Then
                a *= -1
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b *= -1
            End If
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c *= -1
            End If

        Loop Until ((a * a) Mod (b * c) = 0 And Math.Abs(a * a / b / c) < 100)


        Select Case a
            Case Is < -1
                st1 = "(" & a.ToString & t0 & t1 & ")^"
            Case -1
                st1 = "(-" & t0 & t1 & ")^"
            Case 1
                st1 = "(" & t0 & t1 & ")^"
            Case Is > 1
                st1 = "(" & a.ToString & t0 & t1 & ")^"
        End Select

        Select Case b
            Case Is < -1
                st2 = "(" & b.ToString & t0 & t1 & ")"
            Case -1
                st2 = "(-" & t0 & t1 & ")"
            Case 1
                st2 = t0 & t1
            Case Is > 1
                st2 = b.ToString & t0 & t1
        End Select


        Select Case c
            Case Is < -1
                st3 = "(" & c.ToString & t0 & ")"
            Case -1
                st3 = "(-" & t0 & ")"
            Case 1
                st3 = t0
            Case Is > 1
                st3 = c.ToString & t0
        End Select
        ' st7 writes the squared first factor as |a|×|a| before t0^ and t1^, dropping the numbers
        ' when |a| = 1. The sign of a vanishes because it is squared.
        st7 = Math.Abs(a).ToString & "×" & Math.Abs(a).ToString & "×" & t0 & "^" & t1 & "^"
        If Math.Abs(a) = 1 Then
            st7 = t0 & "^" & t1 & "^"
        End If

        Select Case b
            Case Is < -1
                st5 = "Í-#1/" & (-1 * b).ToString & t0 & t1 & "#Ì"
            Case -1
                st5 = "Í-#1/" & t0 & t1 & "#Ì"
            Case 1
                st5 = "#1/" & t0 & t1 & "#"
            Case Is > 1
                st5 = "#1/" & b.ToString & t0 & t1 & "#"
        End Select

        Select Case c
            Case Is < -1
                st6 = "Í-#1/" & (-1 * c).ToString & t0 & "#Ì"
            Case -1
                st6 = "Í-#1/" & t0 & "#Ì"
            Case 1
                st6 = "#1/" & t0 & "#"
            Case Is > 1
                st6 = "#1/" & c.ToString & t0 & "#"
        End Select

        ' The rewritten form starts from st7 rather than st1, followed by the two reciprocals in
        ' the same order as the divisors in monst0.
        If rnd.Next(0, 2) < 1 Then
            monst0 = st1 & "÷" & st2 & "÷" & st3
            stkota0 = st7 & "×" & st5 & "×" & st6
        Else
            monst0 = st1 & "÷" & st3 & "÷" & st2
            stkota0 = st7 & "×" & st6 & "×" & st5
        End If
        ' Exact because b·c divides a². With the example above, 36 / -4 = -9 and -9 / 3 = -3, so
        ' st4 becomes "-3".
        d = (a * a) / b / c

        Select Case d
            Case Is < -1
                st4 = d.ToString
            Case -1
                st4 = "-"
            Case 1
                st4 = ""
            Case Is > 1
                st4 = d.ToString
        End Select

        ' The answer keeps only t1 after the coefficient; t0 is not written.
        mkota0 = st4 & t1
        stkota1 = mkota0
        stkota2 = ""
    End Sub

End Class
