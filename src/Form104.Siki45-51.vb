' Generates randomized exercises on multiplying and dividing monomials. Each SikiNN routine calls
' syoki, picks letters and signed integer coefficients from rnd, and writes strings into the
' form's fields: monst0 gets the expression to work, mkota0 the simplified result, and stkota0 to
' stkota2 the worked forms. Problems are built backward from chosen coefficients, so the result is
' known exactly. Retry loops keep coefficient products below 100 in magnitude. Siki45 rewrites a
' division as multiplication by a reciprocal and fills all three worked fields; Siki46 to Siki51
' copy the result into stkota1 and empty stkota2.
Partial Public Class Form104
    Inherits Form



    ''' <summary>
    ''' Builds (p/q) x y^2 ÷ (b/e) x y with result (c/f) y, where p/q is the reduced product of the
    ''' reduced fractions b/e and c/f, so the division is exact by construction.
    ''' </summary>
    Public Sub Siki45()

        ' Every routine here starts with the same three steps: syoki, miti(1) = 1, and the
        ' instruction text in monst(0).
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        ' a/d, b/e and c/f are the three fractions, with the sign in the numerator and a positive
        ' denominator; h, i and j are scratch values reused by the three gcd reductions.
        Dim a, b, c, d, e, f, h, i, j As Integer
        Dim wB, wF, wJ As String
        wB = ""
        wF = ""
        wJ = ""
        Dim wA As String
        Dim wC, wD, wE As String
        wA = ""
        wC = ""
        wD = ""
        wE = ""
        Dim wG As String
        wG = ""
        Dim wH As String
        wH = ""


        ' rnd.Next(0, 9) yields 0 to 8, so the x, y letters come up 8 times in 9 and a, b only
        ' when extent is 8. The two branches cover every value, so wF and wJ are never left empty.
        Dim extent As Integer = rnd.Next(0, 4 + 5)
        If (0 <= extent And extent <= 7) Then

            wF = "x"
            wJ = "y"
        ElseIf (extent = 8) Then
            wF = "a"
            wJ = "b"

        End If

        ' b is drawn from -9..9 excluding 0, with a random sign; e stays in 1..9 so each
        ' fraction's sign lives only in its numerator.
        b = rnd.Next(1, 10)
        If (rnd.Next(0, 2) < 1) Then
            b = -1 * b
        End If
        e = rnd.Next(1, 10)

        'B/E

        h = b
        i = e
        j = 1
        ' Keeps the largest x up to 10 that divides both h and i. Since |h| and i are at most 9,
        ' that x is their gcd. VB Mod gives 0 for a negative h exactly when it is divisible, so
        ' the sign does not disturb the test. Example b = -6, e = 4: j ends at 2, giving -3/2.
        For x = 1 To 10
            If (h Mod x = 0 And i Mod x = 0) Then
                j = x
            End If
        Next
        ' j divides both values, so the quotient is whole and assigning it back to Integer loses
        ' nothing.
        h = h / j
        i = i / j

        b = h
        e = i


        ' c/f is drawn and reduced the same way and becomes the result's coefficient.
        c = rnd.Next(1, 10)
        If (rnd.Next(0, 2) < 1) Then
            c = -1 * c
        End If
        f = rnd.Next(1, 10)

        'C/F

        h = c
        i = f
        j = 1
        For x = 1 To 10
            If (h Mod x = 0 And i Mod x = 0) Then
                j = x
            End If
        Next
        h = h / j
        i = i / j

        c = h
        f = i


        'B/E×C/F

        h = b * c
        i = e * f
        j = 1
        ' The product's numerator and denominator are each at most 81 in magnitude, so scanning to
        ' 100 reaches every common factor. Example -3/2 × 2/3: h = -6, i = 6, j = 6, giving a =
        ' -1, d = 1.
        For x = 1 To 100
            If (h Mod x = 0 And i Mod x = 0) Then
                j = x
            End If
        Next
        h = h / j
        i = i / j

        a = h
        d = i

        ' When the product reduces to an integer, wB shows it with no fraction and shows ±1 by its
        ' sign alone. wE stays empty to tell the stkota1 builder that there is no dividend
        ' denominator.
        If (d = 1) Then


            Select Case a
                Case Is < -1
                    wB = a.ToString() & wF & wJ & "^"
                    ' wH spells out the numerator's factors for the worked step: the coefficient's
                    ' magnitude, the first letter, and the second letter twice to match the "^" in
                    ' wB. The sign is applied once, later, from a*b.
                    wH = (-a).ToString() & "× " & wF & "× " & wJ & "× " & wJ
                Case -1
                    wB = "-" & wF & wJ & "^"
                    wH = wF & "× " & wJ & "× " & wJ
                Case 1
                    wB = wF & wJ & "^"
                    wH = wF & "× " & wJ & "× " & wJ
                Case Is > 1
                    wB = a.ToString() & wF & wJ & "^"
                    wH = a.ToString() & "× " & wF & "× " & wJ & "× " & wJ
            End Select
            wE = ""
        Else

            ' For a true fraction, "#num/den#" wraps the coefficient and a negative value puts "-"
            ' outside it. i equals d here because d was copied from i after the reduction. wE
            ' carries the denominator so it can move under the bar in stkota1.
            If (a < 0) Then
                wB = "-#" & Math.Abs(a).ToString() & "/" & i.ToString() & "#" & wF & wJ & "^"
                wH = Math.Abs(a).ToString() & "× " & wF & "× " & wJ & "× " & wJ
                wE = i.ToString()
                ' A magnitude of 1 is left out of the factor list, keeping only the letters.
                If (Math.Abs(a) = 1) Then
                    wH = wF & "× " & wJ & "× " & wJ
                End If
            Else
                wB = "#" & Math.Abs(a).ToString() & "/" & i.ToString() & "#" & wF & wJ & "^"
                wH = Math.Abs(a).ToString() & "× " & wF & "× " & wJ & "× " & wJ
                wE = i.ToString()
                If (Math.Abs(a) = 1) Then
                    wH = wF & "× " & wJ & "× " & wJ
                End If
            End If


        End If

        ' wA is the divisor as printed in the problem and wG is its reciprocal for the
        ' multiplication step. wC holds the divisor's denominator (empty when e is 1), and wD
        ' holds the divisor's factors that end up under the bar.
        If (e = 1) Then

            Select Case b
                Case Is < -1
                    ' Negative integer divisors are parenthesised in wA; their reciprocal in wG is
                    ' wrapped in the Í and Ì pair, as the negative fractions below are.
                    wA = "(" & b.ToString() & wF & wJ & ")"
                    wG = "Í-#1/" & Math.Abs(b).ToString() & wF & wJ & "#Ì"
                    wC = ""
                    wD = Math.Abs(b).ToString() & "× " & wF & "× " & wJ
                Case -1
                    wA = "(-" & wF & wJ & ")"
                    wG = "Í-#1/" & wF & wJ & "#Ì"
                    wC = ""
                    wD = wF & "× " & wJ
                Case 1
                    wA = wF & wJ
                    wG = "#1/" & wF & wJ & "#"
                    wC = ""
                    wD = wF & "× " & wJ
                Case Is > 1
                    wA = b.ToString() & wF & wJ
                    wG = "#1/" & Math.Abs(b).ToString() & wF & wJ & "#"
                    wC = ""
                    wD = Math.Abs(b).ToString() & "× " & wF & "× " & wJ
            End Select
        Else

            If (b < 0) Then
                ' The reciprocal swaps e and |b|. Example b = -3, e = 2 with x, y: wA =
                ' Í-#3/2#xyÌ, wG = Í-#2/3xy#Ì, wC = 2 and wD = 3× x× y.
                wA = "Í-#" & Math.Abs(b).ToString() & "/" & e.ToString() & "#" & wF & wJ & "Ì"
                wG = "Í-#" & e.ToString() & "/" & Math.Abs(b).ToString() & wF & wJ & "#Ì"
                wC = e.ToString()
                wD = Math.Abs(b).ToString() & "× " & wF & "× " & wJ
                ' When |b| is 1, the 1 is dropped from both wD and the reciprocal's denominator.
                If (Math.Abs(b) = 1) Then
                    wD = wF & "× " & wJ
                    wG = "Í-#" & e.ToString() & "/" & wF & wJ & "#Ì"
                End If
            Else
                wA = "#" & Math.Abs(b).ToString() & "/" & e.ToString() & "#" & wF & wJ
                wG = "#" & e.ToString() & "/" & Math.Abs(b).ToString() & wF & wJ & "#"
                wC = e.ToString()
                wD = Math.Abs(b).ToString() & "× " & wF & "× " & wJ
                If (Math.Abs(b) = 1) Then
                    wD = wF & "× " & wJ
                    wG = "#" & e.ToString() & "/" & wF & wJ & "#"
                End If
            End If
        End If

        ' The problem is dividend ÷ divisor. x y^2 over x y leaves one y, so the result is c/f
        ' times the second letter only.
        monst0 = wB & "÷" & wA
        ' Over a denominator of 1, ±1 collapses to the bare letter with its sign.
        If (f = 1) Then

            Select Case c
                Case Is < -1
                    mkota0 = c.ToString() & wJ
                Case -1
                    mkota0 = "-" & wJ
                Case 1
                    mkota0 = wJ
                Case Is > 1
                    mkota0 = c.ToString() & wJ
            End Select

        Else

            If (c < 0) Then
                mkota0 = "-#" & Math.Abs(c).ToString() & "/" & f.ToString() & "#" & wJ
            Else
                mkota0 = "#" & Math.Abs(c).ToString() & "/" & f.ToString() & "#" & wJ
            End If
        End If
        ' stkota0 restates the division as multiplication by the reciprocal wG.
        stkota0 = wB & "×" & wG
        ' a and b are never 0, and the sign is negative exactly when they differ in sign. The
        ' inner branches put wC on top and wE below, each only when it is non-empty. Continuing
        ' the example with a = -1 and b = -3, the sign is positive, wC = 2 and wE is empty, so
        ' stkota1 = #x× y× y× 2/3× x× y#.
        If (a * b < 0) Then
            If (wC = "") Then
                If (wE = "") Then
                    stkota1 = "-#" & wH & "/" & wD & "#"
                Else
                    stkota1 = "-#" & wH & "/" & wE & "× " & wD & "#"
                End If
            Else
                If (wE = "") Then
                    stkota1 = "-#" & wH & "× " & wC & "/" & wD & "#"
                Else
                    stkota1 = "-#" & wH & "× " & wC & "/" & wE & "× " & wD & "#"
                End If
            End If
        Else
            If (wC = "") Then
                If (wE = "") Then
                    stkota1 = "#" & wH & "/" & wD & "#"
                Else
                    stkota1 = "#" & wH & "/" & wE & "× " & wD & "#"
                End If
            Else
                If (wE = "") Then
                    stkota1 = "#" & wH & "× " & wC & "/" & wD & "#"
                Else
                    stkota1 = "#" & wH & "× " & wC & "/" & wE & "× " & wD & "#"
                End If
            End If

        End If
        ' stkota2 repeats the final result.
        stkota2 = mkota0
    End Sub


    ''' <summary>
    ''' Builds a product of three monomials a x, b y and c z in random order, with result abc xyz.
    ''' </summary>
    Public Sub Siki46()

        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d As Integer
        Dim wA, wB, wC, wD As String
        wA = ""
        wB = ""
        wC = ""
        wD = ""
        Dim wE, wF, wG As String
        wE = ""
        wF = ""
        wG = ""
        Dim wH As String
        wH = ""

        Dim extent As Integer = rnd.Next(0, 4 + 5)
        If (0 <= extent And extent <= 7) Then

            wC = "x"
            wF = "y"
            wG = "z"
        ElseIf (extent = 8) Then
            wC = "a"
            wF = "b"
            wG = "c"
        End If
        '(-9~9)

        Do
            ' Each coefficient is drawn from -9..9 excluding 0. The loop redraws all three until
            ' |abc| is below 100, so the result's coefficient has at most two digits; 5, -4, 6
            ' gives 120 and is redrawn.
            a = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                a = -1 * a
            End If
            b = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                b = -1 * b
            End If
            c = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                c = -1 * c
            End If
        Loop While (Math.Abs(a * b * c) >= 100)

        ' Negative coefficients are parenthesised so they read as a single factor after "×", and
        ' ±1 shows only as a sign.
        Select Case a
            Case Is < -1
                wA = "(" & a.ToString() & wC & ")"
            Case -1
                wA = "(-" & wC & ")"
            Case 1
                wA = wC
            Case Is > 1
                wA = a.ToString() & wC
        End Select


        Select Case b
            Case Is < -1
                wB = "(" & b.ToString() & wF & ")"
            Case -1
                wB = "(-" & wF & ")"
            Case 1
                wB = wF
            Case Is > 1
                wB = b.ToString() & wF
        End Select

        Select Case c
            Case Is < -1
                wH = "(" & c.ToString() & wG & ")"
            Case -1
                wH = "(-" & wG & ")"
            Case 1
                wH = wG
            Case Is > 1
                wH = c.ToString() & wG
        End Select

        ' rnd.Next(0, 6) picks one of the six orderings of the three factors; the result does not
        ' depend on which is chosen.
        Select Case rnd.Next(0, 5 + 1)
            Case 0
                monst0 = wA & "×" & wB & "×" & wH
            Case 1
                monst0 = wA & "×" & wH & "×" & wB
            Case 2
                monst0 = wB & "×" & wA & "×" & wH
            Case 3
                monst0 = wB & "×" & wH & "×" & wA
            Case 4
                monst0 = wH & "×" & wB & "×" & wA
            Case 5
                monst0 = wH & "×" & wA & "×" & wB
        End Select
        'ABC

        d = a * b * c
        ' The product is never 0. For ±1 only "-" or nothing precedes the letters, so -1 gives
        ' -xyz.
        Select Case d
            Case Is < -1
                wD = d.ToString()
            Case -1
                wD = "-"
            Case 1
                wD = ""
            Case Is > 1
                wD = d.ToString()
        End Select
        mkota0 = wD & wC & wF & wG
        ' For stkota0, coefficients become bare numbers followed by "×" and are parenthesised when
        ' negative. Only exactly 1 is dropped, so -1 stays as (-1)×.
        If (a < 0) Then
            wA = "(" & a.ToString() & ")" & "×"
        Else
            wA = a.ToString() & "×"
        End If
        If (a = 1) Then
            wA = ""
        End If
        If (b < 0) Then
            wB = "(" & b.ToString() & ")" & "×"
        Else
            wB = b.ToString() & "×"
        End If
        If (b = 1) Then
            wB = ""
        End If
        If (c < 0) Then
            wH = "(" & c.ToString() & ")" & "×"
        Else
            wH = c.ToString() & "×"
        End If
        If (c = 1) Then
            wH = ""
        End If
        ' Example a = -2, b = 3, c = -1: stkota0 = (-2)×3×(-1)×x×y×z and mkota0 = 6xyz.
        stkota0 = wA & wB & wH & wC & "×" & wF & "×" & wG

        ' stkota1 repeats the result and stkota2 is emptied, so these routines produce one worked
        ' line plus the result.
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Same scheme as Siki46 with factors a xy, b y and c xz, so the first two letters each occur
    ''' twice in the result.
    ''' </summary>
    Public Sub Siki47()

        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d As Integer
        Dim wA, wB, wC, wD As String
        wA = ""
        wB = ""
        wC = ""
        wD = ""
        Dim wE, wF, wG As String
        wE = ""
        wF = ""
        wG = ""
        Dim wH As String
        wH = ""

        Dim extent As Integer = rnd.Next(0, 4 + 5)
        If (0 <= extent And extent <= 7) Then

            wC = "x"
            wF = "y"
            wG = "z"
        ElseIf (extent = 8) Then
            wC = "a"
            wF = "b"
            wG = "c"
        End If
        '(-9~9)

        Do

            a = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                a = -1 * a
            End If
            b = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                b = -1 * b
            End If
            c = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                c = -1 * c
            End If
        Loop While (Math.Abs(a * b * c) >= 100)

        ' The first factor carries the first and second letters and the third carries the first
        ' and third, which is why two letters end up squared.
        Select Case a
            Case Is < -1
                wA = "(" & a.ToString() & wC & wF & ")"
            Case -1
                wA = "(-" & wC & wF & ")"
            Case 1
                wA = wC & wF
            Case Is > 1
                wA = a.ToString() & wC & wF
        End Select


        Select Case b
            Case Is < -1
                wB = "(" & b.ToString() & wF & ")"
            Case -1
                wB = "(-" & wF & ")"
            Case 1
                wB = wF
            Case Is > 1
                wB = b.ToString() & wF
        End Select
        Select Case c
            Case Is < -1
                wH = "(" & c.ToString() & wC & wG & ")"
            Case -1
                wH = "(-" & wC & wG & ")"
            Case 1
                wH = wC & wG
            Case Is > 1
                wH = c.ToString() & wC & wG
        End Select

        Select Case rnd.Next(0, 5 + 1)
            Case 0
                monst0 = wA & "×" & wB & "×" & wH
            Case 1
                monst0 = wA & "×" & wH & "×" & wB
            Case 2
                monst0 = wB & "×" & wA & "×" & wH
            Case 3
                monst0 = wB & "×" & wH & "×" & wA
            Case 4
                monst0 = wH & "×" & wB & "×" & wA
            Case 5
                monst0 = wH & "×" & wA & "×" & wB
        End Select
        'ABC

        d = a * b * c
        Select Case d
            Case Is < -1
                wD = d.ToString()
            Case -1
                wD = "-"
            Case 1
                wD = ""
            Case Is > 1
                wD = d.ToString()
        End Select
        ' "^" follows each letter that stkota0 below lists twice; the third letter appears once
        ' and gets no marker.
        mkota0 = wD & wC & "^" & wF & "^" & wG

        If (a < 0) Then
            wA = "(" & a.ToString() & ")" & "×"
        Else
            wA = a.ToString() & "×"
        End If
        If (a = 1) Then
            wA = ""
        End If
        If (b < 0) Then
            wB = "(" & b.ToString() & ")" & "×"
        Else
            wB = b.ToString() & "×"
        End If
        If (b = 1) Then
            wB = ""
        End If
        If (c < 0) Then
            wH = "(" & c.ToString() & ")" & "×"
        Else
            wH = c.ToString() & "×"
        End If
        If (c = 1) Then
            wH = ""
        End If
        ' Example a = 2, b = -1, c = 3: d = -6, mkota0 = -6x^y^z, stkota0 = 2×(-1)×3×x×x×y×y×z.
        stkota0 = wA & wB & wH & wC & "×" & wC & "×" & wF & "×" & wF & "×" & wG

        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds (a x)^2 times b yz times c z, with coefficient a*a*b*c and letters x^2 y z^2.
    ''' </summary>
    Public Sub Siki48()

        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d As Integer
        Dim wA, wB, wC, wD As String
        wA = ""
        wB = ""
        wC = ""
        wD = ""
        Dim wE, wF, wG As String
        wE = ""
        wF = ""
        wG = ""
        Dim wH As String
        wH = ""

        Dim extent As Integer = rnd.Next(0, 4 + 5)
        If (0 <= extent And extent <= 7) Then

            wC = "x"
            wF = "y"
            wG = "z"
        ElseIf (extent = 8) Then
            wC = "a"
            wF = "b"
            wG = "c"
        End If
        '(-9~9)

        Do

            ' The cap uses a*a*b*c because a enters the result squared; a = 4, b = 3, c = 3 gives
            ' 144 and is redrawn.
            a = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                a = -1 * a
            End If
            b = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                b = -1 * b
            End If
            c = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                c = -1 * c
            End If
        Loop While (Math.Abs(a * a * b * c) >= 100)

        ' The squared factor keeps its coefficient inside the parentheses, so a = -1 gives (-x)^.
        ' Only a = 1 is written bare as x^.
        Select Case a
            Case Is < -1
                wA = "(" & a.ToString() & wC & ")" & "^"
            Case -1
                wA = "(-" & wC & ")" & "^"
            Case 1
                wA = wC & "^"
            Case Is > 1
                wA = "(" & a.ToString() & wC & ")" & "^"
        End Select


        Select Case b
            Case Is < -1
                wB = "(" & b.ToString() & wF & wG & ")"
            Case -1
                wB = "(-" & wF & wG & ")"
            Case 1
                wB = wF & wG
            Case Is > 1
                wB = b.ToString() & wF & wG
        End Select
        Select Case c
            Case Is < -1
                wH = "(" & c.ToString() & wG & ")"
            Case -1
                wH = "(-" & wG & ")"
            Case 1
                wH = wG
            Case Is > 1
                wH = c.ToString() & wG
        End Select

        Select Case rnd.Next(0, 5 + 1)
            Case 0
                monst0 = wA & "×" & wB & "×" & wH
            Case 1
                monst0 = wA & "×" & wH & "×" & wB
            Case 2
                monst0 = wB & "×" & wA & "×" & wH
            Case 3
                monst0 = wB & "×" & wH & "×" & wA
            Case 4
                monst0 = wH & "×" & wB & "×" & wA
            Case 5
                monst0 = wH & "×" & wA & "×" & wB
        End Select
        'ABC

        d = a * a * b * c
        Select Case d
            Case Is < -1
                wD = d.ToString()
            Case -1
                wD = "-"
            Case 1
                wD = ""
            Case Is > 1
                wD = d.ToString()
        End Select
        ' "^" follows the first letter (from the square) and the third letter (from b yz and c z);
        ' the second letter occurs once.
        mkota0 = wD & wC & "^" & wF & wG & "^"




        ' Here the square is evaluated to a*a and only a = 1 is dropped, so a = -1 is written as
        ' 1×.
        wA = (a * a).ToString() & "×"
        If (a = 1) Then
            wA = ""
        End If
        If (b < 0) Then
            wB = "(" & b.ToString() & ")" & "×"
        Else
            wB = b.ToString() & "×"
        End If
        If (b = 1) Then
            wB = ""
        End If
        If (c < 0) Then
            wH = "(" & c.ToString() & ")" & "×"
        Else
            wH = c.ToString() & "×"
        End If
        If (c = 1) Then
            wH = ""
        End If

        ' Two copies of the first letter, one of the second and two of the third, matching the
        ' markers in mkota0.
        stkota0 = wA & wB & wH & wC & "×" & wC & "×" & wF & "×" & wG & "×" & wG

        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Like Siki48, but the third factor is c xz, so the first letter occurs three times and is
    ''' marked "~" in the result instead of "^".
    ''' </summary>
    Public Sub Siki49()

        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d As Integer
        Dim wA, wB, wC, wD As String
        wA = ""
        wB = ""
        wC = ""
        wD = ""
        Dim wE, wF, wG As String
        wE = ""
        wF = ""
        wG = ""
        Dim wH As String
        wH = ""

        Dim extent As Integer = rnd.Next(0, 4 + 5)
        If (0 <= extent And extent <= 7) Then

            wC = "x"
            wF = "y"
            wG = "z"
        ElseIf (extent = 8) Then
            wC = "a"
            wF = "b"
            wG = "c"
        End If
        '(-9~9)

        Do

            a = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                a = -1 * a
            End If
            b = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                b = -1 * b
            End If
            c = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                c = -1 * c
            End If
        Loop While (Math.Abs(a * a * b * c) >= 100)

        ' The squared factor is built exactly as in Siki48, with a kept inside the parentheses.
        Select Case a
            Case Is < -1
                wA = "(" & a.ToString() & wC & ")" & "^"
            Case -1
                wA = "(-" & wC & ")" & "^"
            Case 1
                wA = wC & "^"
            Case Is > 1
                wA = "(" & a.ToString() & wC & ")" & "^"
        End Select


        Select Case b
            Case Is < -1
                wB = "(" & b.ToString() & wF & wG & ")"
            Case -1
                wB = "(-" & wF & wG & ")"
            Case 1
                wB = wF & wG
            Case Is > 1
                wB = b.ToString() & wF & wG
        End Select
        Select Case c
            Case Is < -1
                wH = "(" & c.ToString() & wC & wG & ")"
            Case -1
                wH = "(-" & wC & wG & ")"
            Case 1
                wH = wC & wG
            Case Is > 1
                wH = c.ToString() & wC & wG
        End Select

        Select Case rnd.Next(0, 5 + 1)
            Case 0
                monst0 = wA & "×" & wB & "×" & wH
            Case 1
                monst0 = wA & "×" & wH & "×" & wB
            Case 2
                monst0 = wB & "×" & wA & "×" & wH
            Case 3
                monst0 = wB & "×" & wH & "×" & wA
            Case 4
                monst0 = wH & "×" & wB & "×" & wA
            Case 5
                monst0 = wH & "×" & wA & "×" & wB
        End Select
        'ABC

        d = a * a * b * c
        Select Case d
            Case Is < -1
                wD = d.ToString()
            Case -1
                wD = "-"
            Case 1
                wD = ""
            Case Is > 1
                wD = d.ToString()
        End Select
        ' "~" follows the first letter, which stkota0 lists three times, and "^" follows the third
        ' letter, which it lists twice.
        mkota0 = wD & wC & "~" & wF & wG & "^"




        ' a = -1 is shown as (-1)^× instead of its square 1, keeping the squared sign visible; a =
        ' 1 is dropped altogether.
        wA = (a * a).ToString() & "×"
        If (a = -1) Then
            wA = "(-1)^×"
        End If
        If (a = 1) Then
            wA = ""
        End If
        If (b < 0) Then
            wB = "(" & b.ToString() & ")" & "×"
        Else
            wB = b.ToString() & "×"
        End If
        If (b = 1) Then
            wB = ""
        End If
        If (c < 0) Then
            wH = "(" & c.ToString() & ")" & "×"
        Else
            wH = c.ToString() & "×"
        End If
        If (c = 1) Then
            wH = ""
        End If

        ' Example a = -3, b = 2, c = -1: the cap value is 18, d = -18, mkota0 = -18x~yz^, stkota0
        ' = 9×2×(-1)×x×x×x×y×z×z.
        stkota0 = wA & wB & wH & wC & "×" & wC & "×" & wC & "×" & wF & "×" & wG & "×" & wG

        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a x times (b yz)^2 times c z, with coefficient a*b*b*c and letters x y^2 z^3.
    ''' </summary>
    Public Sub Siki50()

        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d As Integer
        Dim wA, wB, wC, wD As String
        wA = ""
        wB = ""
        wC = ""
        wD = ""
        Dim wE, wF, wG As String
        wE = ""
        wF = ""
        wG = ""
        Dim wH As String
        wH = ""

        Dim extent As Integer = rnd.Next(0, 4 + 5)
        If (0 <= extent And extent <= 7) Then

            wC = "x"
            wF = "y"
            wG = "z"
        ElseIf (extent = 8) Then
            wC = "a"
            wF = "b"
            wG = "c"
        End If
        '(-9~9)

        Do

            ' The cap uses a*b*b*c, so |b| = 9 (81) survives only when |a| and |c| are both 1.
            a = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                a = -1 * a
            End If
            b = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                b = -1 * b
            End If
            c = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                c = -1 * c
            End If
        Loop While (Math.Abs(a * b * b * c) >= 100)

        Select Case a
            Case Is < -1
                wA = "(" & a.ToString() & wC & ")"
            Case -1
                wA = "(-" & wC & ")"
            Case 1
                wA = wC
            Case Is > 1
                wA = a.ToString() & wC
        End Select


        ' The squared factor is parenthesised for every b, including 1, because the "^" must apply
        ' to both letters.
        Select Case b
            Case Is < -1
                wB = "(" & b.ToString() & wF & wG & ")^"
            Case -1
                wB = "(-" & wF & wG & ")^"
            Case 1
                wB = "(" & wF & wG & ")^"
            Case Is > 1
                wB = "(" & b.ToString() & wF & wG & ")^"
        End Select
        Select Case c
            Case Is < -1
                wH = "(" & c.ToString() & wG & ")"
            Case -1
                wH = "(-" & wG & ")"
            Case 1
                wH = wG
            Case Is > 1
                wH = c.ToString() & wG
        End Select

        Select Case rnd.Next(0, 5 + 1)
            Case 0
                monst0 = wA & "×" & wB & "×" & wH
            Case 1
                monst0 = wA & "×" & wH & "×" & wB
            Case 2
                monst0 = wB & "×" & wA & "×" & wH
            Case 3
                monst0 = wB & "×" & wH & "×" & wA
            Case 4
                monst0 = wH & "×" & wB & "×" & wA
            Case 5
                monst0 = wH & "×" & wA & "×" & wB
        End Select
        'ABC

        d = a * b * b * c
        Select Case d
            Case Is < -1
                wD = d.ToString()
            Case -1
                wD = "-"
            Case 1
                wD = ""
            Case Is > 1
                wD = d.ToString()
        End Select
        ' The second letter occurs twice through the square, and the third occurs three times
        ' (twice in the square, once in c z), hence "^" and then "~".
        mkota0 = wD & wC & wF & "^" & wG & "~"

        If (a < 0) Then
            wA = "(" & a.ToString() & ")" & "×"
        Else
            wA = a.ToString() & "×"
        End If
        If (a = 1) Then
            wA = ""
        End If
        ' b squared is printed as a number, b = 1 is dropped, and b = -1 becomes (-1)^× so its
        ' squared sign is not shown as a plain 1.
        wB = (b * b).ToString() & "×"
        If (b = 1) Then
            wB = ""
        End If
        If (b = -1) Then
            wB = "(-1)^×"
        End If
        If (c < 0) Then
            wH = "(" & c.ToString() & ")" & "×"
        Else
            wH = c.ToString() & "×"
        End If
        If (c = 1) Then
            wH = ""
        End If
        ' Example a = 1, b = -2, c = 5: d = 20, mkota0 = 20xy^z~, stkota0 = 4×5×x×y×y×z×z×z.
        stkota0 = wA & wB & wH & wC & "×" & wF & "×" & wF & "×" & wG & "×" & wG & "×" & wG

        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a x times (b y)^3 times c z, with coefficient a*b*b*b*c and letters x y^3 z.
    ''' </summary>
    Public Sub Siki51()

        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d As Integer
        Dim wA, wB, wC, wD As String
        wA = ""
        wB = ""
        wC = ""
        wD = ""
        Dim wE, wF, wG As String
        wE = ""
        wF = ""
        wG = ""
        Dim wH As String
        wH = ""

        Dim extent As Integer = rnd.Next(0, 4 + 5)
        If (0 <= extent And extent <= 7) Then

            wC = "x"
            wF = "y"
            wG = "z"
        ElseIf (extent = 8) Then
            wC = "a"
            wF = "b"
            wG = "c"
        End If
        '(-9~9)

        Do

            a = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                a = -1 * a
            End If
            ' Because of the cap on |a b^3 c|, |b| is at most 4 in any accepted draw (5^3 = 125),
            ' and ±4 passes only with |a| = |c| = 1.
            b = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                b = -1 * b
            End If
            c = rnd.Next(1, 10)
            If (rnd.Next(0, 2) < 1) Then
                c = -1 * c
            End If
        Loop While (Math.Abs(a * b * b * b * c) >= 100)

        Select Case a
            Case Is < -1
                wA = "(" & a.ToString() & wC & ")"
            Case -1
                wA = "(-" & wC & ")"
            Case 1
                wA = wC
            Case Is > 1
                wA = a.ToString() & wC
        End Select


        ' The cubed factor carries "~". b = 1 is written as the bare letter with "~"; every other
        ' value, -1 included, is parenthesised.
        Select Case b
            Case Is < -1
                wB = "(" & b.ToString() & wF & ")~"
            Case -1
                wB = "(-" & wF & ")~"
            Case 1
                wB = wF & "~"
            Case Is > 1
                wB = "(" & b.ToString() & wF & ")~"
        End Select
        Select Case c
            Case Is < -1
                wH = "(" & c.ToString() & wG & ")"
            Case -1
                wH = "(-" & wG & ")"
            Case 1
                wH = wG
            Case Is > 1
                wH = c.ToString() & wG
        End Select

        Select Case rnd.Next(0, 5 + 1)
            Case 0
                monst0 = wA & "×" & wB & "×" & wH
            Case 1
                monst0 = wA & "×" & wH & "×" & wB
            Case 2
                monst0 = wB & "×" & wA & "×" & wH
            Case 3
                monst0 = wB & "×" & wH & "×" & wA
            Case 4
                monst0 = wH & "×" & wB & "×" & wA
            Case 5
                monst0 = wH & "×" & wA & "×" & wB
        End Select
        'ABC

        d = a * b * b * b * c
        Select Case d
            Case Is < -1
                wD = d.ToString()
            Case -1
                wD = "-"
            Case 1
                wD = ""
            Case Is > 1
                wD = d.ToString()
        End Select
        ' "~" follows the second letter, which stkota0 below lists three times; the first and
        ' third letters appear once.
        mkota0 = wD & wC & wF & "~" & wG

        If (a < 0) Then
            wA = "(" & a.ToString() & ")" & "×"
        Else
            wA = a.ToString() & "×"
        End If
        If (a = 1) Then
            wA = ""
        End If
        ' Unlike Siki48 to Siki50, the power of b is left unevaluated: b = -2 gives (-2)~× and b =
        ' 3 gives 3~×. b = 1 is dropped, and the b = -1 check yields the same (-1)~× the negative
        ' branch already builds.
        If (b < 0) Then
            wB = "(" & b.ToString() & ")~" & "×"
        Else
            wB = b.ToString() & "~×"
        End If
        If (b = 1) Then
            wB = ""
        End If
        If (b = -1) Then
            wB = "(-1)~×"
        End If
        If (c < 0) Then
            wH = "(" & c.ToString() & ")" & "×"
        Else
            wH = c.ToString() & "×"
        End If
        If (c = 1) Then
            wH = ""
        End If
        ' Example a = -1, b = 2, c = 3: the cap value is 24, d = -24, mkota0 = -24xy~z, stkota0 =
        ' (-1)×2~×3×x×y×y×y×z.
        stkota0 = wA & wB & wH & wC & "×" & wF & "×" & wF & "×" & wF & "×" & wG


        stkota1 = mkota0
        stkota2 = ""
    End Sub
End Class
