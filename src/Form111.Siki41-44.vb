' Generates random monomial-division exercises. Each Siki4x method draws a reduced divisor
' coefficient b/e and a reduced quotient coefficient c/f. It then derives the dividend coefficient
' a/d as their reduced product, so the division always comes out to c/f exactly. It writes the
' problem to monst0, a multiply-by-the-reciprocal step to stkota0, an expanded single-fraction
' step to stkota1 and the answer (built in mkota0) to stkota2, with fractions written as
' #numerator/denominator#. The four methods differ only in the letter parts: the ^ and ~ markers
' stand for two and three repeated factors in the expanded fraction, and a second letter (mhaite)
' appears in Siki43 and Siki44.
Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The dividend carries the letter with the ^ marker (two factors when expanded); the divisor
    ''' and the answer carry the letter once.
    ''' </summary>
    Sub Siki41()
        ' a/d is the dividend coefficient, b/e the divisor coefficient and c/f the quotient
        ' coefficient; memo_1, memo_2 and sai are scratch values for the three reduction loops.
        Dim a, b, c, d, e, f, memo_1, memo_2, sai, i As Integer
        Dim monsta, monstb, monstc, monstd As String
        Dim mbunbo, mbunsi, mhaite, haiteb, haitec, mbuns As String
        Dim stb, stc As String
        ' syoki runs before any shared member is assigned below, so those assignments are not
        ' undone by it; keep it first.
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        monsta = ""
        monstb = ""
        monstc = ""
        monstd = ""
        mbunbo = ""
        mbunsi = ""
        mhaite = ""
        haiteb = ""
        stb = ""
        stc = ""
        ' rnd.Next(0, 9) returns 0 to 8, so the x/y pair is chosen 8 times in 9 and the a/b pair
        ' once; mhaite is set here but only read in Siki43 and Siki44.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                monstc = "x"
                mhaite = "y"
            Case 8
                monstc = "a"
                mhaite = "b"
        End Select
        ' b is 1 to 9 and negated half the time, so it is never zero; e is always positive, so the
        ' divisor's sign lives only in b.
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        e = rnd.Next(1, 10)
        memo_1 = b
        memo_2 = e
        sai = 1
        ' Keeps the largest i up to 10 that divides both values; since |b| and e are at most 9,
        ' this is their gcd. VB's Mod takes the dividend's sign, so a negative memo_1 still gives
        ' 0 on an exact division. Example: b = -4 and e = 6 match at i = 1 and i = 2 but not
        ' above, so sai = 2.
        For i = 1 To 10
            If memo_1 Mod i = 0 And memo_2 Mod i = 0 Then
                sai = i
            End If
        Next
        ' sai divides both values exactly, so the floating-point "/" result converts back to
        ' Integer with no rounding; -4/6 becomes b = -2, e = 3.
        memo_1 = memo_1 / sai
        memo_2 = memo_2 / sai
        b = memo_1
        e = memo_2
        ' The quotient coefficient c/f is drawn and reduced the same way as b/e; it is the
        ' intended answer.
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = -1 * c
        f = rnd.Next(1, 10)
        memo_1 = c
        memo_2 = f
        sai = 1
        For i = 1 To 10
            If memo_1 Mod i = 0 And memo_2 Mod i = 0 Then
                sai = i
            End If
        Next
        memo_1 = memo_1 / sai
        memo_2 = memo_2 / sai
        c = memo_1
        f = memo_2
        ' The dividend is built as divisor × quotient, so dividing it back always gives c/f. The
        ' products can reach 81 in size, which is why this loop runs to 100. Example: b/e = -2/3
        ' and c/f = 3/4 give -6/12; the gcd of 6 leaves a = -1, d = 2.
        memo_1 = b * c
        memo_2 = e * f
        sai = 1
        For i = 1 To 100
            If memo_1 Mod i = 0 And memo_2 Mod i = 0 Then
                sai = i
            End If
        Next
        memo_1 = memo_1 / sai
        memo_2 = memo_2 / sai
        a = memo_1
        d = memo_2
        ' A whole-number dividend coefficient is written with ±1 as a bare sign. mbunbo is the
        ' expanded numerator (|a| times the letter twice). An empty mbunsi tells the stkota1
        ' branches that the dividend adds no denominator.
        If d = 1 Then
            Select Case a
                Case Is < -1
                    monsta = a.ToString + monstc + "^"
                    ' Uses -a, which is |a| here, because the sign of the expanded fraction is
                    ' decided separately from a*b below.
                    mbunbo = (-1 * a).ToString + "× " + monstc + "× " + monstc
                Case -1
                    monsta = "-" + monstc + "^"
                    mbunbo = monstc + "× " + monstc
                Case 1
                    monsta = monstc + "^"
                    mbunbo = monstc + "× " + monstc
                Case Is > 1
                    monsta = a.ToString + monstc + "^"
                    mbunbo = a.ToString + "× " + monstc + "× " + monstc
            End Select
            mbunsi = ""
        Else
            ' A fractional coefficient is written as #|a|/d# with any minus sign outside it;
            ' memo_2 still equals d at this point. mbunsi carries d into the expanded denominator.
            If a < 0 Then
                monsta = "-#" + System.Math.Abs(a).ToString + "/" + memo_2.ToString + "#" + monstc + "^"
                mbunbo = System.Math.Abs(a).ToString + "× " + monstc + "× " + monstc
                mbunsi = memo_2.ToString
                ' A coefficient of 1 is dropped from the expanded numerator, leaving only the
                ' letter factors.
                If Math.Abs(a) = 1 Then
                    mbunbo = monstc + "× " + monstc
                End If
            Else
                monsta = "#" + System.Math.Abs(a).ToString + "/" + memo_2.ToString + "#" + monstc + "^"
                mbunbo = System.Math.Abs(a).ToString + "× " + monstc + "× " + monstc
                mbunsi = memo_2.ToString
                If Math.Abs(a) = 1 Then
                    mbunbo = monstc + "× " + monstc
                End If
            End If
        End If
        ' monstb is the divisor as shown in the problem, and haiteb is its reciprocal for stkota0.
        ' stb is the factor the divisor adds to the expanded numerator (e, or empty when e = 1).
        ' stc is its factor in the expanded denominator (|b| times the letter). Negative divisors
        ' are wrapped in parentheses when whole and in the Í…Ì pair otherwise.
        If e = 1 Then
            Select Case b
                Case Is < -1
                    monstb = "(" + b.ToString + monstc + ")"
                    haiteb = "Í-#1/" + System.Math.Abs(b).ToString + monstc + "#Ì"
                    stb = ""
                    stc = System.Math.Abs(b).ToString + "× " + monstc
                Case -1
                    monstb = "(-" + monstc + ")"
                    haiteb = "Í-#1/" + monstc + "#Ì"
                    stb = ""
                    stc = monstc
                Case 1
                    monstb = monstc
                    haiteb = "#1/" + monstc + "#"
                    stb = ""
                    stc = monstc
                Case Is > 1
                    monstb = b.ToString + monstc
                    haiteb = "#1/" + System.Math.Abs(b).ToString + monstc + "#"
                    stb = ""
                    stc = System.Math.Abs(b).ToString + "× " + monstc
            End Select
        Else
            ' The reciprocal swaps e and |b|. Example: the divisor -2/3 x gives haiteb
            ' "Í-#3/2x#Ì", stb "3" and stc "2× x".
            If b < 0 Then
                monstb = "Í-#" + System.Math.Abs(b).ToString + "/" + e.ToString + "#" + monstc + "Ì"
                haiteb = "Í-#" + e.ToString + "/" + System.Math.Abs(b).ToString + monstc + "#Ì"
                stb = e.ToString
                stc = System.Math.Abs(b).ToString + "× " + monstc
                ' When |b| is 1, the 1 is dropped from both the reciprocal's denominator and the
                ' expanded denominator.
                If Math.Abs(b) = 1 Then
                    stc = monstc
                    haiteb = "Í-#" + e.ToString + "/" + monstc + "#Ì"
                End If
            Else
                monstb = "#" + System.Math.Abs(b).ToString + "/" + e.ToString + "#" + monstc
                haiteb = "#" + e.ToString + "/" + System.Math.Abs(b).ToString + monstc + "#"
                stb = e.ToString
                stc = System.Math.Abs(b).ToString + "× " + monstc
                If Math.Abs(b) = 1 Then
                    stc = monstc
                    haiteb = "#" + e.ToString + "/" + monstc + "#"
                End If
            End If
        End If
        ' The problem text is always dividend ÷ divisor, using the strings built above.
        monst0 = monsta + "÷" + monstb
        Select Case c
            Case Is < -1
                mkota0 = c.ToString + monstc
            Case -1
                mkota0 = "-" + monstc
            Case 1
                mkota0 = monstc
            Case Is > 1
                mkota0 = c.ToString + monstc
        End Select
        ' The answer is c/f followed by the letter once. ±1 is written as a bare sign; a fraction
        ' becomes #|c|/f# with any minus sign outside it.
        If f = 1 Then
            Select Case c
                Case Is < -1
                    mkota0 = c.ToString + monstc
                Case -1
                    mkota0 = "-" + monstc
                Case 1
                    mkota0 = monstc
                Case Is > 1
                    mkota0 = c.ToString + monstc
            End Select
        Else
            If c < 0 Then
                mkota0 = "-#" + System.Math.Abs(c).ToString + "/" + f.ToString + "#" + monstc
            Else
                mkota0 = "#" + System.Math.Abs(c).ToString + "/" + f.ToString + "#" + monstc
            End If
        End If
        ' The first step rewrites the problem as the dividend times the divisor's reciprocal.
        stkota0 = monsta + "×" + haiteb
        ' a has the sign of b*c, so a*b < 0 exactly when c < 0, that is, when the answer is
        ' negative. The four inner branches test whether stb and mbunsi are empty, so no stray "×
        ' " appears.
        If a * b < 0 Then
            If stb = "" Then
                If mbunsi = "" Then
                    ' Example: a/d = -1/2 with b/e = -2/3 gives mbunbo "x× x", mbunsi "2", stb
                    ' "3", stc "2× x" and a*b = 2, so the else side produces "#x× x× 3/2× 2× x#".
                    stkota1 = "-#" + mbunbo + "/" + stc + "#"
                Else
                    stkota1 = "-#" + mbunbo + "/" + mbunsi + "× " + stc + "#"
                End If
            Else
                If mbunsi = "" Then
                    stkota1 = "-#" + mbunbo + "× " + stb + "/" + stc + "#"
                Else
                    stkota1 = "-#" + mbunbo + "× " + stb + "/" + mbunsi + "× " + stc + "#"
                End If
            End If
        Else
            If stb = "" Then
                If mbunsi = "" Then
                    stkota1 = "#" + mbunbo + "/" + stc + "#"
                Else
                    stkota1 = "#" + mbunbo + "/" + mbunsi + "× " + stc + "#"
                End If
            Else
                If mbunsi = "" Then
                    stkota1 = "#" + mbunbo + "× " + stb + "/" + stc + "#"
                Else
                    stkota1 = "#" + mbunbo + "× " + stb + "/" + mbunsi + "× " + stc + "#"
                End If
            End If
        End If
        ' The last step is the answer itself.
        stkota2 = mkota0
    End Sub
    ''' <summary>
    ''' Same construction as Siki41, except the dividend carries the ~ marker (three factors when
    ''' expanded) and the answer carries the ^ marker.
    ''' </summary>
    Sub Siki42()
        Dim a, b, c, d, e, f, memo_1, memo_2, sai, i As Integer
        Dim monsta, monstb, monstc, monstd As String
        Dim mbunbo, mbunsi, mhaite, haiteb, haitec, mbuns As String
        Dim stb, stc As String
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        monsta = ""
        monstb = ""
        monstc = ""
        monstd = ""
        mbunbo = ""
        mbunsi = ""
        mhaite = ""
        haiteb = ""
        stb = ""
        stc = ""
        ' Chooses x/y 8 times in 9 and a/b once; only monstc is used in this method.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                monstc = "x"
                mhaite = "y"
            Case 8
                monstc = "a"
                mhaite = "b"
        End Select
        ' The divisor coefficient is nonzero and reduced by the gcd loop below, as in Siki41.
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        e = rnd.Next(1, 10)
        memo_1 = b
        memo_2 = e
        sai = 1
        For i = 1 To 10
            If memo_1 Mod i = 0 And memo_2 Mod i = 0 Then
                sai = i
            End If
        Next
        memo_1 = memo_1 / sai
        memo_2 = memo_2 / sai
        b = memo_1
        e = memo_2
        ' The quotient coefficient c/f, reduced the same way, is the answer this method aims for.
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = -1 * c
        f = rnd.Next(1, 10)
        memo_1 = c
        memo_2 = f
        sai = 1
        For i = 1 To 10
            If memo_1 Mod i = 0 And memo_2 Mod i = 0 Then
                sai = i
            End If
        Next
        memo_1 = memo_1 / sai
        memo_2 = memo_2 / sai
        c = memo_1
        f = memo_2
        ' The dividend coefficient is the product b*c over e*f, reduced by a gcd search up to 100
        ' because either product can reach 81.
        memo_1 = b * c
        memo_2 = e * f
        sai = 1
        For i = 1 To 100
            If memo_1 Mod i = 0 And memo_2 Mod i = 0 Then
                sai = i
            End If
        Next
        memo_1 = memo_1 / sai
        memo_2 = memo_2 / sai
        a = memo_1
        d = memo_2
        ' The expanded numerator repeats the letter three times to match the ~ marker; ±1 keeps
        ' only the letters.
        If d = 1 Then
            Select Case a
                Case Is < -1
                    monsta = a.ToString + monstc + "~"
                    mbunbo = (-1 * a).ToString + "× " + monstc + "× " + monstc + "× " + monstc
                Case -1
                    monsta = "-" + monstc + "~"
                    mbunbo = monstc + "× " + monstc + "× " + monstc
                Case 1
                    monsta = monstc + "~"
                    mbunbo = monstc + "× " + monstc + "× " + monstc
                Case Is > 1
                    monsta = a.ToString + monstc + "~"
                    mbunbo = a.ToString + "× " + monstc + "× " + monstc + "× " + monstc
            End Select
            mbunsi = ""
        Else
            ' A fractional dividend passes its denominator d to mbunsi, and the sign is written in
            ' front of the # markup.
            If a < 0 Then
                monsta = "-#" + System.Math.Abs(a).ToString + "/" + memo_2.ToString + "#" + monstc + "~"
                mbunbo = System.Math.Abs(a).ToString + "× " + monstc + "× " + monstc + "× " + monstc
                mbunsi = memo_2.ToString
                If Math.Abs(a) = 1 Then
                    mbunbo = monstc + "× " + monstc + "× " + monstc
                End If
            Else
                monsta = "#" + System.Math.Abs(a).ToString + "/" + memo_2.ToString + "#" + monstc + "~"
                mbunbo = System.Math.Abs(a).ToString + "× " + monstc + "× " + monstc + "× " + monstc
                mbunsi = memo_2.ToString
                If Math.Abs(a) = 1 Then
                    mbunbo = monstc + "× " + monstc + "× " + monstc
                End If
            End If
        End If
        ' The divisor strings are built exactly as in Siki41, since the divisor still has the
        ' letter once.
        If e = 1 Then
            Select Case b
                Case Is < -1
                    monstb = "(" + b.ToString + monstc + ")"
                    haiteb = "Í-#1/" + System.Math.Abs(b).ToString + monstc + "#Ì"
                    stb = ""
                    stc = System.Math.Abs(b).ToString + "× " + monstc
                Case -1
                    monstb = "(-" + monstc + ")"
                    haiteb = "Í-#1/" + monstc + "#Ì"
                    stb = ""
                    stc = monstc
                Case 1
                    monstb = monstc
                    haiteb = "#1/" + monstc + "#"
                    stb = ""
                    stc = monstc
                Case Is > 1
                    monstb = b.ToString + monstc
                    haiteb = "#1/" + System.Math.Abs(b).ToString + monstc + "#"
                    stb = ""
                    stc = System.Math.Abs(b).ToString + "× " + monstc
            End Select
        Else
            ' For a negative fraction, the shown divisor and its reciprocal are both wrapped in
            ' Í…Ì, and stb takes e.
            If b < 0 Then
                monstb = "Í-#" + System.Math.Abs(b).ToString + "/" + e.ToString + "#" + monstc + "Ì"
                haiteb = "Í-#" + e.ToString + "/" + System.Math.Abs(b).ToString + monstc + "#Ì"
                stb = e.ToString
                stc = System.Math.Abs(b).ToString + "× " + monstc
                If Math.Abs(b) = 1 Then
                    stc = monstc
                    haiteb = "Í-#" + e.ToString + "/" + monstc + "#Ì"
                End If
            Else
                monstb = "#" + System.Math.Abs(b).ToString + "/" + e.ToString + "#" + monstc
                haiteb = "#" + e.ToString + "/" + System.Math.Abs(b).ToString + monstc + "#"
                stb = e.ToString
                stc = System.Math.Abs(b).ToString + "× " + monstc
                If Math.Abs(b) = 1 Then
                    stc = monstc
                    haiteb = "#" + e.ToString + "/" + monstc + "#"
                End If
            End If
        End If
        ' The problem text is dividend ÷ divisor.
        monst0 = monsta + "÷" + monstb
        ' The answer carries the ^ marker because three factors divided by one leaves two.
        ' Example: c/f = -5/2 gives "-#5/2#x^".
        If f = 1 Then
            Select Case c
                Case Is < -1
                    mkota0 = c.ToString + monstc + "^"
                Case -1
                    mkota0 = "-" + monstc + "^"
                Case 1
                    mkota0 = monstc + "^"
                Case Is > 1
                    mkota0 = c.ToString + monstc + "^"
            End Select
        Else
            If c < 0 Then
                mkota0 = "-#" + System.Math.Abs(c).ToString + "/" + f.ToString + "#" + monstc + "^"
            Else
                mkota0 = "#" + System.Math.Abs(c).ToString + "/" + f.ToString + "#" + monstc + "^"
            End If
        End If
        ' Multiply-by-reciprocal step, as in Siki41.
        stkota0 = monsta + "×" + haiteb
        ' Negative exactly when c < 0; the emptiness of stb and mbunsi picks which factors appear
        ' in the single fraction.
        If a * b < 0 Then
            If stb = "" Then
                If mbunsi = "" Then
                    stkota1 = "-#" + mbunbo + "/" + stc + "#"
                Else
                    stkota1 = "-#" + mbunbo + "/" + mbunsi + "× " + stc + "#"
                End If
            Else
                If mbunsi = "" Then
                    stkota1 = "-#" + mbunbo + "× " + stb + "/" + stc + "#"
                Else
                    stkota1 = "-#" + mbunbo + "× " + stb + "/" + mbunsi + "× " + stc + "#"
                End If
            End If
        Else
            If stb = "" Then
                If mbunsi = "" Then
                    stkota1 = "#" + mbunbo + "/" + stc + "#"
                Else
                    stkota1 = "#" + mbunbo + "/" + mbunsi + "× " + stc + "#"
                End If
            Else
                If mbunsi = "" Then
                    stkota1 = "#" + mbunbo + "× " + stb + "/" + stc + "#"
                Else
                    stkota1 = "#" + mbunbo + "× " + stb + "/" + mbunsi + "× " + stc + "#"
                End If
            End If
        End If
        ' The answer string becomes the final step.
        stkota2 = mkota0
    End Sub
    ''' <summary>
    ''' Both the dividend and the divisor contain monstc and mhaite once each (e.g. x and y), so the
    ''' letters cancel and the answer is a plain number.
    ''' </summary>
    Sub Siki43()
        Dim a, b, c, d, e, f, memo_1, memo_2, sai, i As Integer
        Dim monsta, monstb, monstc, monstd As String
        Dim mbunbo, mbunsi, mhaite, haiteb, haitec, mbuns As String
        Dim stb, stc As String
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        monsta = ""
        monstb = ""
        monstc = ""
        monstd = ""
        mbunbo = ""
        mbunsi = ""
        mhaite = ""
        haiteb = ""
        stb = ""
        stc = ""
        ' The letter pair is chosen with the same 8-in-9 odds; both letters are used here.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                monstc = "x"
                mhaite = "y"
            Case 8
                monstc = "a"
                mhaite = "b"
        End Select
        ' b/e is drawn and reduced as in the other methods, giving a nonzero numerator and a
        ' positive denominator.
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        e = rnd.Next(1, 10)
        memo_1 = b
        memo_2 = e
        sai = 1
        For i = 1 To 10
            If memo_1 Mod i = 0 And memo_2 Mod i = 0 Then
                sai = i
            End If
        Next
        memo_1 = memo_1 / sai
        memo_2 = memo_2 / sai
        b = memo_1
        e = memo_2
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = -1 * c
        f = rnd.Next(1, 10)
        memo_1 = c
        memo_2 = f
        sai = 1
        For i = 1 To 10
            If memo_1 Mod i = 0 And memo_2 Mod i = 0 Then
                sai = i
            End If
        Next
        memo_1 = memo_1 / sai
        memo_2 = memo_2 / sai
        c = memo_1
        f = memo_2
        ' The dividend coefficient is the reduced product, so the answer is exactly c/f.
        memo_1 = b * c
        memo_2 = e * f
        sai = 1
        For i = 1 To 100
            If memo_1 Mod i = 0 And memo_2 Mod i = 0 Then
                sai = i
            End If
        Next
        memo_1 = memo_1 / sai
        memo_2 = memo_2 / sai
        a = memo_1
        d = memo_2
        ' The coefficient is followed by both letters; the expanded numerator lists each letter
        ' once.
        If d = 1 Then
            Select Case a
                Case Is < -1
                    monsta = a.ToString + monstc + mhaite
                    mbunbo = (-1 * a).ToString + "× " + monstc + "× " + mhaite
                Case -1
                    monsta = "-" + monstc + mhaite
                    mbunbo = monstc + "× " + mhaite
                Case 1
                    monsta = monstc + mhaite
                    mbunbo = monstc + "× " + mhaite
                Case Is > 1
                    monsta = a.ToString + monstc + mhaite
                    mbunbo = a.ToString + "× " + monstc + "× " + mhaite
            End Select
            mbunsi = ""
        Else
            ' A fractional coefficient goes to #|a|/d# with d copied to mbunsi; a coefficient of 1
            ' leaves only the two letter factors in mbunbo.
            If a < 0 Then
                monsta = "-#" + System.Math.Abs(a).ToString + "/" + memo_2.ToString + "#" + monstc + mhaite
                mbunbo = System.Math.Abs(a).ToString + "× " + monstc + "× " + mhaite
                mbunsi = memo_2.ToString
                If Math.Abs(a) = 1 Then
                    mbunbo = monstc + "× " + mhaite
                End If
            Else
                monsta = "#" + System.Math.Abs(a).ToString + "/" + memo_2.ToString + "#" + monstc + mhaite
                mbunbo = System.Math.Abs(a).ToString + "× " + monstc + "× " + mhaite
                mbunsi = memo_2.ToString
                If Math.Abs(a) = 1 Then
                    mbunbo = monstc + "× " + mhaite
                End If
            End If
        End If
        ' The divisor's strings include both letters, and stc lists |b| and both letters as
        ' separate factors.
        If e = 1 Then
            Select Case b
                Case Is < -1
                    monstb = "(" + b.ToString + monstc + mhaite + ")"
                    haiteb = "Í-#1/" + System.Math.Abs(b).ToString + monstc + mhaite + "#Ì"
                    stb = ""
                    stc = System.Math.Abs(b).ToString + "× " + monstc + "× " + mhaite
                Case -1
                    monstb = "(-" + monstc + mhaite + ")"
                    haiteb = "Í-#1/" + monstc + mhaite + "#Ì"
                    stb = ""
                    stc = monstc + "× " + mhaite
                Case 1
                    monstb = monstc + mhaite
                    haiteb = "#1/" + monstc + mhaite + "#"
                    stb = ""
                    stc = monstc + "× " + mhaite
                Case Is > 1
                    monstb = b.ToString + monstc + mhaite
                    haiteb = "#1/" + System.Math.Abs(b).ToString + monstc + mhaite + "#"
                    stb = ""
                    stc = System.Math.Abs(b).ToString + "× " + monstc + "× " + mhaite
            End Select
        Else
            ' For a negative fraction, the divisor and its reciprocal use the Í…Ì pair, and stb
            ' carries e into the numerator.
            If b < 0 Then
                monstb = "Í-#" + System.Math.Abs(b).ToString + "/" + e.ToString + "#" + monstc + mhaite + "Ì"
                haiteb = "Í-#" + e.ToString + "/" + System.Math.Abs(b).ToString + monstc + mhaite + "#Ì"
                stb = e.ToString
                stc = System.Math.Abs(b).ToString + "× " + monstc + "× " + mhaite
                If Math.Abs(b) = 1 Then
                    stc = monstc + "× " + mhaite
                    haiteb = "Í-#" + e.ToString + "/" + monstc + mhaite + "#Ì"
                End If
            Else
                monstb = "#" + System.Math.Abs(b).ToString + "/" + e.ToString + "#" + monstc + mhaite
                haiteb = "#" + e.ToString + "/" + System.Math.Abs(b).ToString + monstc + mhaite + "#"
                stb = e.ToString
                stc = System.Math.Abs(b).ToString + "× " + monstc + "× " + mhaite
                If Math.Abs(b) = 1 Then
                    stc = monstc + "× " + mhaite
                    haiteb = "#" + e.ToString + "/" + monstc + mhaite + "#"
                End If
            End If
        End If
        ' Problem text.
        monst0 = monsta + "÷" + monstb
        ' Without a letter, a whole answer is written as the number itself, including ±1. Example:
        ' c = -1 gives "-1", not a bare minus sign.
        If f = 1 Then
            mkota0 = c.ToString
        Else
            ' A fractional answer is written as #|c|/f# with the minus sign in front.
            If c < 0 Then
                mkota0 = "-#" + System.Math.Abs(c).ToString + "/" + f.ToString + "#"
            Else
                mkota0 = "#" + System.Math.Abs(c).ToString + "/" + f.ToString + "#"
            End If
        End If
        stkota0 = monsta + "×" + haiteb
        ' Same sign rule and four-way choice as the other methods. Example: a/d = 6/1 with b/e =
        ' 3/1 gives "#6× x× y/3× x× y#".
        If a * b < 0 Then
            If stb = "" Then
                If mbunsi = "" Then
                    stkota1 = "-#" + mbunbo + "/" + stc + "#"
                Else
                    stkota1 = "-#" + mbunbo + "/" + mbunsi + "× " + stc + "#"
                End If
            Else
                If mbunsi = "" Then
                    stkota1 = "-#" + mbunbo + "× " + stb + "/" + stc + "#"
                Else
                    stkota1 = "-#" + mbunbo + "× " + stb + "/" + mbunsi + "× " + stc + "#"
                End If
            End If
        Else
            If stb = "" Then
                If mbunsi = "" Then
                    stkota1 = "#" + mbunbo + "/" + stc + "#"
                Else
                    stkota1 = "#" + mbunbo + "/" + mbunsi + "× " + stc + "#"
                End If
            Else
                If mbunsi = "" Then
                    stkota1 = "#" + mbunbo + "× " + stb + "/" + stc + "#"
                Else
                    stkota1 = "#" + mbunbo + "× " + stb + "/" + mbunsi + "× " + stc + "#"
                End If
            End If
        End If
        ' The number from mkota0 is the final step.
        stkota2 = mkota0
    End Sub
    ''' <summary>
    ''' The dividend has monstc with the ^ marker followed by mhaite, the divisor has monstc and
    ''' mhaite once each, and the answer keeps monstc once.
    ''' </summary>
    Sub Siki44()
        Dim a, b, c, d, e, f, memo_1, memo_2, sai, i As Integer
        Dim monsta, monstb, monstc, monstd As String
        Dim mbunbo, mbunsi, mhaite, haiteb, haitec, mbuns As String
        Dim stb, stc As String
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        monsta = ""
        monstb = ""
        monstc = ""
        monstd = ""
        ' In this method, haitec and mbuns take the roles that stb and mbunsi have in the other
        ' three.
        mbunbo = ""
        mbuns = ""
        mhaite = ""
        haiteb = ""
        haitec = ""
        stc = ""
        ' Both letters are used, with x/y chosen 8 times in 9.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                monstc = "x"
                mhaite = "y"
            Case 8
                monstc = "a"
                mhaite = "b"
        End Select
        ' b/e and then c/f are drawn and reduced by the gcd loops, as in Siki41.
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        e = rnd.Next(1, 10)
        memo_1 = b
        memo_2 = e
        sai = 1
        For i = 1 To 10
            If memo_1 Mod i = 0 And memo_2 Mod i = 0 Then
                sai = i
            End If
        Next
        memo_1 = memo_1 / sai
        memo_2 = memo_2 / sai
        b = memo_1
        e = memo_2
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = -1 * c
        f = rnd.Next(1, 10)
        memo_1 = c
        memo_2 = f
        sai = 1
        For i = 1 To 10
            If memo_1 Mod i = 0 And memo_2 Mod i = 0 Then
                sai = i
            End If
        Next
        memo_1 = memo_1 / sai
        memo_2 = memo_2 / sai
        c = memo_1
        f = memo_2
        ' a/d = b*c/(e*f) in lowest terms, so dividend ÷ divisor is always c/f.
        memo_1 = b * c
        memo_2 = e * f
        sai = 1
        For i = 1 To 100
            If memo_1 Mod i = 0 And memo_2 Mod i = 0 Then
                sai = i
            End If
        Next
        memo_1 = memo_1 / sai
        memo_2 = memo_2 / sai
        a = memo_1
        d = memo_2
        ' The expanded numerator lists monstc twice and mhaite once, matching the ^ marker before
        ' mhaite.
        If d = 1 Then
            Select Case a
                Case Is < -1
                    monsta = a.ToString + monstc + "^" + mhaite
                    mbunbo = (-1 * a).ToString + "× " + monstc + "× " + monstc + "× " + mhaite
                Case -1
                    monsta = "-" + monstc + "^" + mhaite
                    mbunbo = monstc + "× " + monstc + "× " + mhaite
                Case 1
                    monsta = monstc + "^" + mhaite
                    mbunbo = monstc + "× " + monstc + "× " + mhaite
                Case Is > 1
                    monsta = a.ToString + monstc + "^" + mhaite
                    mbunbo = a.ToString + "× " + monstc + "× " + monstc + "× " + mhaite
            End Select
            mbuns = ""
        Else
            ' mbuns receives d for a fractional dividend and is set empty for a whole one; the
            ' stkota1 branches test it.
            If a < 0 Then
                monsta = "-#" + System.Math.Abs(a).ToString + "/" + memo_2.ToString + "#" + monstc + "^" + mhaite
                mbunbo = System.Math.Abs(a).ToString + "× " + monstc + "× " + monstc + "× " + mhaite
                mbuns = memo_2.ToString
                If Math.Abs(a) = 1 Then
                    mbunbo = monstc + "× " + monstc + "× " + mhaite
                End If
            Else
                monsta = "#" + System.Math.Abs(a).ToString + "/" + memo_2.ToString + "#" + monstc + "^" + mhaite
                mbunbo = System.Math.Abs(a).ToString + "× " + monstc + "× " + monstc + "× " + mhaite
                mbuns = memo_2.ToString
                If Math.Abs(a) = 1 Then
                    mbunbo = monstc + "× " + monstc + "× " + mhaite
                End If
            End If
        End If
        ' haitec is empty when e = 1, which keeps the "× e" factor out of the expanded numerator.
        If e = 1 Then
            Select Case b
                Case Is < -1
                    monstb = "(" + b.ToString + monstc + mhaite + ")"
                    haiteb = "Í-#1/" + System.Math.Abs(b).ToString + monstc + mhaite + "#Ì"
                    haitec = ""
                    stc = System.Math.Abs(b).ToString + "× " + monstc + "× " + mhaite
                Case -1
                    monstb = "(-" + monstc + mhaite + ")"
                    haiteb = "Í-#1/" + monstc + mhaite + "#Ì"
                    haitec = ""
                    stc = monstc + "× " + mhaite
                Case 1
                    monstb = monstc + mhaite
                    haiteb = "#1/" + monstc + mhaite + "#"
                    haitec = ""
                    stc = monstc + "× " + mhaite
                Case Is > 1
                    monstb = b.ToString + monstc + mhaite
                    haiteb = "#1/" + System.Math.Abs(b).ToString + monstc + mhaite + "#"
                    haitec = ""
                    stc = System.Math.Abs(b).ToString + "× " + monstc + "× " + mhaite
            End Select
        Else
            ' A fractional divisor sets haitec to e; a coefficient of 1 drops out of stc and the
            ' reciprocal, leaving only the letters.
            If b < 0 Then
                monstb = "Í-#" + System.Math.Abs(b).ToString + "/" + e.ToString + "#" + monstc + mhaite + "Ì"
                haiteb = "Í-#" + e.ToString + "/" + System.Math.Abs(b).ToString + monstc + mhaite + "#Ì"
                haitec = e.ToString
                stc = System.Math.Abs(b).ToString + "× " + monstc + "× " + mhaite
                If Math.Abs(b) = 1 Then
                    stc = monstc + "× " + mhaite
                    haiteb = "Í-#" + e.ToString + "/" + monstc + mhaite + "#Ì"
                End If
            Else
                monstb = "#" + System.Math.Abs(b).ToString + "/" + e.ToString + "#" + monstc + mhaite
                haiteb = "#" + e.ToString + "/" + System.Math.Abs(b).ToString + monstc + mhaite + "#"
                haitec = e.ToString
                stc = System.Math.Abs(b).ToString + "× " + monstc + "× " + mhaite
                If Math.Abs(b) = 1 Then
                    stc = monstc + "× " + mhaite
                    haiteb = "#" + e.ToString + "/" + monstc + mhaite + "#"
                End If
            End If
        End If
        ' Problem text.
        monst0 = monsta + "÷" + monstb
        ' One monstc remains after cancelling, so the answer keeps that letter, with ±1 written as
        ' a bare sign.
        If f = 1 Then
            Select Case c
                Case Is < -1
                    mkota0 = c.ToString + monstc
                Case -1
                    mkota0 = "-" + monstc
                Case 1
                    mkota0 = monstc
                Case Is > 1
                    mkota0 = c.ToString + monstc
            End Select
        Else
            If c < 0 Then
                mkota0 = "-#" + System.Math.Abs(c).ToString + "/" + f.ToString + "#" + monstc
            Else
                mkota0 = "#" + System.Math.Abs(c).ToString + "/" + f.ToString + "#" + monstc
            End If
        End If
        ' Multiply-by-reciprocal step.
        stkota0 = monsta + "×" + haiteb
        ' Negative exactly when c < 0; haitec and mbuns decide whether e and d appear in the
        ' single fraction.
        If a * b < 0 Then
            If haitec = "" Then
                If mbuns = "" Then
                    stkota1 = "-#" + mbunbo + "/" + stc + "#"
                Else
                    stkota1 = "-#" + mbunbo + "/" + mbuns + "× " + stc + "#"
                End If
            Else
                If mbuns = "" Then
                    stkota1 = "-#" + mbunbo + "× " + haitec + "/" + stc + "#"
                Else
                    stkota1 = "-#" + mbunbo + "× " + haitec + "/" + mbuns + "× " + stc + "#"
                End If
            End If
        Else
            If haitec = "" Then
                If mbuns = "" Then
                    stkota1 = "#" + mbunbo + "/" + stc + "#"
                Else
                    stkota1 = "#" + mbunbo + "/" + mbuns + "× " + stc + "#"
                End If
            Else
                If mbuns = "" Then
                    stkota1 = "#" + mbunbo + "× " + haitec + "/" + stc + "#"
                Else
                    stkota1 = "#" + mbunbo + "× " + haitec + "/" + mbuns + "× " + stc + "#"
                End If
            End If
        End If
        ' mkota0 is the final answer.
        stkota2 = mkota0
    End Sub
End Class
