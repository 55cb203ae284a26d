' Generates five kinds of random distributive-law exercises, each as a method that fills shared
' fields instead of returning a value. Each method calls syoki(), sets miti(1) to 1 and monst(0)
' to a fixed instruction, and picks a letter pair with the shared rnd. It then draws coefficients,
' writes the problem expression to monst0, a worked expansion to stkota0, and the simplified
' answer to mkota0, which it copies to stkota1 (or to stkota2 in Siki19). Siki15, Siki16 and
' Siki18 use fraction coefficients and choose the multiplier as a common multiple of the
' denominators, so every answer coefficient is a whole number. Siki17 and Siki19 use only
' integers. In the strings, "#n/d#" marks a fraction, Í and Ì enclose a bracketed fraction group,
' and "(" ")" enclose negative integers.
Partial Public Class Form111
    Inherits Form

    ''' <summary>
    ''' Builds k(p x + q y), where p and q are reduced fractions whose denominators differ and are
    ''' not 1, and k is a multiple of both denominators.
    ''' </summary>
    Sub Siki15()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim kp1 As String = "", kp2 As String, kp3 As String = ""
        Dim kp4 As String, kp5 As String = "", kp6 As String, kp7 As String = ""
        Dim kp8 As String, kp9 As String = "", kp10 As String = "", kp11 As String
        ' Eight draws in ten give x and y, one gives a and b, and one gives the pair "x^" and "x".
        ' kp5 follows the first coefficient and kp6 the second.
        Select Case rnd.Next(0, 10)
            Case 0 To 7
                kp5 = "x"
                kp6 = "y"
            Case 8
                kp5 = "a"
                kp6 = "b"
            Case 9
                kp5 = "x^"
                kp6 = "x"
        End Select
        Dim kp12 As Integer, kp13 As Integer, kp14 As Integer, kp15 As Integer, kp16 As Integer
        Dim kp17 As Integer, kp18 As Integer, kp19 As Integer, kp20 As Integer
        Dim kp22 As Integer, kp23 As Integer, kp24 As Integer
        Dim kp25 As Integer, kp26 As Integer, kp27 As Integer
        Dim kp28 As Integer, kp29 As Integer, kp30 As Integer
        Dim kp31 As Integer, kp32 As Integer, kp33 As Integer, kp34 As Integer
        Dim kp35 As Integer, kp36 As Integer, kp37 As Integer, kp38 As Integer
        ' The outer loop redraws both fractions until their denominators differ, so the problem
        ' always mixes two different denominators.
        Do
            Do
                ' rnd.Next(1, 10) yields 1 to 9, and rnd.Next(0, 2) < 1 flips the sign half the
                ' time, so the numerator is in -9..-1 or 1..9 and is never zero.
                kp12 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    kp12 = -1 * kp12
                End If
                kp13 = rnd.Next(1, 10)
                kp24 = kp12
                kp25 = kp13
                kp28 = 1
                ' Keeps the largest value from 1 to 10 that divides both numerator and
                ' denominator. Both are at most 9 in size, so this is their greatest common
                ' divisor. VB Mod returns 0 for negative multiples too, so -6 and 4 give 2.
                For kp27 = 1 To 10
                    If kp24 Mod kp27 = 0 And kp25 Mod kp27 = 0 Then
                        kp28 = kp27
                    End If
                Next
                ' "/" yields a Double that is converted back to Integer. The result is exact
                ' because kp28 divides both values, so -6/4 becomes -3/2.
                kp24 = kp24 / kp28
                kp25 = kp25 / kp28
            Loop Until kp25 <> 1
            kp12 = kp24
            kp13 = kp25
            Do
                kp14 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    kp14 = -1 * kp14
                End If
                kp15 = rnd.Next(1, 10)
                kp24 = kp14
                kp25 = kp15
                kp28 = 1
                For kp31 = 1 To 10
                    If kp24 Mod kp31 = 0 And kp25 Mod kp31 = 0 Then
                        kp28 = kp31
                    End If
                Next
                kp24 = kp24 / kp28
                kp25 = kp25 / kp28
            Loop Until kp25 <> 1
            kp14 = kp24
            kp15 = kp25
        Loop Until kp13 <> kp15
        ' With g the gcd of the two denominators, kp24*kp25*kp28 equals (b/g)*(d/g)*g, their least
        ' common multiple. For example, 4 and 6 give g = 2 and 2*3*2 = 12.
        kp24 = kp13
        kp25 = kp15
        kp28 = 1
        For kp31 = 1 To 10
            If kp24 Mod kp31 = 0 And kp25 Mod kp31 = 0 Then
                kp28 = kp31
            End If
        Next
        kp24 = kp24 / kp28
        kp25 = kp25 / kp28
        kp16 = kp24 * kp25 * kp28
        If rnd.Next(0, 2) < 1 Then
            kp16 = -1 * kp16
        End If
        ' Scales the base multiplier by a random factor that gets smaller as the base grows, so 12
        ' is multiplied by 1 to 4. An absolute value of exactly 4, or one above 30, matches no
        ' case and stays unchanged.
        Select Case Math.Abs(kp16)
            Case Is < 4
                kp16 *= rnd.Next(1, 20)
            Case 5 To 9
                kp16 *= rnd.Next(1, 9)
            Case 10 To 20
                kp16 *= rnd.Next(1, 5)
            Case 21 To 30
                kp16 *= rnd.Next(1, 4)
        End Select
        ' kp2 is the bare multiplier used in the problem text. kp9 wraps a negative multiplier in
        ' parentheses because it appears after a × sign.
        kp2 = kp16.ToString()
        If kp16 < 0 Then
            kp9 = "(" + kp16.ToString + ")"
        Else
            kp9 = kp2
        End If
        ' Fraction terms are written as "#n/d#" followed by the letter. A coefficient of ±1 puts
        ' the letter itself in the numerator, giving "#x/4#" rather than "#1/4#x". The leading
        ' term carries no "+".
        If kp12 < 0 Then
            kp1 = "-#" + Math.Abs(kp12).ToString + "/" + kp13.ToString + "#" + kp5
            If kp12 = -1 Then
                kp1 = "-#" + kp5 + "/" + kp13.ToString + "#"
            End If
        Else
            kp1 = "#" + Math.Abs(kp12).ToString + "/" + kp13.ToString + "#" + kp5
            If kp12 = 1 Then
                kp1 = "#" + kp5 + "/" + kp13.ToString + "#"
            End If
        End If
        ' The second term always carries an explicit sign, because it follows the first term
        ' inside the bracket.
        If kp14 < 0 Then
            kp4 = "-#" + Math.Abs(kp14).ToString + "/" + kp15.ToString + "#" + kp6
            If kp14 = -1 Then
                kp4 = "-#" + kp6 + "/" + kp15.ToString + "#"
            End If
        Else
            kp4 = "+#" + Math.Abs(kp14).ToString + "/" + kp15.ToString + "#" + kp6
            If kp14 = 1 Then
                kp4 = "+#" + kp6 + "/" + kp15.ToString + "#"
            End If
        End If
        ' For the working line, a negative term is wrapped in Í and Ì. A positive second term
        ' loses its "+" because it stands right after ×.
        If kp12 < 0 Then
            kp10 = "Í" + kp1 + "Ì"
        Else
            kp10 = kp1
        End If
        If kp14 < 0 Then
            kp11 = "Í" + kp4 + "Ì"
        Else
            kp11 = kp4.Replace("+", "")
        End If
        ' With multiplier 12, p = 3/4 and q = -1/6, the problem reads "12Í#3/4#x-#y/6#Ì".
        monst0 = kp2 + "Í" + kp1 + kp4 + "Ì"
        ' kp16 is a multiple of kp13, so the division is exact. The coefficient cannot be zero
        ' because neither factor is. In the example, 3*12/4 = 9 gives "9x".
        kp24 = kp12 * kp16 / kp13
        Select Case kp24
            Case Is < -1
                mkota0 = kp24.ToString + kp5
            Case -1
                mkota0 = "-" + kp5
            Case 1
                mkota0 = kp5
            Case Is > 1
                mkota0 = kp24.ToString + kp5
        End Select
        ' The second term gets a "+" unless it is negative, and ±1 shows only the sign and the
        ' letter. In the example, -1*12/6 = -2 appends "-2y", giving the answer "9x-2y".
        kp24 = kp14 * kp16 / kp15
        Select Case kp24
            Case Is < -1
                mkota0 += kp24.ToString + kp6
            Case -1
                mkota0 += "-" + kp6
            Case 1
                mkota0 += "+" + kp6
            Case Is > 1
                mkota0 += "+" + kp24.ToString + kp6
        End Select
        ' The working multiplies each term separately, for example "12×#3/4#x+12×Í-#y/6#Ì".
        ' stkota1 receives the answer and stkota2 is cleared.
        stkota0 = kp2 + "×" + kp10 + "+" + kp9 + "×" + kp11
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Uses the same fraction and multiplier generation as Siki15, but places the multiplier after
    ''' the bracket: (p x + q y) × k.
    ''' </summary>
    Sub Siki16()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim kp1 As String = "", kp2 As String, kp3 As String = ""
        Dim kp4 As String, kp5 As String = "", kp6 As String, kp7 As String = ""
        Dim kp8 As String, kp9 As String = "", kp10 As String = ""
        Select Case rnd.Next(0, 10)
            Case 0 To 7
                kp5 = "x"
                kp6 = "y"
            Case 8
                kp5 = "a"
                kp6 = "b"
            Case 9
                kp5 = "x^"
                kp6 = "x"
        End Select
        Dim kp12 As Integer, kp13 As Integer, kp14 As Integer, kp15 As Integer, kp16 As Integer
        Dim kp17 As Integer, kp18 As Integer, kp19 As Integer, kp20 As Integer
        Dim kp22 As Integer, kp23 As Integer, kp24 As Integer
        Dim kp25 As Integer, kp26 As Integer, kp27 As Integer
        Dim kp28 As Integer, kp29 As Integer, kp30 As Integer
        Dim kp31 As Integer, kp32 As Integer, kp33 As Integer, kp34 As Integer
        Dim kp35 As Integer, kp36 As Integer, kp37 As Integer, kp38 As Integer
        ' Draws two reduced fractions whose denominators differ and are not 1, by the same nested
        ' retry loops as Siki15.
        Do
            Do
                kp12 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    kp12 = -1 * kp12
                End If
                kp13 = rnd.Next(1, 10)
                kp24 = kp12
                kp25 = kp13
                kp28 = 1
                For kp27 = 1 To 10
                    If kp24 Mod kp27 = 0 And kp25 Mod kp27 = 0 Then
                        kp28 = kp27
                    End If
                Next
                kp24 = kp24 / kp28
                kp25 = kp25 / kp28
            Loop Until kp25 <> 1
            kp12 = kp24
            kp13 = kp25
            Do
                kp14 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    kp14 = -1 * kp14
                End If
                kp15 = rnd.Next(1, 10)
                kp24 = kp14
                kp25 = kp15
                kp28 = 1
                For kp31 = 1 To 10
                    If kp24 Mod kp31 = 0 And kp25 Mod kp31 = 0 Then
                        kp28 = kp31
                    End If
                Next
                kp24 = kp24 / kp28
                kp25 = kp25 / kp28
            Loop Until kp25 <> 1
            kp14 = kp24
            kp15 = kp25
        Loop Until kp13 <> kp15
        ' The base multiplier is the least common multiple of the two denominators, scaled by the
        ' same size-dependent random factor as in Siki15.
        kp24 = kp13
        kp25 = kp15
        kp28 = 1
        For kp31 = 1 To 10
            If kp24 Mod kp31 = 0 And kp25 Mod kp31 = 0 Then
                kp28 = kp31
            End If
        Next
        kp24 = kp24 / kp28
        kp25 = kp25 / kp28
        kp16 = kp24 * kp25 * kp28
        If rnd.Next(0, 2) < 1 Then
            kp16 = -1 * kp16
        End If
        Select Case Math.Abs(kp16)
            Case Is < 4
                kp16 *= rnd.Next(1, 20)
            Case 5 To 9
                kp16 *= rnd.Next(1, 9)
            Case 10 To 20
                kp16 *= rnd.Next(1, 5)
            Case 21 To 30
                kp16 *= rnd.Next(1, 4)
        End Select
        ' A negative multiplier is always parenthesized here, because it always follows ×.
        If kp16 < 0 Then
            kp9 = "(" + kp16.ToString + ")"
        Else
            kp9 = kp16.ToString
        End If
        If kp12 < 0 Then
            kp1 = "-#" + Math.Abs(kp12).ToString + "/" + kp13.ToString + "#" + kp5
            If kp12 = -1 Then
                kp1 = "-#" + kp5 + "/" + kp13.ToString + "#"
            End If
        Else
            kp1 = "#" + Math.Abs(kp12).ToString + "/" + kp13.ToString + "#" + kp5
            If kp12 = 1 Then
                kp1 = "#" + kp5 + "/" + kp13.ToString + "#"
            End If
        End If
        If kp14 < 0 Then
            kp4 = "-#" + Math.Abs(kp14).ToString + "/" + kp15.ToString + "#" + kp6
            If kp14 = -1 Then
                kp4 = "-#" + kp6 + "/" + kp15.ToString + "#"
            End If
        Else
            kp4 = "+#" + Math.Abs(kp14).ToString + "/" + kp15.ToString + "#" + kp6
            If kp14 = 1 Then
                kp4 = "+#" + kp6 + "/" + kp15.ToString + "#"
            End If
        End If
        ' With 3/4, -1/6 and k = -12, the problem is "Í#3/4#x-#y/6#Ì×(-12)". The working is
        ' "#3/4#x×(-12)-#y/6#×(-12)", where kp4's own sign joins the two products.
        monst0 = "Í" + kp1 + kp4 + "Ì×" + kp9
        stkota0 = kp1 + "×" + kp9 + kp4 + "×" + kp9
        ' The answer is built as in Siki15. With k = -12, the products -9 and 2 give "-9x+2y".
        kp24 = kp12 * kp16 / kp13
        Select Case kp24
            Case Is < -1
                mkota0 = kp24.ToString + kp5
            Case -1
                mkota0 = "-" + kp5
            Case 1
                mkota0 = kp5
            Case Is > 1
                mkota0 = kp24.ToString + kp5
        End Select
        kp24 = kp14 * kp16 / kp15
        Select Case kp24
            Case Is < -1
                mkota0 += kp24.ToString + kp6
            Case -1
                mkota0 += "-" + kp6
            Case 1
                mkota0 += "+" + kp6
            Case Is > 1
                mkota0 += "+" + kp24.ToString + kp6
        End Select
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds k(a x + b y + c) with integer coefficients and expands it, so no reduction is needed.
    ''' </summary>
    Sub Siki17()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim kp12 As Integer, kp13 As Integer, kp14 As Integer, kp15 As Integer, kp16 As Integer
        Dim kp1 As String = "", kp2 As String = "", kp3 As String = ""
        Dim kp4 As String, kp5 As String = "", kp6 As String, kp7 As String = ""
        Dim kp8 As String = "", kp9 As String = "", kp10 As String = ""
        Select Case rnd.Next(0, 10)
            Case 0 To 7
                kp5 = "x"
                kp6 = "y"
            Case 8
                kp5 = "a"
                kp6 = "b"
            Case 9
                kp5 = "x^"
                kp6 = "x"
        End Select
        ' Each of a, b, k and c is drawn from -9..-1 or 1..9.
        kp12 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            kp12 = -1 * kp12
        End If
        kp13 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            kp13 = -1 * kp13
        End If
        kp14 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            kp14 = -1 * kp14
        End If
        ' A multiplier of 1 is changed to -1, so k ends up in -9..-1 or 2..9.
        If kp14 = 1 Then
            kp14 = -1
        End If
        ' a is printed without a "+" as the leading term, and b with an explicit sign. k is
        ' printed as its digits, or as a bare "-" for -1, giving "-(...)".
        Select Case kp12
            Case Is < -1
                kp1 = kp12.ToString + kp5
            Case -1
                kp1 = "-" + kp5
            Case 1
                kp1 = kp5
            Case Is > 1
                kp1 = kp12.ToString + kp5
        End Select
        Select Case kp13
            Case Is < -1
                kp2 = kp13.ToString + kp6
            Case -1
                kp2 = "-" + kp6
            Case 1
                kp2 = "+" + kp6
            Case Is > 1
                kp2 = "+" + kp13.ToString + kp6
        End Select
        Select Case kp14
            Case Is < -1
                kp3 = kp14.ToString
            Case -1
                kp3 = "-"
            Case 1
                kp3 = ""
            Case Is > 1
                kp3 = kp14.ToString
        End Select
        kp15 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            kp15 = -1 * kp15
        End If
        If kp15 < 0 Then
            kp10 = kp15.ToString
        Else
            kp10 = "+" + kp15.ToString
        End If
        monst0 = kp3 + "(" + kp1 + kp2 + kp10 + ")"
        ' Each expanded coefficient is a product of the multiplier with a bracket term. With k =
        ' -2 and 2x-3y+4, the products -4, 6 and -8 build "-4x+6y-8".
        kp16 = kp12 * kp14
        Select Case kp16
            Case Is < -1
                kp4 = kp16.ToString + kp5
            Case -1
                kp4 = "-" + kp5
            Case 0
                kp4 = ""
            Case 1
                kp4 = kp5
            Case Is > 1
                kp4 = kp16.ToString + kp5
        End Select
        kp16 = kp14 * kp13
        Select Case kp16
            Case Is < -1
                mkota0 = kp4 + kp16.ToString + kp6
            Case -1
                mkota0 = kp4 + "-" + kp6
            Case 0
                mkota0 = kp4
            Case 1
                mkota0 = kp4 + "+" + kp6
            Case Is > 0
                mkota0 = kp4 + "+" + kp16.ToString + kp6
        End Select
        kp16 = kp14 * kp15
        If kp16 < 0 Then
            mkota0 += kp16.ToString
        Else
            mkota0 += "+" + kp16.ToString
        End If
        ' Reformats the parts for the working line: negatives go in parentheses, and positives
        ' lose their "+" because each follows ×.
        If kp12 < 0 Then
            kp1 = "(" + kp1 + ")"
        Else
            kp1 = kp1.Replace("+", "")
        End If
        If kp13 < 0 Then
            kp2 = "(" + kp2 + ")"
        Else
            kp2 = kp2.Replace("+", "")
        End If
        ' kp7 is the multiplier placed before the second and third products, parenthesized when
        ' negative. The first product uses kp3, which is not parenthesized.
        If kp14 < 0 Then
            kp7 = "(" + kp3 + ")"
        Else
            kp7 = kp3
        End If
        ' A multiplier of -1 is written in digits for the working, as "-1" first and "(-1)"
        ' afterwards, rather than the bare "-" used in the problem.
        If kp14 = -1 Then
            kp3 = "-1"
            kp7 = "(-1)"
        End If
        If kp15 < 0 Then
            kp10 = "(" + kp10 + ")"
        Else
            kp10 = kp10.Replace("+", "")
        End If
        ' Continuing the example, the working is "-2×2x+(-2)×(-3y)+(-2)×4".
        stkota0 = kp3 + "×" + kp1 + "+" + kp7 + "×" + kp2 + "+" + kp7 + "×" + kp10
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds k(p x + q y + r), where p and q are fractions drawn as in Siki15 and r is a constant
    ''' that may be a whole number. k is a common multiple of all three denominators and is below
    ''' 100.
    ''' </summary>
    Sub Siki18()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim kp1 As String = "", kp2 As String, kp3 As String = ""
        Dim kp4 As String, kp5 As String = "", kp6 As String, kp7 As String = ""
        Dim kp8 As String, kp9 As String = "", kp10 As String = ""
        Select Case rnd.Next(0, 10)
            Case 0 To 7
                kp5 = "x"
                kp6 = "y"
            Case 8
                kp5 = "a"
                kp6 = "b"
            Case 9
                kp5 = "x^"
                kp6 = "x"
        End Select
        Dim kp11 As String = "", kp12 As Integer, kp13 As Integer, kp14 As Integer, kp15 As Integer, kp16 As Integer
        Dim kp17 As Integer, kp18 As Integer, kp19 As Integer, kp20 As Integer
        Dim kp22 As Integer, kp23 As Integer, kp24 As Integer
        Dim kp25 As Integer, kp26 As Integer, kp27 As Integer
        Dim kp28 As Integer, kp29 As Integer, kp30 As Integer
        Dim kp31 As Integer, kp32 As Integer, kp33 As Integer, kp34 As Integer
        Dim kp35 As Integer, kp36 As Integer, kp37 As Integer, kp38 As Integer
        ' The outermost loop redraws everything until the common multiple of the three
        ' denominators is under 100.
        Do
            Do
                Do
                    kp12 = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        kp12 = -1 * kp12
                    End If
                    kp13 = rnd.Next(1, 10)
                    kp24 = kp12
                    kp25 = kp13
                    kp28 = 1
                    For kp27 = 1 To 10
                        If kp24 Mod kp27 = 0 And kp25 Mod kp27 = 0 Then
                            kp28 = kp27
                        End If
                    Next
                    kp24 = kp24 / kp28
                    kp25 = kp25 / kp28
                Loop Until kp25 <> 1
                kp12 = kp24
                kp13 = kp25
                Do
                    kp14 = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        kp14 = -1 * kp14
                    End If
                    kp15 = rnd.Next(1, 10)
                    kp24 = kp14
                    kp25 = kp15
                    kp28 = 1
                    For kp31 = 1 To 10
                        If kp24 Mod kp31 = 0 And kp25 Mod kp31 = 0 Then
                            kp28 = kp31
                        End If
                    Next
                    kp24 = kp24 / kp28
                    kp25 = kp25 / kp28
                Loop Until kp25 <> 1
                kp14 = kp24
                kp15 = kp25
            Loop Until kp13 <> kp15
            ' The constant is reduced the same way, but unlike p and q it may reduce to a whole
            ' number with denominator 1.
            kp16 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                kp16 = -1 * kp16
            End If
            kp17 = rnd.Next(1, 10)
            kp37 = kp16
            kp38 = kp17
            kp28 = 1
            For kp36 = 1 To 10
                If kp37 Mod kp36 = 0 And kp38 Mod kp36 = 0 Then
                    kp28 = kp36
                End If
            Next
            kp16 = kp37 / kp28
            kp17 = kp38 / kp28
            ' kp10 is the signed form used inside the bracket, and kp11 the form used after × in
            ' the working. A whole number is parenthesized when negative, and a negative fraction
            ' is wrapped in Í and Ì.
            If kp17 = 1 Then
                If kp16 < 0 Then
                    kp10 = kp16.ToString
                    kp11 = "(" + kp16.ToString + ")"
                Else
                    kp10 = "+" + kp16.ToString
                    kp11 = kp16.ToString
                End If
            Else
                If kp16 < 0 Then
                    kp10 = "-#" + Math.Abs(kp16).ToString + "/" + kp17.ToString + "#"
                    kp11 = "Í" + kp10 + "Ì"
                Else
                    kp10 = "+#" + Math.Abs(kp16).ToString + "/" + kp17.ToString + "#"
                    kp11 = "#" + Math.Abs(kp16).ToString + "/" + kp17.ToString + "#"
                End If
            End If
            ' Divides out the gcd of all three denominators, then each pairwise gcd, and
            ' multiplies the leftovers by every factor removed. For 4, 6 and 8, removing 2 leaves
            ' 2, 3, 4, and the first/third pair then shares 2, leaving 1, 3, 2. The product
            ' 1*3*2*2*1*2*1 = 24.
            kp18 = kp13
            kp19 = kp15
            kp20 = kp17
            kp28 = 1
            For kp36 = 1 To 10
                If kp18 Mod kp36 = 0 And kp19 Mod kp36 = 0 And kp20 Mod kp36 = 0 Then
                    kp28 = kp36
                End If
            Next
            kp18 = kp18 / kp28
            kp19 = kp19 / kp28
            kp20 = kp20 / kp28
            kp29 = 1
            For kp36 = 1 To 10
                If kp18 Mod kp36 = 0 And kp19 Mod kp36 = 0 Then
                    kp29 = kp36
                End If
            Next
            kp18 = kp18 / kp29
            kp19 = kp19 / kp29
            kp30 = 1
            For kp36 = 1 To 10
                If kp18 Mod kp36 = 0 And kp20 Mod kp36 = 0 Then
                    kp30 = kp36
                End If
            Next
            kp18 = kp18 / kp30
            kp20 = kp20 / kp30
            kp32 = 1
            For kp36 = 1 To 10
                If kp20 Mod kp36 = 0 And kp19 Mod kp36 = 0 Then
                    kp32 = kp36
                End If
            Next
            kp20 = kp20 / kp32
            kp19 = kp19 / kp32
            kp33 = kp18 * kp19 * kp20 * kp28 * kp29 * kp30 * kp32
        Loop Until kp33 < 100
        ' Unlike Siki15, this multiplier is not scaled further; only its sign is randomized.
        If rnd.Next(0, 2) < 1 Then
            kp33 = -1 * kp33
        End If
        kp2 = kp33.ToString
        If kp12 < 0 Then
            kp1 = "-#" + Math.Abs(kp12).ToString + "/" + kp13.ToString + "#" + kp5
            If kp12 = -1 Then
                kp1 = "-#" + kp5 + "/" + kp13.ToString + "#"
            End If
        Else
            kp1 = "#" + Math.Abs(kp12).ToString + "/" + kp13.ToString + "#" + kp5
            If kp12 = 1 Then
                kp1 = "#" + kp5 + "/" + kp13.ToString + "#"
            End If
        End If
        If kp14 < 0 Then
            kp4 = "-#" + Math.Abs(kp14).ToString + "/" + kp15.ToString + "#" + kp6
            If kp14 = -1 Then
                kp4 = "-#" + kp6 + "/" + kp15.ToString + "#"
            End If
        Else
            kp4 = "+#" + Math.Abs(kp14).ToString + "/" + kp15.ToString + "#" + kp6
            If kp14 = 1 Then
                kp4 = "+#" + kp6 + "/" + kp15.ToString + "#"
            End If
        End If
        ' With p = 3/4, q = -1/6, r = 5/8 and k = 24, the problem reads "24Í#3/4#x-#y/6#+#5/8#Ì".
        monst0 = kp2 + "Í" + kp1 + kp4 + kp10 + "Ì"
        ' Each product is divided by its denominator, which kp33 was built to contain. For the
        ' example, 3*24/4 = 18, -1*24/6 = -4 and 5*24/8 = 15, giving "18x-4y+15". The constant is
        ' always printed with its sign.
        kp18 = kp12 * kp33 / kp13
        Select Case kp18
            Case Is < -1
                mkota0 = kp18.ToString + kp5
            Case -1
                mkota0 = "-" + kp5
            Case 1
                mkota0 = kp5
            Case Is > 1
                mkota0 = kp18.ToString + kp5
        End Select
        kp18 = kp14 * kp33 / kp15
        Select Case kp18
            Case Is < -1
                mkota0 += kp18.ToString + kp6
            Case -1
                mkota0 += "-" + kp6
            Case 1
                mkota0 += "+" + kp6
            Case Is > 1
                mkota0 += "+" + kp18.ToString + kp6
        End Select
        kp18 = kp16 * kp33 / kp17
        If kp18 < 0 Then
            mkota0 += kp18.ToString
        Else
            mkota0 += "+" + kp18.ToString
        End If
        ' kp9 is the multiplier repeated before the second and third products, parenthesized when
        ' negative. kp2 stays unparenthesized for the first product.
        If kp33 < 0 Then
            kp9 = "(" + kp2 + ")"
        Else
            kp9 = kp2
        End If
        If kp33 = -1 Then
            kp2 = "-1"
            kp9 = "(-1)"
        End If
        ' For the working, negative fraction terms are wrapped in Í and Ì, and positive ones lose
        ' their "+" because they follow ×.
        If kp12 < 0 Then
            kp1 = "Í" + kp1 + "Ì"
        Else
            kp1 = kp1.Replace("+", "")
        End If
        If kp14 < 0 Then
            kp4 = "Í" + kp4 + "Ì"
        Else
            kp4 = kp4.Replace("+", "")
        End If
        ' For the example, the working is "24×#3/4#x+24×Í-#y/6#Ì+24×#5/8#".
        stkota0 = kp2 + "×" + kp1 + "+" + kp9 + "×" + kp4 + "+" + kp9 + "×" + kp11
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds k(a x + b y) + m(c x + d y) with integers. It produces the expansion, the same terms
    ''' regrouped with like letters together, and the collected result.
    ''' </summary>
    Sub Siki19()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim kp1 As String = "", kp2 As String = "", kp3 As String = ""
        Dim kp4 As String, kp5 As String = "", kp6 As String, kp7 As String = ""
        Dim kp8 As String, kp9 As String = "", kp10 As String = ""
        Dim kp12 As Integer, kp13 As Integer, kp14 As Integer, kp15 As Integer, kp16 As Integer
        Select Case rnd.Next(0, 10)
            Case 0 To 7
                kp5 = "x"
                kp6 = "y"
            Case 8
                kp5 = "a"
                kp6 = "b"
            Case 9
                kp5 = "x^"
                kp6 = "x"
        End Select
        ' a, b and k are each nonzero values in -9..9, and k is never 1 after the adjustment
        ' below.
        kp12 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            kp12 = -1 * kp12
        End If
        kp13 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            kp13 = -1 * kp13
        End If
        kp14 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            kp14 = -1 * kp14
        End If
        If kp14 = 1 Then
            kp14 = -1
        End If
        Select Case kp12
            Case Is < -1
                kp1 = kp12.ToString + kp5
            Case -1
                kp1 = "-" + kp5
            Case 1
                kp1 = kp5
            Case Is > 1
                kp1 = kp12.ToString + kp5
        End Select
        Select Case kp13
            Case Is < -1
                kp2 = kp13.ToString + kp6
            Case -1
                kp2 = "-" + kp6
            Case 1
                kp2 = "+" + kp6
            Case Is > 1
                kp2 = "+" + kp13.ToString + kp6
        End Select
        Select Case kp14
            Case Is < -1
                kp3 = kp14.ToString
            Case -1
                kp3 = "-"
            Case 1
                kp3 = ""
            Case Is > 1
                kp3 = kp14.ToString
        End Select
        ' The second bracket's c and d and its multiplier m are drawn the same way, with m = 1
        ' likewise changed to -1.
        Dim kp17 As Integer, kp18 As Integer, kp19 As Integer, kp20 As Integer, kp21 As Integer, kp22 As Integer
        kp17 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            kp17 = -1 * kp17
        End If
        kp18 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            kp18 = -1 * kp18
        End If
        kp20 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            kp20 = -1 * kp20
        End If
        If kp20 = 1 Then
            kp20 = -1
        End If
        Select Case kp17
            Case Is < -1
                kp7 = kp17.ToString + kp5
            Case -1
                kp7 = "-" + kp5
            Case 1
                kp7 = kp5
            Case Is > 1
                kp7 = kp17.ToString + kp5
        End Select
        Select Case kp18
            Case Is < -1
                kp8 = kp18.ToString + kp6
            Case -1
                kp8 = "-" + kp6
            Case 1
                kp8 = "+" + kp6
            Case Is > 1
                kp8 = "+" + kp18.ToString + kp6
        End Select
        ' m always shows a sign because it follows the first bracket. A multiplier of -1 shows
        ' only as "-".
        Select Case kp20
            Case Is < -1
                kp9 = kp20.ToString
            Case -1
                kp9 = "-"
            Case 1
                kp9 = "+"
            Case Is > 1
                kp9 = "+" + kp20.ToString
        End Select
        monst0 = kp3 + "(" + kp1 + kp2 + ")" + kp9 + "(" + kp7 + kp8 + ")"
        ' The collected first-letter coefficient is a*k + c*m, which can be zero; for example, 2*3
        ' + 3*(-2) = 0.
        kp16 = kp12 * kp14 + kp17 * kp20
        Select Case kp16
            Case Is < -1
                kp4 = kp16.ToString + kp5
            Case -1
                kp4 = "-" + kp5
            Case 0
                kp4 = ""
            Case 1
                kp4 = kp5
            Case Is > 1
                kp4 = kp16.ToString + kp5
        End Select
        kp16 = kp14 * kp13 + kp20 * kp18
        ' When the first coefficient is zero, the second term becomes the leading term and is
        ' printed without a "+". When the second coefficient is zero, only the first term remains.
        Select Case kp12 * kp14 + kp17 * kp20
            Case 0
                Select Case kp16
                    Case Is < -1
                        mkota0 = kp16.ToString + kp6
                    Case -1
                        mkota0 = "-" + kp6
                    Case 0
                        mkota0 = "0"
                    Case 1
                        mkota0 = kp6
                    Case Is > 0
                        mkota0 = kp16.ToString + kp6
                End Select
            Case Else
                Select Case kp16
                    Case Is < -1
                        mkota0 = kp4 + kp16.ToString + kp6
                    Case -1
                        mkota0 = kp4 + "-" + kp6
                    Case 0
                        mkota0 = kp4
                    Case 1
                        mkota0 = kp4 + "+" + kp6
                    Case Is > 0
                        mkota0 = kp4 + "+" + kp16.ToString + kp6
                End Select
        End Select
        ' Forces the answer to "0" when both collected coefficients are zero.
        If kp12 * kp14 + kp17 * kp20 = 0 And kp14 * kp13 + kp20 * kp18 = 0 Then
            mkota0 = "0"
        End If
        ' Expanded terms are rebuilt from the products. The first term carries no "+" and the
        ' others carry explicit signs, so they can be concatenated in either order.
        Select Case kp14 * kp12
            Case Is < -1
                kp1 = (kp14 * kp12).ToString + kp5
            Case -1
                kp1 = "-" + kp5
            Case 1
                kp1 = kp5
            Case Is > 1
                kp1 = (kp14 * kp12).ToString + kp5
        End Select
        Select Case kp14 * kp13
            Case Is < -1
                kp2 = (kp14 * kp13).ToString + kp6
            Case -1
                kp2 = "-" + kp6
            Case 1
                kp2 = "+" + kp6
            Case Is > 1
                kp2 = "+" + (kp14 * kp13).ToString + kp6
        End Select
        Select Case kp20 * kp17
            Case Is < -1
                kp7 = (kp20 * kp17).ToString + kp5
            Case -1
                kp7 = "-" + kp5
            Case 1
                kp7 = "+" + kp5
            Case Is > 1
                kp7 = "+" + (kp20 * kp17).ToString + kp5
        End Select
        Select Case kp20 * kp18
            Case Is < -1
                kp8 = (kp20 * kp18).ToString + kp6
            Case -1
                kp8 = "-" + kp6
            Case 1
                kp8 = "+" + kp6
            Case Is > 1
                kp8 = "+" + (kp20 * kp18).ToString + kp6
        End Select
        ' For example, 3(2x+3y)-2(x-2y) expands to "6x+9y-2x+4y", regroups to "6x-2x+9y+4y", and
        ' collects to "4x+13y" in stkota2.
        stkota0 = kp1 + kp2 + kp7 + kp8
        stkota1 = kp1 + kp7 + kp2 + kp8
        stkota2 = mkota0
    End Sub

End Class
