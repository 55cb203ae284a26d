' Generates random monomial division exercises, one per method, and writes each as text into the
' form's shared fields: the prompt into monst(0), the problem into monst0, the product form into
' stkota0, a single expanded fraction into stkota1, and the answer into mkota0, which is copied to
' stkota2. Each method picks two variable letters and draws a signed divisor coefficient and a
' signed quotient coefficient. The dividend coefficient is their product, so every division comes
' out exact. Siki35 to Siki38 use integer coefficients with different variable powers, while
' Siki39 and Siki40 use reduced fractions. In the strings, #p/q# writes a fraction and Í…Ì
' surround a negative reciprocal.
Partial Public Class Form105
    Inherits Form

    ''' <summary>
    ''' Builds a x~ ÷ b x with answer c x^. The expanded numerator lists the letter three times
    ''' where the compact form has ~, and zhenai lists it once, so the ^ on the answer stands where
    ''' two copies remain after cancelling.
    ''' </summary>
    Sub Siki35()

        syoki()
        miti(1) = 1
        ' monst(0) holds the fixed instruction line; the generated expression goes separately into
        ' monst0.
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c As Integer
        Dim bunsi As String = ""
        Dim bunbo As String = ""
        Dim henA As String = ""
        Dim henB As String = ""
        Dim zero As String = ""
        Dim aruhunsi As String = ""
        Dim arubunbo As String = ""
        Dim zhenai As String = ""

        Dim ttt As Integer
        ' rnd.Next(0, 9) returns 0 through 8. The letters are x and y for 8 draws in 9 and a and b
        ' for 1 in 9, and no draw leaves henA empty.
        ttt = rnd.Next(0, 9)
        If ttt >= 0 And ttt <= 7 Then
            henA = "x"
            henB = "y"
        ElseIf ttt = 8 Then
            henA = "a"
            henB = "b"
        End If

        ' The divisor coefficient is drawn from 1 to 9 and made negative with even odds, giving ±1
        ' to ±9 and never zero, so the division is always defined.
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If

        ' c is the intended quotient coefficient, drawn the same way as b.
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If

        ' Making the dividend coefficient the product b*c guarantees a ÷ b = c exactly. a ranges
        ' over ±1 to ±81 and is never zero, so the four Case branches cover every value. Example:
        ' b = -3 and c = 4 give a = -12.
        a = b * c
        ' Coefficients of ±1 are written without the digit, with only a sign for -1. The expanded
        ' form aruhunsi is always unsigned, because the sign is applied later from a*b.
        Select Case a
            Case Is < -1
                bunsi = a.ToString & henA & "~"
                aruhunsi = Math.Abs(a).ToString & "× " & henA & "× " & henA & "× " & henA
            Case -1
                bunsi = "-" & henA & "~"
                aruhunsi = henA & "× " & henA & "× " & henA
            Case 1
                bunsi = henA & "~"
                aruhunsi = henA & "× " & henA & "× " & henA
            Case Is > 1
                bunsi = a.ToString & henA & "~"
                aruhunsi = Math.Abs(a).ToString & "× " & henA & "× " & henA & "× " & henA
        End Select

        ' bunbo puts a negative divisor in parentheses so that ÷ is not followed directly by a
        ' minus. arubunbo is the divisor's reciprocal, with Í…Ì around a negative one, and zhenai
        ' is the unsigned expanded divisor that becomes the denominator in stkota1.
        Select Case b
            Case Is < -1
                bunbo = "(" & b.ToString & henA & ")"
                ' (-1 * b) places the magnitude after the explicit minus, so b = -3 yields
                ' Í-#1/3x#Ì.
                arubunbo = "Í-#1/" & (-1 * b).ToString & henA & "#Ì"
                zhenai = Math.Abs(b).ToString & "× " & henA
            Case -1
                bunbo = "(-" & henA & ")"
                arubunbo = "Í-#1/" & henA & "#Ì"
                zhenai = henA
            Case 1
                bunbo = henA
                arubunbo = "#1/" & henA & "#"
                zhenai = henA
            Case Is > 1
                bunbo = b.ToString & henA
                arubunbo = "#1/" & b.ToString & henA & "#"
                zhenai = Math.Abs(b).ToString & "× " & henA
        End Select
        ' For b = -3 and c = 4, monst0 becomes -12x~÷(-3x).
        monst0 = bunsi & "÷" & bunbo

        ' The answer takes c's sign directly and hides a coefficient of ±1 the same way the
        ' dividend does.
        Select Case c
            Case Is < -1
                mkota0 = c.ToString & henA & "^"
            Case -1
                mkota0 = "-" & henA & "^"
            Case 1
                mkota0 = henA & "^"
            Case Is > 1
                mkota0 = c.ToString & henA & "^"
        End Select

        ' Rewrites the division as multiplication by the reciprocal, which gives -12x~×Í-#1/3x#Ì
        ' for the example.
        stkota0 = bunsi & "×" & arubunbo

        ' Both aruhunsi and zhenai are unsigned, so the sign of a*b decides the quotient's sign.
        ' For a = -12 and b = -3 the product is 36, so no minus is written and the result is #12×
        ' x× x× x/3× x#.
        If a * b < 0 Then
            stkota1 = "-#" & aruhunsi & "/" & zhenai & "#"
        Else
            stkota1 = "#" & aruhunsi & "/" & zhenai & "#"
        End If
        stkota2 = mkota0


    End Sub
    ''' <summary>
    ''' Uses the same scheme with dividend a xy and divisor b xy, so the letters cancel completely
    ''' and the answer is the bare number c.
    ''' </summary>
    Sub Siki36()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c As Integer
        Dim bunsi As String = ""
        Dim bunbo As String = ""
        Dim henA As String = ""
        Dim henB As String = ""
        Dim zero As String = ""
        Dim aruhunsi As String = ""
        Dim arubunbo As String = ""
        Dim zhenai As String = ""

        Dim ttt As Integer
        ttt = rnd.Next(0, 9)
        If ttt >= 0 And ttt <= 7 Then
            henA = "x"
            henB = "y"
        ElseIf ttt = 8 Then
            henA = "a"
            henB = "b"
        End If

        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If

        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If

        a = b * c
        Select Case a
            Case Is < -1
                bunsi = a.ToString & henA & henB
                aruhunsi = Math.Abs(a).ToString & "× " & henA & "× " & henB
            Case -1
                bunsi = "-" & henA & henB
                aruhunsi = henA & "× " & henB
            Case 1
                bunsi = henA & henB
                aruhunsi = henA & "× " & henB
            Case Is > 1
                bunsi = a.ToString & henA & henB
                aruhunsi = Math.Abs(a).ToString & "× " & henA & "× " & henB
        End Select

        Select Case b
            Case Is < -1
                bunbo = "(" & b.ToString & henA & henB & ")"
                arubunbo = "Í-#1/" & (-1 * b).ToString & henA & henB & "#Ì"
                zhenai = Math.Abs(b).ToString & "× " & henA & "× " & henB
            Case -1
                bunbo = "(-" & henA & henB & ")"
                arubunbo = "Í-#1/" & henA & henB & "#Ì"
                zhenai = henA & "× " & henB
            Case 1
                bunbo = henA & henB
                arubunbo = "#1/" & henA & henB & "#"
                zhenai = henA & "× " & henB
            Case Is > 1
                bunbo = b.ToString & henA & henB
                arubunbo = "#1/" & b.ToString & henA & henB & "#"
                zhenai = Math.Abs(b).ToString & "× " & henA & "× " & henB
        End Select
        monst0 = bunsi & "÷" & bunbo

        ' c.ToString keeps the digit even for ±1, so c = -1 gives -1 rather than a lone sign,
        ' unlike the other answers in this class.
        mkota0 = c.ToString

        stkota0 = bunsi & "×" & arubunbo

        ' Both expanded parts list each letter once, so after cancelling only |a|/|b| remains. For
        ' example, a = 6 and b = -2 give a*b = -12 and the result -#6× x× y/2× x× y#.
        If a * b < 0 Then
            stkota1 = "-#" & aruhunsi & "/" & zhenai & "#"
        Else
            stkota1 = "#" & aruhunsi & "/" & zhenai & "#"
        End If
        stkota2 = mkota0


    End Sub

    ''' <summary>
    ''' Divides a x^y by b xy. The expanded numerator has the first letter twice and the second
    ''' once, so one copy of each cancels and the answer is c times the first letter.
    ''' </summary>
    Sub Siki37()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c As Integer
        Dim bunsi As String = ""
        Dim bunbo As String = ""
        Dim henA As String = ""
        Dim henB As String = ""
        Dim zero As String = ""
        Dim aruhunsi As String = ""
        Dim arubunbo As String = ""
        Dim zhenai As String = ""

        Dim ttt As Integer
        ttt = rnd.Next(0, 9)
        If ttt >= 0 And ttt <= 7 Then
            henA = "x"
            henB = "y"
        ElseIf ttt = 8 Then
            henA = "a"
            henB = "b"
        End If

        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If

        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If

        a = b * c
        ' The ^ follows henA, and the expansion lists henA twice, so the dividend has exactly one
        ' more henA than the divisor.
        Select Case a
            Case Is < -1
                bunsi = a.ToString & henA & "^" & henB
                aruhunsi = Math.Abs(a).ToString & "× " & henA & "× " & henA & "× " & henB
            Case -1
                bunsi = "-" & henA & "^" & henB
                aruhunsi = henA & "× " & henA & "× " & henB
            Case 1
                bunsi = henA & "^" & henB
                aruhunsi = henA & "× " & henA & "× " & henB
            Case Is > 1
                bunsi = a.ToString & henA & "^" & henB
                aruhunsi = Math.Abs(a).ToString & "× " & henA & "× " & henA & "× " & henB
        End Select

        Select Case b
            Case Is < -1
                bunbo = "(" & b.ToString & henA & henB & ")"
                arubunbo = "Í-#1/" & (-1 * b).ToString & henA & henB & "#Ì"
                zhenai = Math.Abs(b).ToString & "× " & henA & "× " & henB
            Case -1
                bunbo = "(-" & henA & henB & ")"
                arubunbo = "Í-#1/" & henA & henB & "#Ì"
                zhenai = henA & "× " & henB
            Case 1
                bunbo = henA & henB
                arubunbo = "#1/" & henA & henB & "#"
                zhenai = henA & "× " & henB
            Case Is > 1
                bunbo = b.ToString & henA & henB
                arubunbo = "#1/" & b.ToString & henA & henB & "#"
                zhenai = Math.Abs(b).ToString & "× " & henA & "× " & henB
        End Select
        monst0 = bunsi & "÷" & bunbo


        ' The answer keeps only henA, the letter left after cancelling, and c = -1 writes just a
        ' minus before it.
        Select Case c
            Case Is < -1
                mkota0 = c.ToString & henA
            Case -1
                mkota0 = "-" & henA
            Case 1
                mkota0 = henA
            Case Is > 1
                mkota0 = c.ToString & henA
        End Select


        stkota0 = bunsi & "×" & arubunbo

        If a * b < 0 Then
            stkota1 = "-#" & aruhunsi & "/" & zhenai & "#"
        Else
            stkota1 = "#" & aruhunsi & "/" & zhenai & "#"
        End If
        stkota2 = mkota0


    End Sub
    ''' <summary>
    ''' Mirrors Siki37 with the second letter raised instead: a xy^ ÷ b xy leaves c times henB.
    ''' </summary>
    Sub Siki38()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c As Integer
        Dim bunsi As String = ""
        Dim bunbo As String = ""
        Dim henA As String = ""
        Dim henB As String = ""
        Dim zero As String = ""
        Dim aruhunsi As String = ""
        Dim arubunbo As String = ""
        Dim zhenai As String = ""

        Dim ttt As Integer
        ttt = rnd.Next(0, 9)
        If ttt >= 0 And ttt <= 7 Then
            henA = "x"
            henB = "y"
        ElseIf ttt = 8 Then
            henA = "a"
            henB = "b"
        End If

        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If

        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If

        a = b * c
        Select Case a
            Case Is < -1
                bunsi = a.ToString & henA & henB & "^"
                ' Here henB is listed twice, so the extra copy left after cancelling is henB
                ' rather than henA.
                aruhunsi = Math.Abs(a).ToString & "× " & henA & "× " & henB & "× " & henB
            Case -1
                bunsi = "-" & henA & henB & "^"
                aruhunsi = henA & "× " & henB & "× " & henB
            Case 1
                bunsi = henA & henB & "^"
                aruhunsi = henA & "× " & henB & "× " & henB
            Case Is > 1
                bunsi = a.ToString & henA & henB & "^"
                aruhunsi = Math.Abs(a).ToString & "× " & henA & "× " & henB & "× " & henB
        End Select

        Select Case b
            Case Is < -1
                bunbo = "(" & b.ToString & henA & henB & ")"
                arubunbo = "Í-#1/" & (-1 * b).ToString & henA & henB & "#Ì"
                zhenai = Math.Abs(b).ToString & "× " & henA & "× " & henB
            Case -1
                bunbo = "(-" & henA & henB & ")"
                arubunbo = "Í-#1/" & henA & henB & "#Ì"
                zhenai = henA & "× " & henB
            Case 1
                bunbo = henA & henB
                arubunbo = "#1/" & henA & henB & "#"
                zhenai = henA & "× " & henB
            Case Is > 1
                bunbo = b.ToString & henA & henB
                arubunbo = "#1/" & b.ToString & henA & henB & "#"
                zhenai = Math.Abs(b).ToString & "× " & henA & "× " & henB
        End Select
        monst0 = bunsi & "÷" & bunbo

        ' The answer carries henB because the expanded numerator lists henB twice.
        Select Case c
            Case Is < -1
                mkota0 = c.ToString & henB
            Case -1
                mkota0 = "-" & henB
            Case 1
                mkota0 = henB
            Case Is > 1
                mkota0 = c.ToString & henB
        End Select

        stkota0 = bunsi & "×" & arubunbo

        If a * b < 0 Then
            stkota1 = "-#" & aruhunsi & "/" & zhenai & "#"
        Else
            stkota1 = "#" & aruhunsi & "/" & zhenai & "#"
        End If
        stkota2 = mkota0


    End Sub

    ''' <summary>
    ''' Makes a fractional version of the exercise. The divisor (b/e)y and the quotient (c/f)x are
    ''' drawn and reduced, and the dividend coefficient a/d is their reduced product, so (a/d)xy ÷
    ''' (b/e)y equals (c/f)x exactly.
    ''' </summary>
    Sub Siki39()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f As Integer
        Dim bunsi As String = ""
        Dim bunbo As String = ""
        Dim henA As String = ""
        Dim henB As String = ""
        Dim yobi As String = ""
        Dim aruhunsi As String = ""
        Dim arubunsi As String = ""
        Dim zero As String = ""
        Dim arubunbo As String = ""
        Dim zhenai As String = ""


        Dim ttt As Integer
        ttt = rnd.Next(0, 9)
        If ttt >= 0 And ttt <= 7 Then
            henA = "x"
            henB = "y"
        ElseIf ttt = 8 Then
            henA = "a"
            henB = "b"
        End If

        Dim sai As Integer
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        ' e is the denominator of the divisor coefficient and is always positive, from 1 to 9, so
        ' the fraction's sign lives only in b.
        e = rnd.Next(1, 10)

        'b/e
        Dim gg1, gg2, gg3 As Integer
        gg1 = b
        gg2 = e
        gg3 = 1
        ' Keeps the largest number up to 10 that divides both values; since |b| and e are at most
        ' 9, this is their greatest common divisor. VB's Mod returns 0 for negative multiples (-6
        ' Mod 3 = 0), so a negative b reduces correctly.
        For sai = 1 To 10
            If (gg1 Mod sai) = 0 And (gg2 Mod sai) = 0 Then
                gg3 = sai
            End If
        Next
        ' The / operator yields a Double that is converted back to Integer on assignment. The
        ' result is exact because gg3 divides both values. Example: b = -6 and e = 4 give gg3 = 2,
        ' so b = -3 and e = 2.
        gg1 = gg1 / gg3
        gg2 = gg2 / gg3
        b = gg1
        e = gg2

        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If
        ' f, like e, is a positive denominator. c/f is the intended quotient coefficient and is
        ' reduced next in the same way.
        f = rnd.Next(1, 10)

        'c/f
        gg1 = c
        gg2 = f
        gg3 = 1
        For sai = 1 To 10
            If (gg1 Mod sai) = 0 And (gg2 Mod sai) = 0 Then
                gg3 = sai
            End If
        Next
        gg1 = gg1 / gg3
        gg2 = gg2 / gg3
        c = gg1
        f = gg2

        '(b*c)/(e*f)
        gg1 = b * c
        gg2 = e * f
        gg3 = 1
        For sai = 1 To 100
            If (gg1 Mod sai) = 0 And (gg2 Mod sai) = 0 Then
                gg3 = sai
            End If
        Next
        gg1 = gg1 / gg3
        gg2 = gg2 / gg3
        a = gg1
        d = gg2

        ' A denominator of 1 means an integer coefficient, written as in Siki36. arubunsi stays
        ' empty to tell stkota1 that there is no extra denominator factor.
        If d = 1 Then
            Select Case a
                Case Is < -1
                    bunsi = a.ToString & henA & henB
                    aruhunsi = (-1 * a).ToString & "× " & henA & "× " & henB
                Case -1
                    bunsi = "-" & henA & henB
                    aruhunsi = henA & "× " & henB
                Case 1
                    bunsi = henA & henB
                    aruhunsi = henA & "× " & henB
                Case Is > 1
                    bunsi = a.ToString & henA & henB
                    aruhunsi = a.ToString & "× " & henA & "× " & henB
            End Select

            arubunsi = ""
        Else
            ' For a fraction, the sign goes before the #|a|/d# markup and the letters follow it;
            ' gg2 still equals d at this point. An |a| of 1 is dropped from the expanded numerator
            ' but kept in the fraction, as in -#1/2#xy.
            If a < 0 Then
                bunsi = "-#" & Math.Abs(a).ToString & "/" & gg2.ToString & "#" & henA & henB
                aruhunsi = Math.Abs(a).ToString & "× " & henA & "× " & henB
                arubunsi = gg2.ToString
                If Math.Abs(a) = 1 Then
                    aruhunsi = henA & "× " & henB
                End If
            Else
                bunsi = "#" & Math.Abs(a).ToString & "/" & gg2.ToString & "#" & henA & henB
                aruhunsi = Math.Abs(a).ToString & "× " & henA & "× " & henB
                arubunsi = gg2.ToString
                If Math.Abs(a) = 1 Then
                    aruhunsi = henA & "× " & henB
                End If
            End If

        End If

        ' The divisor uses only henB. zero holds its reciprocal for the product step, and arubunbo
        ' holds the denominator e, empty when e = 1. zhenai holds the unsigned expanded numerator,
        ' which becomes a denominator factor in stkota1.
        If e = 1 Then
            Select Case b
                Case Is < -1
                    bunbo = "(" & b.ToString & henB & ")"
                    zero = "Í-#1/" & Math.Abs(b).ToString & henB & "#Ì"
                    arubunbo = ""
                    zhenai = Math.Abs(b).ToString & "× " & henB
                Case -1
                    bunbo = "(-" & henB & ")"
                    zero = "Í-#1/" & henB & "#Ì"
                    arubunbo = ""
                    zhenai = henB
                Case 1
                    bunbo = henB
                    zero = "#1/" & henB & "#"
                    arubunbo = ""
                    zhenai = henB
                Case Is > 1
                    bunbo = b.ToString & henB
                    zero = "#1/" & Math.Abs(b).ToString & henB & "#"
                    arubunbo = ""
                    zhenai = Math.Abs(b).ToString & "× " & henB
            End Select
        Else
            ' A negative fractional divisor is wrapped in Í…Ì, and its reciprocal moves e to the
            ' top and |b|y to the bottom. For b = -3 and e = 2 this gives Í-#3/2#yÌ and Í-#2/3y#Ì.
            If b < 0 Then
                bunbo = "Í-#" & Math.Abs(b).ToString & "/" & e.ToString & "#" & henB & "Ì"
                zero = "Í-#" & e.ToString & "/" & Math.Abs(b).ToString & henB & "#Ì"
                arubunbo = e.ToString
                zhenai = Math.Abs(b).ToString & "× " & henB
                ' When |b| = 1, the digit 1 is dropped from both the expanded form and the
                ' reciprocal's denominator.
                If Math.Abs(b) = 1 Then
                    zhenai = henB
                    zero = "Í-#" & e.ToString & "/" & henB & "#Ì"
                End If
            Else
                bunbo = "#" & Math.Abs(b).ToString & "/" & e.ToString & "#" & henB
                zero = "#" & e.ToString & "/" & Math.Abs(b).ToString & henB & "#"
                arubunbo = e.ToString
                zhenai = Math.Abs(b).ToString & "× " & henB
                If Math.Abs(b) = 1 Then
                    zhenai = henB
                    zero = "#" & e.ToString & "/" & henB & "#"
                End If

            End If
        End If
        monst0 = bunsi & "÷" & bunbo


        ' The answer is c/f times henA, the letter left after henB cancels; for c = 1 and f = 3 it
        ' is #1/3#x.
        If f = 1 Then
            Select Case c
                Case Is < -1
                    mkota0 = c.ToString & henA
                Case -1
                    mkota0 = "-" & henA
                Case 1
                    mkota0 = henA
                Case Is > 1
                    mkota0 = c.ToString & henA
            End Select
        Else
            If c < 0 Then
                mkota0 = "-#" & Math.Abs(c).ToString & "/" & f.ToString & "#" & henA
            Else
                mkota0 = "#" & Math.Abs(c).ToString & "/" & f.ToString & "#" & henA
            End If
        End If
        ' zero, not bunbo, follows ×, which turns the division into multiplication by the
        ' reciprocal.
        stkota0 = bunsi & "×" & zero

        ' stkota1 merges everything into one fraction. The numerator is the dividend's expanded
        ' top times e, the denominator is d times the divisor's expanded top, and any empty part
        ' is left out. The sign again comes from a*b. For the example above, a*b = 3, so the
        ' result is #x× y× 2/2× 3× y#, which reduces to x/3.
        If a * b < 0 Then


            If arubunbo = "" Then
                If arubunsi = "" Then
                    stkota1 = "-#" & aruhunsi & "/" & zhenai & "#"
                Else
                    stkota1 = "-#" & aruhunsi & "/" & arubunsi & "× " & zhenai & "#"
                End If
            Else
                If arubunsi = "" Then
                    stkota1 = "-#" & aruhunsi & "× " & arubunbo & "/" & zhenai & "#"
                Else
                    stkota1 = "-#" & aruhunsi & "× " & arubunbo & "/" & arubunsi & "× " & zhenai & "#"
                End If
            End If
        Else
            If arubunbo = "" Then
                If arubunsi = "" Then
                    stkota1 = "#" & aruhunsi & "/" & zhenai & "#"
                Else
                    stkota1 = "#" & aruhunsi & "/" & arubunsi & "× " & zhenai & "#"
                End If
            Else
                If arubunsi = "" Then
                    stkota1 = "#" & aruhunsi & "× " & arubunbo & "/" & zhenai & "#"
                Else
                    stkota1 = "#" & aruhunsi & "× " & arubunbo & "/" & arubunsi & "× " & zhenai & "#"
                End If
            End If

        End If


        stkota2 = mkota0


    End Sub
    ''' <summary>
    ''' Follows Siki39 with the letters swapped in the divisor and the answer. The divisor uses henA
    ''' and the answer uses henB, so (a/d)xy ÷ (b/e)x equals (c/f)y.
    ''' </summary>
    Sub Siki40()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f As Integer
        Dim bunsi As String = ""
        Dim bunbo As String = ""
        Dim henA As String = ""
        Dim henB As String = ""
        Dim yobi As String = ""
        Dim aruhunsi As String = ""
        Dim zero As String = ""
        Dim arubunsi As String = ""
        Dim arubunbo As String = ""
        Dim zhenai As String = ""


        Dim ttt As Integer
        ttt = rnd.Next(0, 9)
        If ttt >= 0 And ttt <= 7 Then
            henA = "x"
            henB = "y"
        ElseIf ttt = 8 Then
            henA = "a"
            henB = "b"
        End If

        Dim sai As Integer
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        e = rnd.Next(1, 10)

        'b/e
        Dim gg1, gg2, gg3 As Integer
        gg1 = b
        gg2 = e
        gg3 = 1
        For sai = 1 To 10
            If (gg1 Mod sai) = 0 And (gg2 Mod sai) = 0 Then
                gg3 = sai
            End If
        Next
        gg1 = gg1 / gg3
        gg2 = gg2 / gg3
        b = gg1
        e = gg2

        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If
        f = rnd.Next(1, 10)

        'c/f
        gg1 = c
        gg2 = f
        gg3 = 1
        For sai = 1 To 10
            If (gg1 Mod sai) = 0 And (gg2 Mod sai) = 0 Then
                gg3 = sai
            End If
        Next
        gg1 = gg1 / gg3
        gg2 = gg2 / gg3
        c = gg1
        f = gg2

        '(b*c)/(e*f)
        gg1 = b * c
        gg2 = e * f
        gg3 = 1
        For sai = 1 To 100
            If (gg1 Mod sai) = 0 And (gg2 Mod sai) = 0 Then
                gg3 = sai
            End If
        Next
        gg1 = gg1 / gg3
        gg2 = gg2 / gg3
        a = gg1
        d = gg2

        If d = 1 Then
            Select Case a
                Case Is < -1
                    bunsi = a.ToString & henA & henB
                    aruhunsi = (-1 * a).ToString & "× " & henA & "× " & henB
                Case -1
                    bunsi = "-" & henA & henB
                    aruhunsi = henA & "× " & henB
                Case 1
                    bunsi = henA & henB
                    aruhunsi = henA & "× " & henB
                Case Is > 1
                    bunsi = a.ToString & henA & henB
                    aruhunsi = a.ToString & "× " & henA & "× " & henB
            End Select

            arubunsi = ""
        Else
            If a < 0 Then
                bunsi = "-#" & Math.Abs(a).ToString & "/" & gg2.ToString & "#" & henA & henB
                aruhunsi = Math.Abs(a).ToString & "× " & henA & "× " & henB
                arubunsi = gg2.ToString
                If Math.Abs(a) = 1 Then
                    aruhunsi = henA & "× " & henB
                End If
            Else
                bunsi = "#" & Math.Abs(a).ToString & "/" & gg2.ToString & "#" & henA & henB
                aruhunsi = Math.Abs(a).ToString & "× " & henA & "× " & henB
                arubunsi = gg2.ToString
                If Math.Abs(a) = 1 Then
                    aruhunsi = henA & "× " & henB
                End If
            End If

        End If

        ' The divisor is built on henA here; otherwise the strings follow the same layout as in
        ' Siki39.
        If e = 1 Then
            Select Case b
                Case Is < -1
                    bunbo = "(" & b.ToString & henA & ")"
                    zero = "Í-#1/" & Math.Abs(b).ToString & henA & "#Ì"
                    arubunbo = ""
                    zhenai = Math.Abs(b).ToString & "× " & henA
                Case -1
                    bunbo = "(-" & henA & ")"
                    zero = "Í-#1/" & henA & "#Ì"
                    arubunbo = ""
                    zhenai = henA
                Case 1
                    bunbo = henA
                    zero = "#1/" & henA & "#"
                    arubunbo = ""
                    zhenai = henA
                Case Is > 1
                    bunbo = b.ToString & henA
                    zero = "#1/" & Math.Abs(b).ToString & henA & "#"
                    arubunbo = ""
                    zhenai = Math.Abs(b).ToString & "× " & henA
            End Select
        Else
            If b < 0 Then
                ' For b = -3 and e = 2 this gives Í-#3/2#xÌ, with reciprocal Í-#2/3x#Ì.
                bunbo = "Í-#" & Math.Abs(b).ToString & "/" & e.ToString & "#" & henA & "Ì"
                zero = "Í-#" & e.ToString & "/" & Math.Abs(b).ToString & henA & "#Ì"
                arubunbo = e.ToString
                zhenai = Math.Abs(b).ToString & "× " & henA
                If Math.Abs(b) = 1 Then
                    zhenai = henA
                    zero = "Í-#" & e.ToString & "/" & henA & "#Ì"
                End If
            Else
                bunbo = "#" & Math.Abs(b).ToString & "/" & e.ToString & "#" & henA
                zero = "#" & e.ToString & "/" & Math.Abs(b).ToString & henA & "#"
                arubunbo = e.ToString
                zhenai = Math.Abs(b).ToString & "× " & henA
                If Math.Abs(b) = 1 Then
                    zhenai = henA
                    zero = "#" & e.ToString & "/" & henA & "#"
                End If
            End If
        End If
        monst0 = bunsi & "÷" & bunbo


        ' The answer carries henB, the letter left after henA cancels.
        If f = 1 Then
            Select Case c
                Case Is < -1
                    mkota0 = c.ToString & henB
                Case -1
                    mkota0 = "-" & henB
                Case 1
                    mkota0 = henB
                Case Is > 1
                    mkota0 = c.ToString & henB
            End Select
        Else
            If c < 0 Then
                mkota0 = "-#" & Math.Abs(c).ToString & "/" & f.ToString & "#" & henB
            Else
                mkota0 = "#" & Math.Abs(c).ToString & "/" & f.ToString & "#" & henB
            End If
        End If
        stkota0 = bunsi & "×" & zero

        ' Whether e and d are present decides which of the four layouts is used, exactly as in
        ' Siki39. An empty arubunbo or arubunsi means that factor is 1 and is omitted.
        If a * b < 0 Then


            If arubunbo = "" Then
                If arubunsi = "" Then
                    stkota1 = "-#" & aruhunsi & "/" & zhenai & "#"
                Else
                    stkota1 = "-#" & aruhunsi & "/" & arubunsi & "× " & zhenai & "#"
                End If
            Else
                If arubunsi = "" Then
                    stkota1 = "-#" & aruhunsi & "× " & arubunbo & "/" & zhenai & "#"
                Else
                    stkota1 = "-#" & aruhunsi & "× " & arubunbo & "/" & arubunsi & "× " & zhenai & "#"
                End If
            End If
        Else
            If arubunbo = "" Then
                If arubunsi = "" Then
                    stkota1 = "#" & aruhunsi & "/" & zhenai & "#"
                Else
                    stkota1 = "#" & aruhunsi & "/" & arubunsi & "× " & zhenai & "#"
                End If
            Else
                If arubunsi = "" Then
                    stkota1 = "#" & aruhunsi & "× " & arubunbo & "/" & zhenai & "#"
                Else
                    stkota1 = "#" & aruhunsi & "× " & arubunbo & "/" & arubunsi & "× " & zhenai & "#"
                End If
            End If

        End If

        stkota2 = mkota0


    End Sub

End Class
