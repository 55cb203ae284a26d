' Generates random exercises that divide one monomial by another, with a different letter pattern
' in each method. Each method picks the letters and draws a reduced signed fraction for the
' divisor's coefficient and another for the answer's coefficient. It multiplies the two to get the
' dividend's coefficient, so the quotient comes out exactly. It then renders text with inline
' markup into shared fields: monst(0) gets the instruction ("Compute the following."), monst0 the
' problem, stkota0 and stkota1 two working steps, and stkota2 the answer built in mkota0. Each
' method calls syoki before writing these fields and sets miti(1) to 1.
Partial Public Class Form104
    Inherits Form

    ''' <summary>
    ''' Builds a problem of the form (coefficient)x^ ÷ (coefficient)x whose answer is
    ''' (coefficient)x; "^" after a letter is paired in the expanded working with two copies of that
    ''' letter. Worked example: divisor -6/4 reduces to -3/2 and answer 4/6 to 2/3. Their product
    ''' -6/6 reduces to -1/1, so the problem reads "-x^÷Í-#3/2#xÌ" and the answer "#2/3#x".
    ''' </summary>
    Sub Siki41()
        syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        ' Roles of the strings: mie1 is the dividend as shown and mie21 its coefficient and
        ' letters as "× "-separated factors. mie4 is its denominator, or empty when that is 1.
        ' mie5 is the divisor as shown and mie51 its reciprocal. mie61 is the divisor's
        ' denominator, or empty when 1, and tenmieba2 the divisor's magnitude and letters as
        ' factors.
        Dim mie1, mie2, mie3, mie4, mie5, mie6 As String
        mie1 = ""
        mie2 = ""
        Dim mie21 = ""
        mie3 = ""
        mie4 = ""
        mie5 = ""
        mie6 = ""
        Dim mie51 = ""
        Dim mie61 = ""
        Dim tenmieba2 = ""

        Dim num1, num2, num3, num4, num5, num6, num7, num8, num9 As Integer

        ' Next's upper bound is exclusive, so suuzi0 is 0..8. The first branch covers eight of the
        ' nine values (x and y) and the ElseIf the remaining one (a and b), so one of the two
        ' pairs is always chosen.
        Dim suuzi0 = rnd.Next(0, 9)


        If 0 <= suuzi0 And suuzi0 <= 7 Then
            mie2 = "x"
            mie3 = "y"
        ElseIf suuzi0 = 8 Then
            mie2 = "a"
            mie3 = "b"
        End If

        ' Divisor coefficient num2/num5: the numerator is 1..9 and its sign is flipped when
        ' Next(0, 2) returns 0. The denominator is 1..9 and stays positive, so the sign of every
        ' fraction here lives in its numerator.
        num2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then num2 = -1 * num2
        num5 = rnd.Next(1, 10)
        num7 = num2
        num8 = num5
        num9 = 1
        ' Keeps the largest i up to 10 that divides both values, which is their greatest common
        ' divisor because both magnitudes are at most 9. VB's Mod keeps the sign of the dividend,
        ' so a negative numerator tests the same as its magnitude, e.g. -6 Mod 3 = 0.
        For i = 1 To 10
            If num7 Mod i = 0 And num8 Mod i = 0 Then
                num9 = i
            End If
        Next
        ' "/" produces a Double that is converted back to Integer on assignment; the result is
        ' exact because num9 divides both values. For example, -6/4 with num9 = 2 becomes -3/2.
        num7 = num7 / num9
        num8 = num8 / num9
        num2 = num7
        num5 = num8

        ' Same draw and reduction for the answer's coefficient num3/num6. num7, num8 and num9 are
        ' reused as scratch, so this block must come after num2 and num5 have taken their reduced
        ' values.
        num3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then num3 = -1 * num3
        num6 = rnd.Next(1, 10)
        num7 = num3
        num8 = num6
        num9 = 1
        For i = 1 To 10
            If num7 Mod i = 0 And num8 Mod i = 0 Then
                num9 = i
            End If
        Next
        num7 = num7 / num9
        num8 = num8 / num9
        num3 = num7
        num6 = num8

        ' The dividend coefficient num1/num4 is (num2/num5)×(num3/num6), so dividing it by the
        ' divisor gives exactly num3/num6. The magnitudes can reach 81, which is why this GCD loop
        ' runs to 100. Example: (-3/2)(2/3) = -6/6, the GCD is 6, and the result is -1/1. num1 is
        ' never 0 because neither factor is.
        num7 = num2 * num3
        num8 = num5 * num6
        num9 = 1
        For i = 1 To 100
            If num7 Mod i = 0 And num8 Mod i = 0 Then
                num9 = i
            End If
        Next
        num7 = num7 / num9
        num8 = num8 / num9
        num1 = num7
        num4 = num8

        ' When num4 is 1 the coefficient is written as an integer, with ±1 reduced to a bare sign.
        ' Otherwise it is written as "#|num1|/num4#", with "-" in front if negative. An empty mie4
        ' is what later selects the working step without a dividend denominator.
        Select Case num4
            Case 1 '分母が1
                Select Case num1
                    Case Is < -1
                        mie1 = num1.ToString & mie2 & "^"
                        mie21 = (-1 * num1).ToString & "× " & mie2 & "× " & mie2
                    Case -1
                        mie1 = "-" & mie2 & "^"
                        mie21 = mie2 & "× " & mie2
                    Case 1
                        mie1 = mie2 & "^"
                        mie21 = mie2 & "× " & mie2
                    Case Is > 1
                        mie1 = num1.ToString & mie2 & "^"
                        mie21 = num1.ToString & "× " & mie2 & "× " & mie2
                End Select
                mie4 = ""
            Case Else
                If num1 < 0 Then
                    mie1 = "-#" + Math.Abs(num1).ToString & "/" & num4.ToString & "#" & mie2 & "^"
                    mie21 = (Math.Abs(num1)).ToString & "× " & mie2 & "× " & mie2
                    mie4 = num4.ToString
                    ' A magnitude of 1 is left out of the expanded factors: -1/3 gives mie21 "x×
                    ' x", not "1× x× x".
                    If Math.Abs(num1) = 1 Then
                        mie21 = mie2 & "× " & mie2
                    End If
                Else
                    mie1 = "#" + Math.Abs(num1).ToString & "/" & num4.ToString & "#" & mie2 & "^"
                    mie21 = (Math.Abs(num1)).ToString & "× " & mie2 & "× " & mie2
                    mie4 = num4.ToString
                    If Math.Abs(num1) = 1 Then
                        mie21 = mie2 & "× " & mie2
                    End If
                End If
        End Select

        ' The divisor is shown in mie5; a negative integer divisor is wrapped in "(" ")" and a
        ' negative fraction in "Í"…"Ì". mie51 is the reciprocal num5/num2, with the letter moved
        ' into its denominator. For the next step, num5 (when not 1) goes to mie61 to join the
        ' numerator, and |num2| with the letter goes to tenmieba2 for the denominator.
        Select Case num5
            Case 1
                Select Case num2
                    Case Is < -1
                        ' e.g. num2 = -4 gives mie5 "(-4x)", mie51 "Í-#1/4x#Ì" and tenmieba2 "4×
                        ' x".
                        mie5 = "(" & num2.ToString & mie2 & ")"
                        mie51 = "Í" & "-#1/" & Math.Abs(num2).ToString & mie2 & "#" & "Ì"
                        mie61 = ""
                        tenmieba2 = (Math.Abs(num2)).ToString & "× " & mie2
                    Case -1
                        mie5 = "(-" & mie2 & ")"
                        mie51 = "Í" & "-#1/" & mie2 & "#" & "Ì"
                        mie61 = ""
                        tenmieba2 = mie2
                    Case 1
                        mie5 = mie2
                        mie51 = "#1/" & mie2 & "#"
                        mie61 = ""
                        tenmieba2 = mie2
                    Case Is > 1
                        mie5 = num2.ToString & mie2
                        mie51 = "#1/" & Math.Abs(num2).ToString & mie2 & "#"
                        mie61 = ""
                        tenmieba2 = (Math.Abs(num2)).ToString & "× " & mie2
                End Select
            Case Else
                If num2 < 0 Then
                    ' e.g. -3/2 gives mie5 "Í-#3/2#xÌ" and mie51 "Í-#2/3x#Ì", with mie61 "2" and
                    ' tenmieba2 "3× x".
                    mie5 = "Í" & "-#" & Math.Abs(num2).ToString & "/" & num5.ToString & "#" & mie2 & "Ì"
                    mie51 = "Í" & "-#" & num5.ToString & "/" & Math.Abs(num2).ToString & mie2 & "#" & "Ì"
                    mie61 = num5.ToString
                    tenmieba2 = (Math.Abs(num2)).ToString & "× " & mie2
                    ' With |num2| = 1 the 1 is dropped from the reciprocal and from the expanded
                    ' factors: -1/5 gives mie51 "Í-#5/x#Ì" and tenmieba2 "x".
                    If Math.Abs(num2) = 1 Then
                        tenmieba2 = mie2
                        mie51 = "Í" & "-#" & num5.ToString & "/" & mie2 & "#" & "Ì"
                    End If
                Else
                    mie5 = "#" & Math.Abs(num2).ToString & "/" & num5.ToString & "#" & mie2
                    mie51 = "#" & num5.ToString & "/" & Math.Abs(num2).ToString & mie2 & "#"
                    mie61 = num5.ToString
                    tenmieba2 = (Math.Abs(num2)).ToString & "× " & mie2
                    If Math.Abs(num2) = 1 Then
                        tenmieba2 = mie2
                        mie51 = "#" & num5.ToString & "/" & mie2 & "#"
                    End If
                End If
        End Select
        ' The problem is the dividend, "÷", then the divisor, e.g. "-x^÷Í-#3/2#xÌ" in the worked
        ' example.
        monst0 = mie1 & "÷" & mie5

        Select Case num3
            Case Is < -1
                mkota0 = num3.ToString & mie2
            Case -1
                mkota0 = "-" & mie2
            Case 1
                mkota0 = mie2
            Case Is > 1
                mkota0 = num3.ToString & mie2
        End Select
        ' When num6 is 1 the answer coefficient is an integer, with ±1 shown as a bare sign.
        ' Otherwise it is "#|num3|/num6#" with a leading "-" if negative. The letter always
        ' follows, so 2/3 yields "#2/3#x".
        If num6 = 1 Then
            Select Case num3
                Case Is < -1
                    mkota0 = num3.ToString & mie2
                Case -1
                    mkota0 = "-" & mie2
                Case 1
                    mkota0 = mie2
                Case Is > 1
                    mkota0 = num3.ToString & mie2
            End Select
        Else

            If num3 < 0 Then
                mkota0 = "-#" & Math.Abs(num3).ToString & "/" & num6.ToString & "#" & mie2
            Else
                mkota0 = "#" & Math.Abs(num3).ToString & "/" & num6.ToString & "#" & mie2
            End If
        End If
        ' First working step: the division rewritten as multiplication by the reciprocal, e.g.
        ' "-x^×Í-#2/3x#Ì".
        stkota0 = mie1 + "×" + mie51

        ' Second step: a single fraction. It is negative exactly when num1 and num2 differ in
        ' sign, since num4 and num5 are positive. The numerator is mie21 times mie61 and the
        ' denominator mie4 times tenmieba2. The four branches only leave out whichever of mie61
        ' and mie4 is empty, so no stray "× " appears. Example: -1/1 divided by -3/2 gives "#x× x×
        ' 2/3× x#".
        If num1 * num2 < 0 Then
            If mie61 = "" Then
                If mie4 = "" Then
                    stkota1 = "-#" & mie21 & "/" & tenmieba2 & "#"
                Else
                    stkota1 = "-#" & mie21 & "/" & mie4 & "× " & tenmieba2 & "#"
                End If
            Else
                If mie4 = "" Then
                    stkota1 = "-#" & mie21 & "× " & mie61 & "/" & tenmieba2 & "#"
                Else
                    stkota1 = "-#" & mie21 & "× " & mie61 & "/" & mie4 & "× " & tenmieba2 & "#"
                End If
            End If
        Else
            If mie61 = "" Then
                If mie4 = "" Then
                    stkota1 = "#" & mie21 & "/" & tenmieba2 & "#"
                Else
                    stkota1 = "#" & mie21 & "/" & mie4 & "× " & tenmieba2 & "#"
                End If
            Else
                If mie4 = "" Then
                    stkota1 = "#" & mie21 & "× " & mie61 & "/" & tenmieba2 & "#"
                Else
                    stkota1 = "#" & mie21 & "× " & mie61 & "/" & mie4 & "× " & tenmieba2 & "#"
                End If
            End If
        End If

        ' The answer built above becomes the final step.
        stkota2 = mkota0

    End Sub
    ''' <summary>
    ''' Same construction as Siki41, except the dividend carries "~", paired in the expanded factors
    ''' with three copies of the letter, and the answer carries "^". Example: divisor 1/1 and answer
    ''' 2/1 give the problem "2x~÷x", working "#2× x× x× x/x#" and answer "2x^".
    ''' </summary>
    Sub Siki42()
        syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim mie1, mie2, mie3, mie4, mie5, mie6 As String
        mie1 = ""
        mie2 = ""
        Dim mie21 = ""
        mie3 = ""
        mie4 = ""
        mie5 = ""
        mie6 = ""
        Dim mie51 = ""
        Dim mie61 = ""
        Dim tenmieba2 = ""

        Dim num1, num2, num3, num4, num5, num6, num7, num8, num9 As Integer

        Dim suuzi0 = rnd.Next(0, 9)


        If 0 <= suuzi0 And suuzi0 <= 7 Then
            mie2 = "x"
            mie3 = "y"
        ElseIf suuzi0 = 8 Then
            mie2 = "a"
            mie3 = "b"
        End If

        num2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then num2 = -1 * num2
        num5 = rnd.Next(1, 10)
        num7 = num2
        num8 = num5
        num9 = 1
        For i = 1 To 10
            If num7 Mod i = 0 And num8 Mod i = 0 Then
                num9 = i
            End If
        Next
        num7 = num7 / num9
        num8 = num8 / num9
        num2 = num7
        num5 = num8

        num3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then num3 = -1 * num3
        num6 = rnd.Next(1, 10)
        num7 = num3
        num8 = num6
        num9 = 1
        For i = 1 To 10
            If num7 Mod i = 0 And num8 Mod i = 0 Then
                num9 = i
            End If
        Next
        num7 = num7 / num9
        num8 = num8 / num9
        num3 = num7
        num6 = num8

        num7 = num2 * num3
        num8 = num5 * num6
        num9 = 1
        For i = 1 To 100
            If num7 Mod i = 0 And num8 Mod i = 0 Then
                num9 = i
            End If
        Next
        num7 = num7 / num9
        num8 = num8 / num9
        num1 = num7
        num4 = num8

        Select Case num4
            Case 1 '分母が1
                Select Case num1
                    Case Is < -1
                        ' Three letter factors in mie21 match the "~" written after the letter in
                        ' mie1.
                        mie1 = num1.ToString & mie2 & "~"
                        mie21 = (-1 * num1).ToString & "× " & mie2 & "× " & mie2 & "× " & mie2
                    Case -1
                        mie1 = "-" & mie2 & "~"
                        mie21 = mie2 & "× " & mie2 & "× " & mie2
                    Case 1
                        mie1 = mie2 & "~"
                        mie21 = mie2 & "× " & mie2 & "× " & mie2
                    Case Is > 1
                        mie1 = num1.ToString & mie2 & "~"
                        mie21 = num1.ToString & "× " & mie2 & "× " & mie2 & "× " & mie2
                End Select
                mie4 = ""
            Case Else
                If num1 < 0 Then
                    mie1 = "-#" + Math.Abs(num1).ToString & "/" & num4.ToString & "#" & mie2 & "~"
                    mie21 = (Math.Abs(num1)).ToString & "× " & mie2 & "× " & mie2 & "× " & mie2
                    mie4 = num4.ToString
                    If Math.Abs(num1) = 1 Then
                        mie21 = mie2 & "× " & mie2 & "× " & mie2
                    End If
                Else
                    mie1 = "#" + Math.Abs(num1).ToString & "/" & num4.ToString & "#" & mie2 & "~"
                    mie21 = (Math.Abs(num1)).ToString & "× " & mie2 & "× " & mie2 & "× " & mie2
                    mie4 = num4.ToString
                    If Math.Abs(num1) = 1 Then
                        mie21 = mie2 & "× " & mie2 & "× " & mie2
                    End If
                End If
        End Select

        Select Case num5
            Case 1
                Select Case num2
                    Case Is < -1
                        ' The divisor is still the single letter, so the divisor strings are the
                        ' same as in Siki41.
                        mie5 = "(" & num2.ToString & mie2 & ")"
                        mie51 = "Í" & "-#1/" & Math.Abs(num2).ToString & mie2 & "#" & "Ì"
                        mie61 = ""
                        tenmieba2 = (Math.Abs(num2)).ToString & "× " & mie2
                    Case -1
                        mie5 = "(-" & mie2 & ")"
                        mie51 = "Í" & "-#1/" & mie2 & "#" & "Ì"
                        mie61 = ""
                        tenmieba2 = mie2
                    Case 1
                        mie5 = mie2
                        mie51 = "#1/" & mie2 & "#"
                        mie61 = ""
                        tenmieba2 = mie2
                    Case Is > 1
                        mie5 = num2.ToString & mie2
                        mie51 = "#1/" & Math.Abs(num2).ToString & mie2 & "#"
                        mie61 = ""
                        tenmieba2 = (Math.Abs(num2)).ToString & "× " & mie2
                End Select
            Case Else
                If num2 < 0 Then
                    mie5 = "Í" & "-#" & Math.Abs(num2).ToString & "/" & num5.ToString & "#" & mie2 & "Ì"
                    mie51 = "Í" & "-#" & num5.ToString & "/" & Math.Abs(num2).ToString & mie2 & "#" & "Ì"
                    mie61 = num5.ToString
                    tenmieba2 = (Math.Abs(num2)).ToString & "× " & mie2
                    If Math.Abs(num2) = 1 Then
                        tenmieba2 = mie2
                        mie51 = "Í" & "-#" & num5.ToString & "/" & mie2 & "#" & "Ì"
                    End If
                Else
                    mie5 = "#" & Math.Abs(num2).ToString & "/" & num5.ToString & "#" & mie2
                    mie51 = "#" & num5.ToString & "/" & Math.Abs(num2).ToString & mie2 & "#"
                    mie61 = num5.ToString
                    tenmieba2 = (Math.Abs(num2)).ToString & "× " & mie2
                    If Math.Abs(num2) = 1 Then
                        tenmieba2 = mie2
                        mie51 = "#" & num5.ToString & "/" & mie2 & "#"
                    End If
                End If
        End Select
        monst0 = mie1 & "÷" & mie5

        ' The answer carries "^", two letter factors, which is three over one after cancelling the
        ' divisor's letter. For 2/3 it reads "#2/3#x^".
        If num6 = 1 Then
            Select Case num3
                Case Is < -1
                    mkota0 = num3.ToString & mie2 & "^"
                Case -1
                    mkota0 = "-" & mie2 & "^"
                Case 1
                    mkota0 = mie2 & "^"
                Case Is > 1
                    mkota0 = num3.ToString & mie2 & "^"
            End Select
        Else

            If num3 < 0 Then
                mkota0 = "-#" & Math.Abs(num3).ToString & "/" & num6.ToString & "#" & mie2 & "^"
            Else
                mkota0 = "#" & Math.Abs(num3).ToString & "/" & num6.ToString & "#" & mie2 & "^"
            End If
        End If
        ' Same reciprocal step as Siki41, e.g. "2x~×#1/x#" for divisor x.
        stkota0 = mie1 + "×" + mie51

        ' Sign and layout rules of the second step are identical to Siki41; only mie21 differs in
        ' how many letter factors it lists.
        If num1 * num2 < 0 Then
            If mie61 = "" Then
                If mie4 = "" Then
                    stkota1 = "-#" & mie21 & "/" & tenmieba2 & "#"
                Else
                    stkota1 = "-#" & mie21 & "/" & mie4 & "× " & tenmieba2 & "#"
                End If
            Else
                If mie4 = "" Then
                    stkota1 = "-#" & mie21 & "× " & mie61 & "/" & tenmieba2 & "#"
                Else
                    stkota1 = "-#" & mie21 & "× " & mie61 & "/" & mie4 & "× " & tenmieba2 & "#"
                End If
            End If
        Else
            If mie61 = "" Then
                If mie4 = "" Then
                    stkota1 = "#" & mie21 & "/" & tenmieba2 & "#"
                Else
                    stkota1 = "#" & mie21 & "/" & mie4 & "× " & tenmieba2 & "#"
                End If
            Else
                If mie4 = "" Then
                    stkota1 = "#" & mie21 & "× " & mie61 & "/" & tenmieba2 & "#"
                Else
                    stkota1 = "#" & mie21 & "× " & mie61 & "/" & mie4 & "× " & tenmieba2 & "#"
                End If
            End If
        End If

        stkota2 = mkota0

    End Sub
    ''' <summary>
    ''' The dividend and divisor both carry the product of the two letters, so these cancel and the
    ''' answer is the number num3/num6 alone. Example: divisor 3/1 and answer -1/2 give the dividend
    ''' -3/2, the problem "-#3/2#xy÷3xy" and the answer "-#1/2#".
    ''' </summary>
    Sub Siki43()
        syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim mie1, mie2, mie3, mie4, mie5, mie6 As String
        mie1 = ""
        mie2 = ""
        Dim mie21 = ""
        mie3 = ""
        mie4 = ""
        mie5 = ""
        mie6 = ""
        Dim mie51 = ""
        Dim mie61 = ""
        Dim tenmieba2 = ""

        Dim num1, num2, num3, num4, num5, num6, num7, num8, num9 As Integer

        Dim suuzi0 = rnd.Next(0, 9)


        If 0 <= suuzi0 And suuzi0 <= 7 Then
            mie2 = "x"
            mie3 = "y"
        ElseIf suuzi0 = 8 Then
            mie2 = "a"
            mie3 = "b"
        End If

        num2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then num2 = -1 * num2
        num5 = rnd.Next(1, 10)
        num7 = num2
        num8 = num5
        num9 = 1
        For i = 1 To 10
            If num7 Mod i = 0 And num8 Mod i = 0 Then
                num9 = i
            End If
        Next
        num7 = num7 / num9
        num8 = num8 / num9
        num2 = num7
        num5 = num8

        num3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then num3 = -1 * num3
        num6 = rnd.Next(1, 10)
        num7 = num3
        num8 = num6
        num9 = 1
        For i = 1 To 10
            If num7 Mod i = 0 And num8 Mod i = 0 Then
                num9 = i
            End If
        Next
        num7 = num7 / num9
        num8 = num8 / num9
        num3 = num7
        num6 = num8

        num7 = num2 * num3
        num8 = num5 * num6
        num9 = 1
        For i = 1 To 100
            If num7 Mod i = 0 And num8 Mod i = 0 Then
                num9 = i
            End If
        Next
        num7 = num7 / num9
        num8 = num8 / num9
        num1 = num7
        num4 = num8

        Select Case num4
            Case 1 '分母が1
                Select Case num1
                    Case Is < -1
                        ' The letters appear side by side in the shown terms and as "× "-separated
                        ' factors in mie21, e.g. -3 gives "-3xy" and "3× x× y".
                        mie1 = num1.ToString & mie2 & mie3
                        mie21 = (-1 * num1).ToString & "× " & mie2 & "× " & mie3
                    Case -1
                        mie1 = "-" & mie2 & mie3
                        mie21 = mie2 & "× " & mie3
                    Case 1
                        mie1 = mie2 & mie3
                        mie21 = mie2 & "× " & mie3
                    Case Is > 1
                        mie1 = num1.ToString & mie2 & mie3
                        mie21 = num1.ToString & "× " & mie2 & "× " & mie3
                End Select
                mie4 = ""
            Case Else
                If num1 < 0 Then
                    mie1 = "-#" + Math.Abs(num1).ToString & "/" & num4.ToString & "#" & mie2 & mie3
                    mie21 = (Math.Abs(num1)).ToString & "× " & mie2 & "× " & mie3
                    mie4 = num4.ToString
                    If Math.Abs(num1) = 1 Then
                        mie21 = mie2 & "× " & mie3
                    End If
                Else
                    mie1 = "#" + Math.Abs(num1).ToString & "/" & num4.ToString & "#" & mie2 & mie3
                    mie21 = (Math.Abs(num1)).ToString & "× " & mie2 & "× " & mie3
                    mie4 = num4.ToString
                    If Math.Abs(num1) = 1 Then
                        mie21 = mie2 & "× " & mie3
                    End If
                End If
        End Select

        Select Case num5
            Case 1
                Select Case num2
                    Case Is < -1
                        ' The divisor carries both letters too, so tenmieba2 lists both and the
                        ' second step has matching factors above and below.
                        mie5 = "(" & num2.ToString & mie2 & mie3 & ")"
                        mie51 = "Í" & "-#1/" & Math.Abs(num2).ToString & mie2 & mie3 & "#" & "Ì"
                        mie61 = ""
                        tenmieba2 = (Math.Abs(num2)).ToString & "× " & mie2 & "× " & mie3
                    Case -1
                        mie5 = "(-" & mie2 & mie3 & ")"
                        mie51 = "Í" & "-#1/" & mie2 & mie3 & "#" & "Ì"
                        mie61 = ""
                        tenmieba2 = mie2 & "× " & mie3
                    Case 1
                        mie5 = mie2 & mie3
                        mie51 = "#1/" & mie2 & mie3 & "#"
                        mie61 = ""
                        tenmieba2 = mie2 & "× " & mie3
                    Case Is > 1
                        mie5 = num2.ToString & mie2 & mie3
                        mie51 = "#1/" & Math.Abs(num2).ToString & mie2 & mie3 & "#"
                        mie61 = ""
                        tenmieba2 = (Math.Abs(num2)).ToString & "× " & mie2 & "× " & mie3
                End Select
            Case Else
                If num2 < 0 Then
                    mie5 = "Í" & "-#" & Math.Abs(num2).ToString & "/" & num5.ToString & "#" & mie2 & mie3 & "Ì"
                    mie51 = "Í" & "-#" & num5.ToString & "/" & Math.Abs(num2).ToString & mie2 & mie3 & "#" & "Ì"
                    mie61 = num5.ToString
                    tenmieba2 = (Math.Abs(num2)).ToString & "× " & mie2 & "× " & mie3
                    If Math.Abs(num2) = 1 Then
                        tenmieba2 = mie2 & "× " & mie3
                        mie51 = "Í" & "-#" & num5.ToString & "/" & mie2 & mie3 & "#" & "Ì"
                    End If
                Else
                    mie5 = "#" & Math.Abs(num2).ToString & "/" & num5.ToString & "#" & mie2 & mie3
                    mie51 = "#" & num5.ToString & "/" & Math.Abs(num2).ToString & mie2 & mie3 & "#"
                    mie61 = num5.ToString
                    tenmieba2 = (Math.Abs(num2)).ToString & "× " & mie2 & "× " & mie3
                    If Math.Abs(num2) = 1 Then
                        tenmieba2 = mie2 & "× " & mie3
                        mie51 = "#" & num5.ToString & "/" & mie2 & mie3 & "#"
                    End If
                End If
        End Select
        monst0 = mie1 & "÷" & mie5

        ' With no letter after it, an integer answer is written in full, so ±1 appears as "1" or
        ' "-1", not as a bare sign.
        If num6 = 1 Then
            mkota0 = num3.ToString
        Else

            If num3 < 0 Then
                ' A fractional answer has no letter after the closing "#", e.g. "-#1/2#".
                mkota0 = "-#" & Math.Abs(num3).ToString & "/" & num6.ToString & "#"
            Else
                mkota0 = "#" & Math.Abs(num3).ToString & "/" & num6.ToString & "#"
            End If
        End If
        stkota0 = mie1 + "×" + mie51

        ' Same sign and layout choice as the other methods. For the example above it gives "-#3×
        ' x× y/2× 3× x× y#".
        If num1 * num2 < 0 Then
            If mie61 = "" Then
                If mie4 = "" Then
                    stkota1 = "-#" & mie21 & "/" & tenmieba2 & "#"
                Else
                    stkota1 = "-#" & mie21 & "/" & mie4 & "× " & tenmieba2 & "#"
                End If
            Else
                If mie4 = "" Then
                    stkota1 = "-#" & mie21 & "× " & mie61 & "/" & tenmieba2 & "#"
                Else
                    stkota1 = "-#" & mie21 & "× " & mie61 & "/" & mie4 & "× " & tenmieba2 & "#"
                End If
            End If
        Else
            If mie61 = "" Then
                If mie4 = "" Then
                    stkota1 = "#" & mie21 & "/" & tenmieba2 & "#"
                Else
                    stkota1 = "#" & mie21 & "/" & mie4 & "× " & tenmieba2 & "#"
                End If
            Else
                If mie4 = "" Then
                    stkota1 = "#" & mie21 & "× " & mie61 & "/" & tenmieba2 & "#"
                Else
                    stkota1 = "#" & mie21 & "× " & mie61 & "/" & mie4 & "× " & tenmieba2 & "#"
                End If
            End If
        End If

        stkota2 = mkota0

    End Sub
    ''' <summary>
    ''' The dividend has the first letter twice and the second once ("x^y"). The divisor has each
    ''' letter once, so the answer keeps only the first letter. Example: divisor -2/1 and answer 3/1
    ''' give the dividend -6/1, the problem "-6x^y÷(-2xy)" and the answer "3x".
    ''' </summary>
    Sub Siki44()
        syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim mie1, mie2, mie3, mie4, mie5, mie6 As String
        mie1 = ""
        mie2 = ""
        Dim mie21 = ""
        mie3 = ""
        mie4 = ""
        mie5 = ""
        mie6 = ""
        Dim mie51 = ""
        Dim mie61 = ""
        Dim tenmieba2 = ""

        Dim num1, num2, num3, num4, num5, num6, num7, num8, num9 As Integer

        Dim suuzi0 = rnd.Next(0, 9)


        If 0 <= suuzi0 And suuzi0 <= 7 Then
            mie2 = "x"
            mie3 = "y"
        ElseIf suuzi0 = 8 Then
            mie2 = "a"
            mie3 = "b"
        End If

        num2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then num2 = -1 * num2
        num5 = rnd.Next(1, 10)
        num7 = num2
        num8 = num5
        num9 = 1
        For i = 1 To 10
            If num7 Mod i = 0 And num8 Mod i = 0 Then
                num9 = i
            End If
        Next
        num7 = num7 / num9
        num8 = num8 / num9
        num2 = num7
        num5 = num8

        num3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then num3 = -1 * num3
        num6 = rnd.Next(1, 10)
        num7 = num3
        num8 = num6
        num9 = 1
        For i = 1 To 10
            If num7 Mod i = 0 And num8 Mod i = 0 Then
                num9 = i
            End If
        Next
        num7 = num7 / num9
        num8 = num8 / num9
        num3 = num7
        num6 = num8

        num7 = num2 * num3
        num8 = num5 * num6
        num9 = 1
        For i = 1 To 100
            If num7 Mod i = 0 And num8 Mod i = 0 Then
                num9 = i
            End If
        Next
        num7 = num7 / num9
        num8 = num8 / num9
        num1 = num7
        num4 = num8

        Select Case num4
            Case 1 '分母が1
                Select Case num1
                    Case Is < -1
                        ' mie21 lists mie2 twice and mie3 once, matching "^" being attached to
                        ' mie2 only.
                        mie1 = num1.ToString & mie2 & "^" & mie3
                        mie21 = (-1 * num1).ToString & "× " & mie2 & "× " & mie2 & "× " & mie3
                    Case -1
                        mie1 = "-" & mie2 & "^" & mie3
                        mie21 = mie2 & "× " & mie2 & "× " & mie3
                    Case 1
                        mie1 = mie2 & "^" & mie3
                        mie21 = mie2 & "× " & mie2 & "× " & mie3
                    Case Is > 1
                        mie1 = num1.ToString & mie2 & "^" & mie3
                        mie21 = num1.ToString & "× " & mie2 & "× " & mie2 & "× " & mie3
                End Select
                mie4 = ""
            Case Else
                If num1 < 0 Then
                    mie1 = "-#" + Math.Abs(num1).ToString & "/" & num4.ToString & "#" & mie2 & "^" & mie3
                    mie21 = (Math.Abs(num1)).ToString & "× " & mie2 & "× " & mie2 & "× " & mie3
                    mie4 = num4.ToString
                    If Math.Abs(num1) = 1 Then
                        mie21 = mie2 & "× " & mie2 & "× " & mie3
                    End If
                Else
                    mie1 = "#" + Math.Abs(num1).ToString & "/" & num4.ToString & "#" & mie2 & "^" & mie3
                    mie21 = (Math.Abs(num1)).ToString & "× " & mie2 & "× " & mie2 & "× " & mie3
                    mie4 = num4.ToString
                    If Math.Abs(num1) = 1 Then
                        mie21 = mie2 & "× " & mie2 & "× " & mie3
                    End If
                End If
        End Select

        Select Case num5
            Case 1
                Select Case num2
                    Case Is < -1
                        ' The divisor is the two-letter product, as in Siki43, so tenmieba2 lists
                        ' one of each letter.
                        mie5 = "(" & num2.ToString & mie2 & mie3 & ")"
                        mie51 = "Í" & "-#1/" & Math.Abs(num2).ToString & mie2 & mie3 & "#" & "Ì"
                        mie61 = ""
                        tenmieba2 = (Math.Abs(num2)).ToString & "× " & mie2 & "× " & mie3
                    Case -1
                        mie5 = "(-" & mie2 & mie3 & ")"
                        mie51 = "Í" & "-#1/" & mie2 & mie3 & "#" & "Ì"
                        mie61 = ""
                        tenmieba2 = mie2 & "× " & mie3
                    Case 1
                        mie5 = mie2 & mie3
                        mie51 = "#1/" & mie2 & mie3 & "#"
                        mie61 = ""
                        tenmieba2 = mie2 & "× " & mie3
                    Case Is > 1
                        mie5 = num2.ToString & mie2 & mie3
                        mie51 = "#1/" & Math.Abs(num2).ToString & mie2 & mie3 & "#"
                        mie61 = ""
                        tenmieba2 = (Math.Abs(num2)).ToString & "× " & mie2 & "× " & mie3
                End Select
            Case Else
                If num2 < 0 Then
                    mie5 = "Í" & "-#" & Math.Abs(num2).ToString & "/" & num5.ToString & "#" & mie2 & mie3 & "Ì"
                    mie51 = "Í" & "-#" & num5.ToString & "/" & Math.Abs(num2).ToString & mie2 & mie3 & "#" & "Ì"
                    mie61 = num5.ToString
                    tenmieba2 = (Math.Abs(num2)).ToString & "× " & mie2 & "× " & mie3
                    If Math.Abs(num2) = 1 Then
                        tenmieba2 = mie2 & "× " & mie3
                        mie51 = "Í" & "-#" & num5.ToString & "/" & mie2 & mie3 & "#" & "Ì"
                    End If
                Else
                    mie5 = "#" & Math.Abs(num2).ToString & "/" & num5.ToString & "#" & mie2 & mie3
                    mie51 = "#" & num5.ToString & "/" & Math.Abs(num2).ToString & mie2 & mie3 & "#"
                    mie61 = num5.ToString
                    tenmieba2 = (Math.Abs(num2)).ToString & "× " & mie2 & "× " & mie3
                    If Math.Abs(num2) = 1 Then
                        tenmieba2 = mie2 & "× " & mie3
                        mie51 = "#" & num5.ToString & "/" & mie2 & mie3 & "#"
                    End If
                End If
        End Select
        monst0 = mie1 & "÷" & mie5

        ' Only mie2 follows the answer coefficient, since x× x× y over x× y leaves a single x.
        If num6 = 1 Then
            Select Case num3
                Case Is < -1
                    mkota0 = num3.ToString & mie2
                Case -1
                    mkota0 = "-" & mie2
                Case 1
                    mkota0 = mie2
                Case Is > 1
                    mkota0 = num3.ToString & mie2
            End Select
        Else

            If num3 < 0 Then
                mkota0 = "-#" & Math.Abs(num3).ToString & "/" & num6.ToString & "#" & mie2
            Else
                mkota0 = "#" & Math.Abs(num3).ToString & "/" & num6.ToString & "#" & mie2
            End If
        End If
        ' The reciprocal step, e.g. "-6x^y×Í-#1/2xy#Ì" for the example above.
        stkota0 = mie1 + "×" + mie51

        ' Second step as in the other methods; for the example it gives "#6× x× x× y/2× x× y#",
        ' positive because -6 and -2 share a sign.
        If num1 * num2 < 0 Then
            If mie61 = "" Then
                If mie4 = "" Then
                    stkota1 = "-#" & mie21 & "/" & tenmieba2 & "#"
                Else
                    stkota1 = "-#" & mie21 & "/" & mie4 & "× " & tenmieba2 & "#"
                End If
            Else
                If mie4 = "" Then
                    stkota1 = "-#" & mie21 & "× " & mie61 & "/" & tenmieba2 & "#"
                Else
                    stkota1 = "-#" & mie21 & "× " & mie61 & "/" & mie4 & "× " & tenmieba2 & "#"
                End If
            End If
        Else
            If mie61 = "" Then
                If mie4 = "" Then
                    stkota1 = "#" & mie21 & "/" & tenmieba2 & "#"
                Else
                    stkota1 = "#" & mie21 & "/" & mie4 & "× " & tenmieba2 & "#"
                End If
            Else
                If mie4 = "" Then
                    stkota1 = "#" & mie21 & "× " & mie61 & "/" & tenmieba2 & "#"
                Else
                    stkota1 = "#" & mie21 & "× " & mie61 & "/" & mie4 & "× " & tenmieba2 & "#"
                End If
            End If
        End If

        ' The final step receives the single-letter answer from mkota0.
        stkota2 = mkota0

    End Sub
End Class
