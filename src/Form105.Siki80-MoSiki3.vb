' Generates random practice problems for a math drill form: two monomial-division exercises and
' three exercises that solve a linear equation for a bracketed letter. Each Sub calls syoki first,
' sets entries of miti and the instruction in monst(0), and draws signed coefficients from rnd. It
' then writes the problem to monst0, working steps to stkota0 and stkota1, the answer to mkota0,
' and to stkota2 either an empty string or a repeat of mkota0. Fractions use the form's markup of
' '#' around "numerator/denominator", and other marker characters pass through unchanged.
' Reduction keeps the largest divisor in a small range that divides every value, and denominators
' are made positive by moving the sign to the numerator.
Partial Public Class Form105
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds a problem with three rational coefficients: (i1/i4) on the letter pair b3 s1, (i2/i5)
    ''' on b3 s1, and (i3/i6) on b3 alone. The i1*i1 and i4*i4 in the expansion below show that the
    ''' first factor is squared. The answer is the quotient of the three terms.
    ''' </summary>
    Sub Siki80()
        syoki()

        miti(1) = 22
        monst(0) = "次の計算をしなさい。"

        'はり紙の用意
        Dim i1, i2, i3, i4, i5, i6, i7, i8, i9, i10, i11 As Integer
        Dim b1 As String = ""
        Dim b2 As String = ""
        Dim b3 As String = ""
        Dim s1, s2 As String
        Dim bb1 As String = ""
        s1 = ""
        s2 = ""
        Dim bb2 As String = ""
        Dim st1 As String = ""
        Dim st2 As String = ""
        Dim st3 As String = ""
        Dim st4 As String = ""
        Dim st5 As String = ""
        Dim st6 As String = ""


        Dim kk As Integer
        ' kk is 0..8. Eight of nine draws pick x/y/z and only kk = 8 picks a/b/c.
        kk = rnd.Next(0, 9)
        If (kk >= 0 And kk <= 7) Then
            b3 = "x"
            s1 = "y"
            s2 = "z"
        ElseIf (kk = 8) Then
            b3 = "a"
            s1 = "b"
            s2 = "c"
        End If

        ' Redraws all six numbers until the reduced answer coefficient has numerator and
        ' denominator under 100 in absolute value. This keeps the displayed answer short. No drawn
        ' value is zero, so the loop never divides by zero.
        Do
            '係数設定
            i1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then i1 = -1 * i1
            i4 = rnd.Next(1, 10)

            i2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then i2 = -1 * i2
            i5 = rnd.Next(1, 10)

            i3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then i3 = -1 * i3
            i6 = rnd.Next(1, 10)
            ' (i1/i4)^2 ÷ (i2/i5) ÷ (i3/i6) = i1²·i5·i6 / (i4²·i2·i3), so i10 is the numerator and
            ' i11 the denominator of the answer coefficient.
            i10 = i1 * i1 * i6 * i5
            i11 = i4 * i4 * i3 * i2
            ' Each pass divides by the largest common divisor up to 100. A common factor above 100
            ' survives one pass, so a second pass runs. For example, a gcd of 200 is cut by 100
            ' first and then by 2.
            i8 = 1
            For ii = 1 To 100
                ' VB's Mod takes the sign of the dividend, so a negative i10 or i11 still gives 0
                ' when divisible, and the test works for either sign.
                If i10 Mod ii = 0 And i11 Mod ii = 0 Then i8 = ii
            Next
            i10 = i10 \ i8
            i11 = i11 \ i8
            i8 = 1
            For ii = 1 To 100
                If i10 Mod ii = 0 And i11 Mod ii = 0 Then i8 = ii
            Next
            i10 = i10 \ i8
            i11 = i11 \ i8
        Loop Until Math.Abs(i10) < 100 And Math.Abs(i11) < 100

        ' Reduces the first coefficient for display. Divisors up to 10 are enough because i1 and
        ' i4 both lie within ±9.
        i10 = i1
        i11 = i4
        i8 = 1
        For ii = 1 To 10
            If i10 Mod ii = 0 And i11 Mod ii = 0 Then i8 = ii
        Next
        i1 = i10 \ i8
        i4 = i11 \ i8

        ' A coefficient of ±1 is written without its digit, and a negative whole coefficient is
        ' put in parentheses so that the power applies to the sign too.
        If i4 = 1 Then
            If (i1 < -1) Then
                b1 = "(" + i1.ToString + b3 + s1 + ")^"
            ElseIf i1 = -1 Then
                b1 = "(-" + b3 + s1 + ")^"
            ElseIf i1 = 1 Then
                b1 = "(" + b3 + s1 + ")^"
            ElseIf i1 > 1 Then
                b1 = "(" + i1.ToString + b3 + s1 + ")^"
            End If
        Else
            If i1 < 0 Then
                b1 = "Í-#" + Math.Abs(i1).ToString + "/" + i4.ToString + "#" + b3 + s1 + "ÌÒ"
            Else
                b1 = "Í#" + Math.Abs(i1).ToString + "/" + i4.ToString + "#" + b3 + s1 + "ÌÒ"
            End If
        End If

        ' st1 is the first factor with the square worked out: the coefficient squared, and the
        ' letters each marked. When |i1| = 1 the numeral 1 is dropped.
        If i4 = 1 Then
            st1 = (i1 * i1).ToString + b3 + "^" + s1 + "^"
            If (Math.Abs(i1) = 1) Then st1 = b3 + "^" + s1 + "^"
        Else
            st1 = "#" + (i1 * i1).ToString + b3 + "^" + s1 + "^/" + (i4 * i4).ToString + "#"
            If (Math.Abs(i1) = 1) Then st1 = "#" + b3 + "^" + s1 + "^/" + (i4 * i4).ToString + "#"
        End If

        i10 = i2
        i11 = i5
        i8 = 1
        For ii = 1 To 10
            If i10 Mod ii = 0 And i11 Mod ii = 0 Then i8 = ii
        Next
        i2 = i10 \ i8
        i5 = i11 \ i8

        If i5 = 1 Then

            If (i2 < -1) Then
                b2 = "(" + i2.ToString + b3 + s1 + ")"
            ElseIf i2 = -1 Then
                b2 = "(-" + b3 + s1 + ")"
            ElseIf i2 = 1 Then
                b2 = b3 + s1
            ElseIf i2 > 1 Then
                b2 = i2.ToString + b3 + s1
            End If

        Else
            If i2 < 0 Then
                b2 = "Í-#" + Math.Abs(i2).ToString + "/" + i5.ToString + "#" + b3 + s1 + "Ì"
            Else
                b2 = "Í#" + Math.Abs(i2).ToString + "/" + i5.ToString + "#" + b3 + s1 + "Ì"
            End If
        End If

        i10 = i3
        i11 = i6
        i8 = 1
        For ii = 1 To 10
            If i10 Mod ii = 0 And i11 Mod ii = 0 Then i8 = ii
        Next
        i3 = i10 \ i8
        i6 = i11 \ i8

        If i6 = 1 Then
            If (i3 < -1) Then
                bb1 = "(" + i3.ToString + b3 + ")"
            ElseIf i3 = -1 Then
                bb1 = "(-" + b3 + ")"
            ElseIf i3 = 1 Then
                bb1 = b3
            ElseIf i3 > 1 Then
                bb1 = i3.ToString + b3
            End If
        Else
            If i3 < 0 Then
                bb1 = "Í-#" + Math.Abs(i3).ToString + "/" + i6.ToString + "#" + b3 + "Ì"
            Else
                bb1 = "#" + Math.Abs(i3).ToString + "/" + i6.ToString + "#" + b3
            End If
        End If

        ' st3 is the reciprocal of b2, i5/(i2·letters), so the division can be rewritten as
        ' multiplication. A minus sign is pulled in front of the fraction, and a magnitude of 1 in
        ' front of the letters is dropped.
        If (i5 = 1) Then
            If (i2 < -1) Then
                st3 = "Í-#1/" + (-1 * i2).ToString + b3 + s1 + "#Ì"
            ElseIf i2 = -1 Then
                st3 = "Í-#1/" + b3 + s1 + "#Ì"
            ElseIf i2 = 1 Then
                st3 = "#1/" + b3 + s1 + "#"
            ElseIf i2 > 1 Then
                st3 = "#1/" + i2.ToString + b3 + s1 + "#"
            End If
        Else
            If (i2 < 0) Then
                st3 = "Í-#" + i5.ToString + "/" + Math.Abs(i2).ToString + b3 + s1 + "#Ì"
                If (Math.Abs(i2) = 1) Then st3 = "Í-#" + i5.ToString + "/" + b3 + s1 + "#Ì"
            Else
                st3 = "#" + i5.ToString + "/" + Math.Abs(i2).ToString + b3 + s1 + "#"
                If (Math.Abs(i2) = 1) Then st3 = "#" + i5.ToString + "/" + b3 + s1 + "#"
            End If
        End If

        ' st4 is the reciprocal of bb1, built with the same rules as st3 but carrying only the
        ' letter b3.
        If (i6 = 1) Then
            If (i3 < -1) Then
                st4 = "Í-#1/" + (-1 * i3).ToString + b3 + "#Ì"
            ElseIf i3 = -1 Then
                st4 = "Í-#1/" + b3 + "#Ì"
            ElseIf i3 = 1 Then
                st4 = "#1/" + b3 + "#"
            ElseIf i3 > 1 Then
                st4 = "#1/" + i3.ToString + b3 + "#"
            End If
        Else
            If (i3 < 0) Then
                st4 = "Í-#" + i6.ToString + "/" + Math.Abs(i3).ToString + b3 + "#Ì"
                If (Math.Abs(i3) = 1) Then st4 = "Í-#" + i6.ToString + "/" + b3 + "#Ì"
            Else
                st4 = "#" + i6.ToString + "/" + Math.Abs(i3).ToString + b3 + "#"
                If (Math.Abs(i3) = 1) Then st4 = "#" + i6.ToString + "/" + b3 + "#"
            End If
        End If


        ' Randomly swaps the order of the two divisors. stkota0 lists the reciprocals in the same
        ' order, so the working matches the problem.
        If rnd.Next(0, 2) < 1 Then
            monst0 = b1 + "÷" + b2 + "÷" + bb1
            stkota0 = st1 + "×" + st3 + "×" + st4
        Else
            monst0 = b1 + "÷" + bb1 + "÷" + b2
            stkota0 = st1 + "×" + st4 + "×" + st3
        End If

        ' Recomputes the answer from the reduced display coefficients. The ratio is unchanged from
        ' the loop, and if the denominator is negative both parts are negated so that the sign
        ' sits on the numerator.
        i10 = i1 * i1 * i6 * i5
        i11 = i4 * i4 * i3 * i2
        If (i11 < 0) Then
            i10 = -1 * i10
            i11 = -1 * i11
        End If
        ' Example: i1=-2, i4=3, i2=4, i5=1, i3=-6, i6=1 gives 4 / -216, which becomes -4 / 216 and
        ' then -1 / 54 after reduction. So b3 becomes "-#1/54#" and mkota0 becomes "-#1/54#y".
        i8 = 1
        For ii = 1 To 100
            If i10 Mod ii = 0 And i11 Mod ii = 0 Then i8 = ii
        Next
        i10 = i10 \ i8
        i11 = i11 \ i8
        i8 = 1
        For ii = 1 To 100
            If i10 Mod ii = 0 And i11 Mod ii = 0 Then i8 = ii
        Next
        i9 = i10 \ i8
        i7 = i11 \ i8

        ' b3 is reused for the coefficient text because the letter it held is no longer needed. A
        ' coefficient of 1 becomes "" and -1 becomes "-", so only the letter shows.
        If i7 = 1 Then
            If i9 < -1 Then
                b3 = i9.ToString
            ElseIf i9 = -1 Then
                b3 = "-"
            ElseIf i9 = 1 Then
                b3 = ""
            ElseIf i9 > 1 Then
                b3 = i9.ToString
            End If
        Else
            If i9 < 0 Then
                b3 = "-#" + Math.Abs(i9).ToString + "/" + i7.ToString + "#"
            Else
                b3 = "#" + Math.Abs(i9).ToString + "/" + i7.ToString + "#"
            End If
        End If

        ' The letter b3 cancels out of the quotient, so the answer carries only s1 after its
        ' coefficient. No further working step is shown, so stkota1 simply repeats the answer.
        mkota0 = b3 + s1
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Same scheme as Siki80, but the first factor is cubed, as the three copies of i1 and i4 in
    ''' its coefficient show. The answer keeps only the letter b3, which is why b3 is not
    ''' overwritten later here.
    ''' </summary>
    Sub Siki81()
        syoki()

        miti(1) = 22
        monst(0) = "次の計算をしなさい。"

        'はり紙の用意
        Dim i1, i2, i3, i4, i5, i6, i7, i8, i9, i10, i11 As Integer
        Dim b1 As String = ""
        Dim b2 As String = ""
        Dim b3 As String = ""
        Dim s1, s2 As String
        Dim bb1 As String = ""
        s1 = ""
        s2 = ""
        Dim bb2 As String = ""
        Dim st1 As String = ""
        Dim st2 As String = ""
        Dim st3 As String = ""
        Dim st4 As String = ""
        Dim st5 As String = ""
        Dim st6 As String = ""


        Dim kk As Integer
        kk = rnd.Next(0, 9)
        If (kk >= 0 And kk <= 7) Then
            b3 = "x"
            s1 = "y"
            s2 = "z"
        ElseIf (kk = 8) Then
            b3 = "a"
            s1 = "b"
            s2 = "c"
        End If

        Do
            '係数設定
            i1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then i1 = -1 * i1
            i4 = rnd.Next(1, 10)

            i2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then i2 = -1 * i2
            i5 = rnd.Next(1, 10)

            i3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then i3 = -1 * i3
            i6 = rnd.Next(1, 10)
            ' The largest magnitude is 9³·9·9 = 59049, well within Integer range, so the products
            ' cannot overflow.
            i10 = i1 * i1 * i1 * i6 * i5
            i11 = i4 * i4 * i4 * i3 * i2
            i8 = 1
            For ii = 1 To 100
                If i10 Mod ii = 0 And i11 Mod ii = 0 Then i8 = ii
            Next
            i10 = i10 \ i8
            i11 = i11 \ i8
            i8 = 1
            For ii = 1 To 100
                If i10 Mod ii = 0 And i11 Mod ii = 0 Then i8 = ii
            Next
            i10 = i10 \ i8
            i11 = i11 \ i8
        Loop Until Math.Abs(i10) < 100 And Math.Abs(i11) < 100

        i10 = i1
        i11 = i4
        i8 = 1
        For ii = 1 To 10
            If i10 Mod ii = 0 And i11 Mod ii = 0 Then i8 = ii
        Next
        i1 = i10 \ i8
        i4 = i11 \ i8

        If i4 = 1 Then
            If (i1 < -1) Then
                b1 = "(" + i1.ToString + b3 + s1 + ")~"
                ' st1 writes the cube out as three repeated factors, parenthesised when negative,
                ' followed by the letters with their power mark.
                st1 = "(" + i1.ToString + ")×(" + i1.ToString + ")×(" + i1.ToString + ")×" + b3 + "~" + s1 + "~"
            ElseIf i1 = -1 Then
                b1 = "(-" + b3 + s1 + ")~"
                st1 = "(-1)×(-1)×(-1)×" + b3 + "~" + s1 + "~"
            ElseIf i1 = 1 Then
                b1 = "(" + b3 + s1 + ")~"
                st1 = b3 + "~" + s1 + "~"
            ElseIf i1 > 1 Then
                b1 = "(" + i1.ToString + b3 + s1 + ")~"
                st1 = i1.ToString + "×" + i1.ToString + "×" + i1.ToString + "×" + b3 + "~" + s1 + "~"
            End If
        Else
            If i1 < 0 Then
                b1 = "Í-#" + Math.Abs(i1).ToString + "/" + i4.ToString + "#" + b3 + s1 + "ÌÓ"
                ' For a fractional coefficient, the three numerator factors and the three
                ' denominator factors go inside one '#' fraction, and the letters follow it.
                st1 = "#(" + i1.ToString + ")× (" + i1.ToString + ")× (" + i1.ToString + ")/" + i4.ToString + "× " + i4.ToString + "× " + i4.ToString + "#×" + b3 + "~" + s1 + "~"
            Else
                b1 = "Í#" + Math.Abs(i1).ToString + "/" + i4.ToString + "#" + b3 + s1 + "ÌÓ"
                st1 = "#" + i1.ToString + "× " + i1.ToString + "× " + i1.ToString + "/" + i4.ToString + "× " + i4.ToString + "× " + i4.ToString + "#×" + b3 + "~" + s1 + "~"
            End If
        End If

        i10 = i2
        i11 = i5
        i8 = 1
        For ii = 1 To 10
            If i10 Mod ii = 0 And i11 Mod ii = 0 Then i8 = ii
        Next
        i2 = i10 \ i8
        i5 = i11 \ i8

        If i5 = 1 Then

            If (i2 < -1) Then
                b2 = "(" + i2.ToString + b3 + s1 + "^)"
            ElseIf i2 = -1 Then
                b2 = "(-" + b3 + s1 + "^)"
            ElseIf i2 = 1 Then
                b2 = b3 + s1 + "^"
            ElseIf i2 > 1 Then
                b2 = i2.ToString + b3 + s1 + "^"
            End If

        Else
            If i2 < 0 Then
                b2 = "Í-#" + Math.Abs(i2).ToString + "/" + i5.ToString + "#" + b3 + s1 + "^Ì"
            Else
                b2 = "Í#" + Math.Abs(i2).ToString + "/" + i5.ToString + "#" + b3 + s1 + "^Ì"
            End If
        End If

        i10 = i3
        i11 = i6
        i8 = 1
        For ii = 1 To 10
            If i10 Mod ii = 0 And i11 Mod ii = 0 Then i8 = ii
        Next
        i3 = i10 \ i8
        i6 = i11 \ i8

        If i6 = 1 Then
            If (i3 < -1) Then
                bb1 = "(" + i3.ToString + b3 + s1 + ")"
            ElseIf i3 = -1 Then
                bb1 = "(-" + b3 + s1 + ")"
            ElseIf i3 = 1 Then
                bb1 = b3 + s1
            ElseIf i3 > 1 Then
                bb1 = i3.ToString + b3 + s1
            End If
        Else
            If i3 < 0 Then
                bb1 = "Í-#" + Math.Abs(i3).ToString + "/" + i6.ToString + "#" + b3 + s1 + "Ì"
            Else
                bb1 = "#" + Math.Abs(i3).ToString + "/" + i6.ToString + "#" + b3 + s1
            End If
        End If

        If (i5 = 1) Then
            If (i2 < -1) Then
                st3 = "Í-#1/" + (-1 * i2).ToString + b3 + s1 + "^#Ì"
            ElseIf i2 = -1 Then
                st3 = "Í-#1/" + b3 + s1 + "^#Ì"
            ElseIf i2 = 1 Then
                st3 = "#1/" + b3 + s1 + "^#"
            ElseIf i2 > 1 Then
                st3 = "#1/" + i2.ToString + b3 + s1 + "^#"
            End If
        Else
            If (i2 < 0) Then
                st3 = "Í-#" + i5.ToString + "/" + Math.Abs(i2).ToString + b3 + s1 + "^#Ì"
                If (Math.Abs(i2) = 1) Then st3 = "Í-#" + i5.ToString + "/" + b3 + s1 + "^#Ì"
            Else
                st3 = "#" + i5.ToString + "/" + Math.Abs(i2).ToString + b3 + s1 + "^#"
                If (Math.Abs(i2) = 1) Then st3 = "#" + i5.ToString + "/" + b3 + s1 + "^#"
            End If
        End If

        If (i6 = 1) Then
            If (i3 < -1) Then
                st4 = "Í-#1/" + (-1 * i3).ToString + b3 + s1 + "#Ì"
            ElseIf i3 = -1 Then
                st4 = "Í-#1/" + b3 + s1 + "#Ì"
            ElseIf i3 = 1 Then
                st4 = "#1/" + b3 + s1 + "#"
            ElseIf i3 > 1 Then
                st4 = "#1/" + i3.ToString + b3 + s1 + "#"
            End If
        Else
            If (i3 < 0) Then
                st4 = "Í-#" + i6.ToString + "/" + Math.Abs(i3).ToString + b3 + s1 + "#Ì"
                If (Math.Abs(i3) = 1) Then st4 = "Í-#" + i6.ToString + "/" + b3 + s1 + "#Ì"
            Else
                st4 = "#" + i6.ToString + "/" + Math.Abs(i3).ToString + b3 + s1 + "#"
                If (Math.Abs(i3) = 1) Then st4 = "#" + i6.ToString + "/" + b3 + s1 + "#"
            End If
        End If


        If rnd.Next(0, 2) < 1 Then
            monst0 = b1 + "÷" + b2 + "÷" + bb1
            stkota0 = st1 + "×" + st3 + "×" + st4
        Else
            monst0 = b1 + "÷" + bb1 + "÷" + b2
            stkota0 = st1 + "×" + st4 + "×" + st3
        End If

        ' Answer coefficient i1³·i5·i6 / (i4³·i2·i3), with the sign moved to the numerator and
        ' reduced in two passes exactly as in Siki80.
        i10 = i1 * i1 * i1 * i6 * i5
        i11 = i4 * i4 * i4 * i3 * i2
        If (i11 < 0) Then
            i10 = -1 * i10
            i11 = -1 * i11
        End If
        i8 = 1
        For ii = 1 To 100
            If i10 Mod ii = 0 And i11 Mod ii = 0 Then i8 = ii
        Next
        i10 = i10 \ i8
        i11 = i11 \ i8
        i8 = 1
        For ii = 1 To 100
            If i10 Mod ii = 0 And i11 Mod ii = 0 Then i8 = ii
        Next
        i9 = i10 \ i8
        i7 = i11 \ i8

        ' The coefficient goes into bb2 instead of b3 here because b3 still holds the letter the
        ' answer needs.
        If i7 = 1 Then
            If i9 < -1 Then
                bb2 = i9.ToString
            ElseIf i9 = -1 Then
                bb2 = "-"
            ElseIf i9 = 1 Then
                bb2 = ""
            ElseIf i9 > 1 Then
                bb2 = i9.ToString
            End If
        Else
            If i9 < 0 Then
                bb2 = "-#" + Math.Abs(i9).ToString + "/" + i7.ToString + "#"
            Else
                bb2 = "#" + Math.Abs(i9).ToString + "/" + i7.ToString + "#"
            End If
        End If

        ' The answer is the coefficient text followed by b3, for example "-#1/54#x".
        mkota0 = bb2 + b3
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Problem form: i1·t1 + i2·t2 = i3, solved for t1. The answer is t1 = (−i2·t2 + i3) / i1 in
    ''' lowest terms with a positive denominator.
    ''' </summary>
    Sub MoSiki1()
        syoki()
        miti(1) = 3
        miti(2) = 2

        monst(0) = "次の等式を[  ]内の文字について解きなさい。"

        'はり紙の用意
        Dim i, k, l, i1, i2, i3, i4, i5, i6 As Integer

        Dim s1, s2, s3, s4, s5 As String
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        s5 = ""
        Dim t1, t2 As String
        t1 = ""
        t2 = ""
        Dim n, nn As Integer

        ' n is 0..11, so each of the three letter pairs has four of twelve chances.
        n = rnd.Next(0, 12)
        If (n >= 0 And n <= 3) Then
            t1 = "x"
            t2 = "y"
        ElseIf (n >= 4 And n <= 7) Then
            t1 = "m"
            t2 = "n"
        ElseIf (n >= 8 And n <= 11) Then
            t1 = "a"
            t2 = "b"
        End If

        i1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then i1 = -1 * i1
        ' i keeps the original signed i1 for the unreduced step in stkota1, because i1 itself is
        ' overwritten after reduction.
        i = i1
        i2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then i2 = -1 * i2
        i3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then i3 = -1 * i3

        If (i1 < -1) Then
            s1 = i1.ToString + t1
        ElseIf i1 = -1 Then
            s1 = "-" + t1
        ElseIf i1 = 1 Then
            s1 = t1
        ElseIf i1 > 1 Then
            s1 = i1.ToString + t1
        End If

        ' s2 is the t2 term as written in the problem, with an explicit sign. s4 is the same term
        ' negated after it moves to the right-hand side.
        If (i2 < -1) Then
            s2 = i2.ToString + t2
            s4 = (-1 * i2).ToString + t2
        ElseIf i2 = -1 Then
            s2 = "-" + t2
            s4 = t2
        ElseIf i2 = 1 Then
            s2 = "+" + t2
            s4 = "-" + t2
        ElseIf i2 > 1 Then
            s2 = "+" + i2.ToString + t2
            s4 = "-" + i2.ToString + t2
        End If

        s3 = i3.ToString
        s5 = s3
        ' s5 is the constant with an explicit leading '+' when positive, so that it can follow s4
        ' directly.
        If i3 > 0 Then s5 = "+" + i3.ToString
        monst0 = s1 + s2 + "=" + s3 + "   [" + t1 + "]"
        ' stkota0 is the first step, i1·t1 = −i2·t2 + i3.
        stkota0 = s1 + "=" + s4 + s5

        ' i4/i5 over i6 form the solution fraction. If the denominator i6 is negative, all three
        ' are negated so that the denominator is positive.
        i4 = -1 * i2
        i5 = i3
        i6 = i1
        If (i6 < 0) Then
            i4 = -1 * i4
            i5 = -1 * i5
            i6 = -1 * i6
        End If

        ' The largest divisor up to 10 that divides all three is taken. This suffices because
        ' every value lies within ±9.
        l = 1
        For ii = 1 To 10
            If i4 Mod ii = 0 And i5 Mod ii = 0 And i6 Mod ii = 0 Then l = ii
        Next
        i2 = i4 \ l
        i3 = i5 \ l
        i1 = i6 \ l
        If i3 < 0 Then
            s3 = i3.ToString
        Else
            s3 = "+" + i3.ToString
        End If

        If (i2 < -1) Then
            s2 = i2.ToString + t2
        ElseIf i2 = -1 Then
            s2 = "-" + t2
        ElseIf i2 = 1 Then
            s2 = t2
        ElseIf i2 > 1 Then
            s2 = i2.ToString + t2
        End If
        ' With a denominator of 1 the answer has no fraction. Otherwise both terms share one
        ' fraction bar.
        If (i1 = 1) Then
            mkota0 = t1 + "=" + s2 + s3
        Else
            mkota0 = t1 + "=#" + s2 + s3 + "/" + i1.ToString + "#"
        End If

        ' stkota1 shows the division by the original, possibly negative, coefficient before any
        ' reduction.
        If (i = 1) Then
            stkota1 = t1 + "=" + s4 + s5
        Else
            stkota1 = t1 + "=#" + s4 + s5 + "/" + i.ToString + "#"
        End If

        ' Example: i1=-2, i2=4, i3=6 gives "-2x+4y=6", then stkota0 "-2x=-4y+6", stkota1
        ' "x=#-4y+6/-2#", and mkota0 "x=2y-3". These differ, so stkota2 repeats the answer.
        If stkota1 = mkota0 Then
            stkota2 = ""
        Else
            stkota2 = mkota0
        End If
    End Sub


    ''' <summary>
    ''' Problem form: t2 = i1·t1 + i2, solved for t1. The answer is t1 = (1/i1)·t2 − i2/i1, with
    ''' each coefficient given its own reduced fraction.
    ''' </summary>
    Sub MoSiki2()
        syoki()
        miti(1) = 3
        miti(2) = 3

        monst(0) = "次の等式を[  ]内の文字について解きなさい。"


        'はり紙の用意
        Dim i1, i2, i3, i4, i5, i6, ii, ii1 As Integer

        Dim s1, s2, s3, s4, s5 As String
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        s5 = ""
        Dim t1, t2 As String
        t1 = ""
        t2 = ""
        Dim n, nn As Integer

        n = rnd.Next(0, 12)
        If (n >= 0 And n <= 3) Then
            t1 = "x"
            t2 = "y"
        ElseIf (n >= 4 And n <= 7) Then
            t1 = "m"
            t2 = "n"
        ElseIf (n >= 8 And n <= 11) Then
            t1 = "a"
            t2 = "b"
        End If

        '例題の係数等式の右辺を取得する

        i1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then i1 = -1 * i1
        i2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then i2 = -1 * i2

        ' s1 is the t1 term of the problem. s3 is its negation, used after the terms are swapped
        ' across the equals sign.
        If (i1 < -1) Then
            s1 = i1.ToString + t1
            s3 = (-1 * i1).ToString + t1
        ElseIf i1 = -1 Then
            s1 = "-" + t1
            s3 = t1
        ElseIf i1 = 1 Then
            s1 = t1
            s3 = "-" + t1
        ElseIf i1 > 1 Then
            s1 = i1.ToString + t1
            s3 = "-" + i1.ToString + t1
        End If


        ' i4 is the coefficient of t1 in the first step, −i1, and it becomes the divisor in
        ' stkota1.
        i4 = -1 * i1
        If (i2 < 0) Then
            s2 = i2.ToString
        Else
            s2 = "+" + i2.ToString
        End If

        s5 = s2

        monst0 = t2 + "=" + s1 + s2 + "    [" + t1 + "]"
        ' stkota0 is −i1·t1 = −t2 + i2, with s2 carrying its own sign.
        stkota0 = s3 + "=-" + t2 + s2


        ' s4 is the t2 term of the answer, 1/|i1| with i1's sign placed in front. When |i1| = 1
        ' the fraction is dropped.
        i6 = 1
        i5 = i1
        If (i5 < 0) Then
            i6 = -1 * i6
            i5 = -1 * i5
        End If
        If i5 = 1 Then
            If i6 = -1 Then
                s4 = "-" + t2
            ElseIf i6 = 1 Then
                s4 = t2
            End If
        Else
            If (i6 < 0) Then
                s4 = "-#1/" + i5.ToString + "#" + t2
            Else
                s4 = "#1/" + i5.ToString + "#" + t2
            End If
        End If

        ' The constant of the answer is −i2/i1, with the sign moved off the denominator and the
        ' result reduced by divisors up to 10.
        i3 = -1 * i2
        i5 = i1
        If (i5 < 0) Then
            i3 = -1 * i3
            i5 = -1 * i5
        End If

        ii1 = 1
        For ii = 1 To 10
            If i3 Mod ii = 0 And i5 Mod ii = 0 Then ii1 = ii
        Next
        i3 = i3 \ ii1
        i5 = i5 \ ii1

        If (i5 = 1) Then
            If (i3 < 0) Then
                s2 = i3.ToString
            Else
                s2 = "+" + i3.ToString
            End If
        Else
            If i3 < 0 Then
                s2 = "-#" + (-1 * i3).ToString + "/" + i5.ToString + "#"
            Else
                s2 = "+#" + i3.ToString + "/" + i5.ToString + "#"
            End If
        End If

        ' Example: i1=3, i2=-6 gives "y=3x-6", then stkota0 "-3x=-y-6", stkota1 "x=#-y-6/-3#", and
        ' mkota0 "x=#1/3#y+2".
        mkota0 = t1 + "=" + s4 + s2
        ' Only when i4 is 1 (that is, i1 = -1) is there no division step to show. In that case
        ' stkota1 holds the answer only if it differs from stkota0.
        If i4 = 1 Then
            If (stkota0 = mkota0) Then
                stkota1 = ""
                stkota2 = ""
            Else
                stkota1 = mkota0
                stkota2 = ""
            End If
        Else
            stkota1 = t1 + "=#-" + t2 + s5 + "/" + i4.ToString + "#"
        End If

        ' stkota2 repeats the answer only when stkota1 is not empty and differs from it.
        If (stkota1 = mkota0) Or (stkota1 = "") Then
            stkota2 = ""
        Else
            stkota2 = mkota0
        End If
    End Sub


    ''' <summary>
    ''' Problem form: t3 = (i1·t1 + i4·t2) / i5, solved for t1. The answer is t1 = (i5/i1)·t3 +
    ''' (−i4/i1)·t2.
    ''' </summary>
    Sub MoSiki3()

        syoki()
        miti(1) = 3
        miti(2) = 3

        monst(0) = "次の等式を[  ]内の文字について解きなさい。"


        'はり紙の用意
        Dim i1, i2, i3, i4, i5, i6, i7, ii, ii1 As Integer

        Dim s1, s2, s3, s4, s5, s6 As String
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        s5 = ""
        s6 = ""
        Dim t1, t2, t3, t4 As String
        t1 = ""
        t2 = ""
        t3 = ""
        t4 = ""

        Dim n, nn As Integer

        n = rnd.Next(0, 12)

        If n >= 0 And n <= 3 Then
            t1 = "x"
            t2 = "y"
            t3 = "a"
        ElseIf n >= 4 And n <= 7 Then
            t1 = "a"
            t2 = "b"
            t3 = "x"
        ElseIf n >= 8 And n <= 11 Then
            t1 = "b"
            t2 = "c"
            t3 = "a"
        End If


        ' Draws coefficients, reduces all three by their common divisor up to 10, and redraws
        ' while the denominator reduces to 1. As a result, the problem always shows a true
        ' fraction and i5 ends at 2 or more.
        Do
            '例題の係数等式の右辺を取得する

            i1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then i1 = -1 * i1
            i4 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then i4 = -1 * i4
            i5 = rnd.Next(1, 10)

            i2 = i1
            i3 = i4
            i6 = i5


            ii1 = 1
            For ii = 1 To 10
                If i2 Mod ii = 0 And i3 Mod ii = 0 And i6 Mod ii = 0 Then ii1 = ii
            Next
            i2 = i2 \ ii1
            i3 = i3 \ ii1
            i6 = i6 \ ii1
        Loop While i6 = 1

        ' The reduced values replace the drawn ones, so every later string uses the lowest-terms
        ' problem.
        i1 = i2
        i4 = i3
        i5 = i6

        If (i1 < -1) Then
            s1 = i1.ToString + t1
            s5 = (-1 * i1).ToString + t1
        ElseIf i1 = -1 Then
            s1 = "-" + t1
            s5 = t1
        ElseIf i1 = 1 Then
            s1 = t1
            s5 = "-" + t1
        ElseIf i1 > 1 Then
            s1 = i1.ToString + t1
            s5 = "-" + i1.ToString + t1
        End If

        ' i7 = −i1 is the coefficient of t1 after both sides are multiplied by i5 and the terms
        ' are rearranged. It is the divisor in stkota1.
        i7 = -1 * i1
        If (i4 < -1) Then
            s2 = i4.ToString + t2
        ElseIf i4 = -1 Then
            s2 = "-" + t2
        ElseIf i4 = 1 Then
            s2 = "+" + t2
        ElseIf i4 > 1 Then
            s2 = "+" + i4.ToString + t2
        End If

        s3 = i5.ToString

        monst0 = t3 + "=#" + s1 + s2 + "/" + s3 + "#" + "   [" + t1 + "]"
        If i5 = 1 Then
            s6 = "-" + t3
        Else
            s6 = "-" + i5.ToString + t3
        End If

        ' stkota0 is −i1·t1 = −i5·t3 + i4·t2. s4 keeps this signed t2 term because s2 is rebuilt
        ' below.
        stkota0 = s5 + "=" + s6 + s2
        s4 = s2

        '右辺(a+b)/cを(-1×(a+b))/cに直す
        i2 = i5
        ' The coefficient of t3 in the answer is i5/i1. The sign is moved to the numerator, and
        ' the result is reduced and written with ±1 shown as a bare sign.
        i6 = i1
        If (i6 < 0) Then
            i2 = -1 * i2
            i6 = -1 * i6
        End If

        ii1 = 1
        For ii = 1 To 10
            If i2 Mod ii = 0 And i6 Mod ii = 0 Then ii1 = ii
        Next
        i2 = i2 \ ii1
        i6 = i6 \ ii1

        If (i6 = 1) Then
            If (i2 < -1) Then
                s3 = i2.ToString + t3
            ElseIf i2 = -1 Then
                s3 = "-" + t3
            ElseIf i2 = 1 Then
                s3 = t3
            ElseIf i2 > 1 Then
                s3 = i2.ToString + t3
            End If
        Else
            If i2 < 0 Then
                s3 = "-#" + (-1 * i2).ToString + "/" + i6.ToString + "#" + t3
            Else
                s3 = "#" + i2.ToString + "/" + i6.ToString + "#" + t3
            End If
        End If

        ' The coefficient of t2 in the answer is −i4/i1, normalised and reduced the same way. It
        ' always gets an explicit sign because it follows the t3 term.
        i3 = -1 * i4
        i6 = i1
        If (i6 < 0) Then
            i3 = -1 * i3
            i6 = -1 * i6
        End If

        ii1 = 1
        For ii = 1 To 10
            If i3 Mod ii = 0 And i6 Mod ii = 0 Then ii1 = ii
        Next
        i3 = i3 \ ii1
        i6 = i6 \ ii1

        If (i6 = 1) Then
            If (i3 < -1) Then
                s2 = i3.ToString + t2
            ElseIf i3 = -1 Then
                s2 = "-" + t2
            ElseIf i3 = 1 Then
                s2 = "+" + t2
            ElseIf i3 > 1 Then
                s2 = "+" + i3.ToString + t2
            End If
        Else
            If i3 < 0 Then
                s2 = "-#" + (-1 * i3).ToString + "/" + i6.ToString + "#" + t2
            Else
                s2 = "+#" + i3.ToString + "/" + i6.ToString + "#" + t2
            End If
        End If

        ' Example: i1=2, i4=-3, i5=4 with x, y, a gives "a=#2x-3y/4#", then stkota0 "-2x=-4a-3y",
        ' stkota1 "x=#-4a-3y/-2#", and mkota0 "x=2a+#3/2#y".
        mkota0 = t1 + "=" + s3 + s2

        ' When i7 is 1 there is no division to show, so stkota1 is the answer itself and stkota2
        ' ends up empty.
        If (i7 = 1) Then
            stkota1 = mkota0
        Else
            stkota1 = t1 + "=#" + s6 + s4 + "/" + i7.ToString + "#"
        End If

        If (stkota1 = mkota0) Then
            stkota2 = ""
        Else
            stkota2 = mkota0
        End If

    End Sub
End Class
