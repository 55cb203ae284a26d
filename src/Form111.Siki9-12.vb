' Generates practice problems that multiply a two-term linear expression by a number, writing each
' into shared form fields instead of returning a value. Each routine calls syoki, sets entries of
' miti, puts the instruction into monst(0), the problem into monst0, the answer into mkota0 and
' worked steps into stkota0 to stkota2. Siki9 and Siki10 use an integer factor, placed in front of
' the bracket or after it. Siki11 and Siki12 use a reduced non-integer fraction written between #
' marks. Every routine turns coefficients into text with the same Select Case pattern.
Option Strict On
Option Explicit On
Imports System.Math
Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a problem like "-4(3x-2y)". For a1=3, a2=-2, a3=-4 it produces monst0 "-4(3x-2y)",
    ''' stkota0 "-4×3x+(-4)×(-2y)" and mkota0 "-12x+8y".
    ''' </summary>
    Sub Siki9()

        ' Called before any field below is set, so these assignments override anything it writes
        ' to the same fields.
        syoki()
        miti(1) = 1
        miti(10) = 3
        monst(0) = "次の計算をしなさい。"

        Dim a1, a2, a3, ans1, ans2 As Integer, moji, moji2, moji3 As String
        moji = "" : moji2 = "" : moji3 = "" : Dim x_moji As String = "" : Dim y_moji As String = ""
        Dim x_mkota0 As String = "" : Dim y_mkota0 As String = "" : Dim st, st2 As String
        st = "" : st2 = "" : Dim x_st As String = "" : Dim y_st As String = ""
        Dim rnd2 As Integer
        ' rnd.Next(0, 10) returns 0 to 9. Values 0–7 (eight in ten) give x and y, 8 gives a and b,
        ' and 9 gives the pair "x^" and "x".
        rnd2 = rnd.Next(0, 10)
        If (rnd2 >= 0 AndAlso rnd2 <= 7) Then
            x_moji = "x" : y_moji = "y"
        ElseIf (rnd2 = 8) Then
            x_moji = "a" : y_moji = "b"
        ElseIf (rnd2 = 9) Then
            x_moji = "x^" : y_moji = "x"
        End If


        ' Each coefficient is a magnitude from 1 to 9, made negative with a one-in-two chance, so
        ' zero never occurs and every product below is nonzero.
        a1 = rnd.Next(1, 10) : If (rnd.Next(0, 2) < 1) Then a1 = -1 * a1
        a2 = rnd.Next(1, 10) : If (rnd.Next(0, 2) < 1) Then a2 = -1 * a2
        a3 = rnd.Next(1, 10) : If (rnd.Next(0, 2) < 1) Then a3 = -1 * a3
        ' Turns a factor of 1 into -1, so a3 is never 1 and -1 comes up twice as often as any
        ' other value.
        If (a3 = 1) Then a3 = -1
        ' Shared formatting rule: 1 becomes the bare letter, -1 a minus sign and the letter, and
        ' any other value the number followed by the letter. The leading term gets no plus sign.
        Select Case a1
            Case Is < -1
                moji = a1.ToString & x_moji
            Case Is = -1
                moji = "-" & x_moji
            Case Is = 1
                moji = x_moji
            Case Is > 1
                moji = a1.ToString & x_moji
        End Select
        ' The second term carries its own sign, with "+" added when positive, so it can be
        ' appended straight after the first.
        Select Case a2
            Case Is < -1
                moji2 = a2.ToString & y_moji
            Case Is = -1
                moji2 = "-" & y_moji
            Case Is = 1
                moji2 = "+" & y_moji
            Case Is > 1
                moji2 = "+" & a2.ToString() & y_moji
        End Select
        ' The factor is written without a multiplication sign, and -1 becomes a lone "-", giving
        ' e.g. "-(x+3y)".
        Select Case a3
            Case Is < -1
                moji3 = a3.ToString
            Case Is = -1
                moji3 = "-"
            Case Is = 1
                moji3 = ""
            Case Is > 1
                moji3 = a3.ToString
        End Select

        monst0 = moji3 & "(" & moji & moji2 & ")"
        ' The answer terms are a1×a3 and a2×a3, formatted by the same rules. For example, a1=-1
        ' and a3=-1 give ans1=1 and the bare "x".
        ans1 = a1 * a3
        Select Case ans1
            Case Is < -1
                x_mkota0 = ans1.ToString & x_moji
            Case Is = -1
                x_mkota0 = "-" & x_moji
            Case Is = 0
                x_mkota0 = ""
            Case Is = 1
                x_mkota0 = x_moji
            Case Is > 1
                x_mkota0 = ans1.ToString & x_moji
        End Select
        ans2 = a3 * a2
        Select Case ans2
            Case Is < -1
                mkota0 = x_mkota0 & ans2.ToString & y_moji
            Case Is = -1
                mkota0 = x_mkota0 & "-" & y_moji
            Case Is = 0
                mkota0 = x_mkota0 & ""
            Case Is = 1
                mkota0 = x_mkota0 & "+" & y_moji
            Case Is > 0
                mkota0 = x_mkota0 & "+" & ans2.ToString & y_moji
        End Select

        '文字式で書く
        If a1 < 0 Then
            ' In the worked step the x term is written as factor × term, with the term bracketed
            ' when negative, e.g. "3×(-2x)".
            x_st = a3.ToString & "×(" & moji & ")"
        Else
            x_st = a3.ToString & "×" & moji
        End If
        ' The y part always starts with "+". It brackets the factor when the factor is negative
        ' and the term when the term is negative, so a3=-4, a2=-2 gives "+(-4)×(-2y)".
        If a3 < 0 Then
            If a2 < 0 Then
                y_st = "+(" & a3.ToString & ")×(" & moji2 & ")"
            Else
                y_st = "+(" & a3.ToString & ")×" & a2.ToString & y_moji
                ' When a2 is 1 the coefficient is dropped, giving "+(-4)×y" rather than "×1y".
                If a2 = 1 Then
                    y_st = "+(" & a3.ToString & ")×" & y_moji
                End If
            End If
        Else
            If a2 < 0 Then
                y_st = "+" & a3.ToString & "×(" & moji2 & ")"
            Else
                y_st = "+" & a3.ToString & "×" & a2.ToString & y_moji
                If a2 = 1 Then
                    y_st = "+" & a3.ToString & "×" & y_moji
                End If
            End If
        End If
        ' stkota0 holds the expanded multiplication, stkota1 the answer, and stkota2 is cleared.
        stkota0 = x_st & y_st
        stkota1 = mkota0
        stkota2 = ""

    End Sub


    ''' <summary>
    ''' Same distribution as Siki9, but the factor is written after the bracket with a
    ''' multiplication sign. miti(10) is not set here.
    ''' </summary>
    Sub Siki10()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a1, a2, a3, ans1, ans2 As Integer, moji, moji2, moji3 As String
        moji = "" : moji2 = "" : moji3 = "" : Dim x_moji As String = "" : Dim y_moji As String = ""
        Dim x_mkota0 As String = "" : Dim y_mkota0 As String = "" : Dim st, st2 As String
        st = "" : st2 = "" : Dim x_st As String = "" : Dim y_st As String = ""
        Dim rnd2 As Integer
        rnd2 = rnd.Next(0, 10)
        If (rnd2 >= 0 AndAlso rnd2 <= 7) Then
            x_moji = "x" : y_moji = "y"
        ElseIf (rnd2 = 8) Then
            x_moji = "a" : y_moji = "b"
        ElseIf (rnd2 = 9) Then
            x_moji = "x^" : y_moji = "x"
        End If

        a1 = rnd.Next(1, 10) : If (rnd.Next(0, 2) < 1) Then a1 = -1 * a1
        a2 = rnd.Next(1, 10) : If (rnd.Next(0, 2) < 1) Then a2 = -1 * a2
        a3 = rnd.Next(1, 10) : If (rnd.Next(0, 2) < 1) Then a3 = -1 * a3
        ' As in Siki9, a3 is never 1 after this line.
        If (a3 = 1) Then a3 = -1
        Select Case a1
            Case Is < -1
                moji = a1.ToString & x_moji
            Case Is = -1
                moji = "-" & x_moji
            Case Is = 1
                moji = x_moji
            Case Is > 1
                moji = a1.ToString & x_moji
        End Select
        Select Case a2
            Case Is < -1
                moji2 = a2.ToString & y_moji
            Case Is = -1
                moji2 = "-" & y_moji
            Case Is = 1
                moji2 = "+" & y_moji
            Case Is > 1
                moji2 = "+" & a2.ToString & y_moji
        End Select
        ' Negative factors are bracketed because they follow a multiplication sign.
        Select Case a3
            Case Is < -1
                moji3 = "(" & a3.ToString & ")"
            Case Is = -1
                moji3 = "(-1)"
            Case Is = 1
                moji3 = "0"
            Case Is > 1
                moji3 = a3.ToString
        End Select

        ' For a1=2, a2=5, a3=-3 this gives "(2x+5y)×(-3)" and the answer "-6x-15y". The step in
        ' stkota0 becomes "2x×(-3)+5y×(-3)", with moji2 supplying its own sign between the
        ' products.
        monst0 = "(" & moji & moji2 & ")" & "×" & moji3
        ans1 = a1 * a3
        Select Case ans1
            Case Is < -1
                x_mkota0 = ans1.ToString & x_moji
            Case Is = -1
                x_mkota0 = "-" & x_moji
            Case Is = 0
                x_mkota0 = ""
            Case Is = 1
                x_mkota0 = x_moji
            Case Is > 1
                x_mkota0 = ans1.ToString & x_moji
        End Select
        ans2 = a3 * a2
        Select Case ans2
            Case Is < -1
                mkota0 = x_mkota0 & ans2.ToString & y_moji
            Case Is = -1
                mkota0 = x_mkota0 & "-" & y_moji
            Case Is = 0
                mkota0 = x_mkota0 & ""
            Case Is = 1
                mkota0 = x_mkota0 & "+" & y_moji
            Case Is > 0
                mkota0 = x_mkota0 & "+" & ans2.ToString & y_moji
        End Select

        '文字式で書く
        stkota0 = moji & "×" & moji3 & moji2 & "×" & moji3
        stkota1 = mkota0
        stkota2 = ""

    End Sub


    ''' <summary>
    ''' Multiplies a two-term expression by a fraction and reduces each resulting coefficient to
    ''' lowest terms on its own.
    ''' </summary>
    Sub Siki11()
        syoki()
        miti(1) = 1 : miti(10) = 3
        monst(0) = "次の計算をしなさい。"
        Dim a1, a2, a3, a4, a5, a6, a7 As Integer
        Dim moji, moji2, moji3 As String
        Dim x_moji As String = "" : Dim y_moji As String = "" : Dim x_st As String = "" : Dim y_st As String = ""
        Dim bunsika As String
        Dim bunbo As String
        Dim bunsi As String
        bunsika = "" : bunbo = "" : bunsi = ""
        moji = "" : moji2 = "" : moji3 = "" : x_moji = "" : y_moji = ""
        '4. x_moji,y_mojiのランダム設定
        Dim seed As Integer
        '================
        seed = rnd.Next(0, 10)
        If (seed >= 0 AndAlso seed <= 7) Then
            x_moji = "x" : y_moji = "y"
        ElseIf (seed = 8) Then
            x_moji = "a" : y_moji = "b"
        ElseIf (seed = 9) Then
            x_moji = "x^" : y_moji = "x"
        End If
        '8x2+5x

        a1 = rnd.Next(1, 10) : If (rnd.Next(0, 2) < 1) Then a1 = -1 * a1
        a2 = rnd.Next(1, 10) : If (rnd.Next(0, 2) < 1) Then a2 = -1 * a2
        Select Case a1
            Case Is < -1
                moji = a1.ToString & x_moji
            Case Is = -1
                moji = "-" & x_moji
            Case Is = 1
                moji = x_moji
            Case Is > 1
                moji = a1.ToString & x_moji
        End Select
        Select Case a2
            Case Is < -1
                moji2 = a2.ToString & y_moji
            Case Is = -1
                moji2 = "-" & y_moji
            Case Is = 1
                moji2 = "+" & y_moji
            Case Is > 1
                moji2 = "+" & a2.ToString & y_moji
        End Select
        'x_moji,y_moji設定
        '3/4

        'a3-a4(3.8/4.10みたいに)に
        '範囲を変えて主に狭く
        Do
            ' Picks a numerator and denominator from 1 to 9 and repeats until the reduced
            ' denominator is not 1, so the factor is never a whole number. For example, 6/3 is
            ' rejected and 6/4 is kept.
            a3 = CInt(rnd.Next(1, 10))
            a4 = CInt(rnd.Next(1, 10))
            a5 = a3 : a6 = a4 : a7 = 1
            ' Trial division keeps the largest x up to 10 that divides both values. Since both are
            ' at most 9, this is their greatest common divisor.
            For x As Integer = 1 To 10
                If a5 Mod x = 0 And a6 Mod x = 0 Then
                    a7 = x
                End If
            Next
            ' The division is exact because a7 divides both values, so CInt only converts the
            ' Double result back to Integer.
            a5 = CInt(a5 / a7)
            a6 = CInt(a6 / a7)

        Loop Until a6 <> 1
        ' The sign is applied after the loop. It does not change the common divisor, so the
        ' reduced denominator stays above 1.
        If (rnd.Next(0, 2) < 1) Then a3 = -1 * a3

        ' Reduces again so a3/a4 hold the lowest-terms fraction, e.g. 6/4 becomes 3/2 or -3/2.
        a5 = a3 : a6 = a4 : a7 = 1
        For x As Integer = 1 To 10
            If a5 Mod x = 0 And a6 Mod x = 0 Then
                a7 = x
            End If
        Next
        a5 = CInt(a5 / a7)
        a6 = CInt(a6 / a7)

        a3 = a5 : a4 = a6

        If (a6 = 1) Then
            bunsika = a3.ToString()
        Else
            ' Fractions sit between # marks with any minus sign outside, e.g. "-#3/2#". For the
            ' worked step a negative fraction is also wrapped in two marker characters, while a
            ' positive one is used as is.
            If (a3 < 0) Then
                bunsika = "-#" & System.Math.Abs(a3).ToString & "/" & a4.ToString() & "#"
                x_st = "Í" & bunsika & "Ì"
            Else
                bunsika = "#" & System.Math.Abs(a3).ToString & "/" & a4.ToString() & "#"
                x_st = bunsika
            End If
        End If
        ' monst0 puts the fraction directly before the bracket, e.g. "#2/3#(6x+9y)".
        monst0 = bunsika & "(" & moji & moji2 & ")"
        ' The x coefficient of the answer is a1×a3 over a4, reduced. A divisor search up to 10
        ' suffices because a4 is at most 9. For a1=6 with 2/3, 12/3 reduces to 4/1 and prints
        ' "4x".
        a5 = a1 * a3
        a6 = a4
        a7 = 1
        For x As Integer = 1 To 10
            If a5 Mod x = 0 And a6 Mod x = 0 Then
                a7 = x
            End If
        Next
        a5 = CInt(a5 / a7)
        a6 = CInt(a6 / a7)

        If (a6 = 1) Then
            Select Case a5
                Case Is < -1
                    mkota0 = a5.ToString & x_moji
                Case Is = -1
                    mkota0 = "-" & x_moji
                Case Is = 0
                    mkota0 = ""
                Case Is = 1
                    mkota0 = x_moji
                Case Is > 1
                    mkota0 = a5.ToString & x_moji
            End Select
        Else
            ' A non-integer result keeps its sign outside the # marks and the letter after them,
            ' so a1=3 with -1/2 gives "-#3/2#x".
            If (a5 < 0) Then
                mkota0 = "-#" & System.Math.Abs(a5).ToString & "/" & a6.ToString() & "#" & x_moji
            Else
                mkota0 = "#" & System.Math.Abs(a5).ToString & "/" & a6.ToString() & "#" & x_moji
            End If
            If (a5 = 0) Then
                mkota0 = ""
            End If
        End If

        ' Same reduction for a2×a3. Unlike the first term, a positive result gets a leading "+" so
        ' it can follow the x term.
        a5 = a2 * a3
        a6 = a4
        a7 = 1
        For x As Integer = 1 To 10
            If a5 Mod x = 0 And a6 Mod x = 0 Then
                a7 = x
            End If
        Next
        a5 = CInt(a5 / a7)
        a6 = CInt(a6 / a7)
        If (a6 = 1) Then
            Select Case a5
                Case Is < -1
                    mkota0 = mkota0 & a5.ToString & y_moji
                Case Is = -1
                    mkota0 = mkota0 & "-" & y_moji
                Case Is = 0
                    mkota0 = mkota0 & ""
                Case Is = 1
                    mkota0 = mkota0 & "+" & y_moji
                Case Is > 1
                    mkota0 = mkota0 & "+" & a5.ToString & y_moji
            End Select
        Else
            If (a5 < 0) Then
                mkota0 = mkota0 & "-#" & System.Math.Abs(a5).ToString & "/" & a6.ToString() & "#" & y_moji
            Else
                mkota0 = mkota0 & "+#" & System.Math.Abs(a5).ToString & "/" & a6.ToString() & "#" & y_moji
            End If
            If (a5 = 0) Then
                mkota0 = mkota0
            End If
        End If
        If (mkota0 = "") Then
            mkota0 = "0"
        End If

        ' For the worked step, negative terms are bracketed. A positive second term loses its "+"
        ' because a "+" is already written between the two products.
        If (a1 < 0) Then
            moji = "(" + moji + ")"
        Else
            moji = moji
        End If
        If (a2 < 0) Then
            moji2 = "(" + moji2 + ")"
        Else
            moji2 = moji2.Replace("+", "")
        End If
        ' For 2/3 with 6x+9y this gives "#2/3#×6x+#2/3#×9y", and the answer "4x+6y" goes to
        ' stkota1.
        stkota0 = bunsika & "×" & moji & "+" & x_st & "×" & moji2
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Multiplies by a fraction whose denominator divides the y coefficient. The answer is written
    ''' as a single fraction over a common denominator when one remains.
    ''' </summary>
    Sub Siki12()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a1, a2, a3, a4, a5, a6, a7, a8, a9 As Integer
        Dim bunbo_moji As String, bunsi_moji2 As String, bunmmkota0 As String
        Dim bunsi_st As String, bunbo_st As String
        Dim bunsika As String = ""
        bunbo_moji = "" : bunsi_moji2 = "" : bunmmkota0 = ""
        bunsi_st = "" : bunbo_st = "" : Dim moji, moji2 As String, moji3, moji4 As String
        moji = "" : moji2 = "" : moji3 = "" : moji4 = "" : Dim x_moji As String = "" : Dim y_moji As String = ""
        Dim rnd2 As Integer
        rnd2 = rnd.Next(0, 10)
        If (rnd2 >= 0 AndAlso rnd2 <= 7) Then
            x_moji = "x" : y_moji = "y"
        ElseIf (rnd2 = 8) Then
            x_moji = "a" : y_moji = "b"
        ElseIf (rnd2 = 9) Then
            x_moji = "x^" : y_moji = "x"
        End If

        ' The outer loop redraws the expression and the fraction until the reduced denominator a4
        ' divides a2. With a2=-6, a denominator of 2 or 3 is accepted and 4 is rejected, since -6
        ' Mod 4 is -2.
        Do
            a1 = rnd.Next(1, 10) : If (rnd.Next(0, 2) < 1) Then a1 = -1 * a1
            ' a2 is a1 times 2 to 6 with a random sign, so a2 is always a multiple of a1 and at
            ' least twice its size.
            a2 = a1 * rnd.Next(2, 7) : If (rnd.Next(0, 2) < 1) Then a2 = -1 * a2

            Select Case a1
                Case Is < -1
                    moji = a1.ToString & x_moji
                Case Is = -1
                    moji = "-" & x_moji
                Case Is = 1
                    moji = x_moji
                Case Is > 1
                    moji = a1.ToString & x_moji
            End Select
            ' The original first term is saved because moji is overwritten when the answer and
            ' steps are formatted.
            bunsi_st = moji
            Select Case a2
                Case Is < -1
                    moji2 = a2.ToString & y_moji
                Case Is = -1
                    moji2 = "-" & y_moji
                Case Is = 1
                    moji2 = "+" & y_moji
                Case Is > 1
                    moji2 = "+" & a2.ToString & y_moji
            End Select
            ' The original second term is saved for the same reason.
            bunsi_moji2 = moji2


            ' Same non-integer fraction draw as Siki11, reduced again after the random sign.
            Do
                a3 = rnd.Next(1, 10)
                a4 = rnd.Next(1, 10)
                a5 = a3 : a8 = a4 : a9 = 1
                For x As Integer = 1 To 10
                    If a5 Mod x = 0 And a8 Mod x = 0 Then
                        a9 = x
                    End If
                Next
                a5 = CInt(a5 / a9) : a8 = CInt(a8 / a9)
            Loop Until a8 <> 1
            If (rnd.Next(0, 2) < 1) Then a3 = -1 * a3
            a5 = a3 : a8 = a4 : a9 = 1
            For x As Integer = 1 To 10
                If a5 Mod x = 0 And a8 Mod x = 0 Then
                    a9 = x
                End If
            Next
            a5 = CInt(a5 / a9) : a8 = CInt(a8 / a9)
            a3 = a5 : a4 = a8
        Loop Until a2 Mod a4 = 0 '割り切れるまで

        If (a4 = 1) Then
            bunsika = a3.ToString()
        Else
            If (a3 < 0) Then
                bunsika = "-#" & System.Math.Abs(a3).ToString & "/" & a4.ToString() & "#"
            Else
                bunsika = "#" & System.Math.Abs(a3).ToString & "/" & a4.ToString() & "#"
            End If
        End If

        monst0 = bunsika & "(" + moji + moji2 + ")"

        ' The answer numerators a1×a3 and a2×a3 and the denominator a4 are all divided by their
        ' largest common divisor up to 10. With 2x-6y and 1/2, the values 2, -6 and 2 share 2 and
        ' become 1, -3 and 1, so mkota0 is "x-3y".
        a5 = a1 * a3 : a8 = a2 * a3
        a9 = a4 : a6 = 1
        For x As Integer = 1 To 10
            If a5 Mod x = 0 And a8 Mod x = 0 And a9 Mod x = 0 Then
                a6 = x
            End If
        Next
        a5 = CInt(a5 / a6) : a8 = CInt(a8 / a6) : a9 = CInt(a9 / a6)
        Select Case a5
            Case Is < -1
                moji = a5.ToString & x_moji
            Case Is = -1
                moji = "-" & x_moji
            Case Is = 1
                moji = x_moji
            Case Is > 1
                moji = a5.ToString & x_moji
        End Select
        Select Case a8
            Case Is < -1
                moji2 = a8.ToString & y_moji
            Case Is = -1
                moji2 = "-" & y_moji
            Case Is = 1
                moji2 = "+" & y_moji
            Case Is > 1
                moji2 = "+" & a8.ToString & y_moji
        End Select
        mkota0 = moji + moji2

        ' If a denominator remains, the whole expression goes inside one pair of # marks. With
        ' 3x+6y and 1/2 the values share only 1, giving "#3x+6y/2#".
        If (a9 = 1) Then
            mkota0 = mkota0
        Else
            mkota0 = "#" & mkota0 & "/" & a9.ToString() & "#"
        End If

        If (mkota0 = "") Then
            mkota0 = "0"
        End If

        ' stkota0 shows the numerator multiplied into the bracket, over a4. An a3 of -1 is written
        ' as a bare sign, and an a3 of 1 is left out.
        stkota0 = "#" + a3.ToString + "(" + bunsi_st + bunsi_moji2 + ")/" + a4.ToString + "#"
        If (a3 = -1) Then
            stkota0 = "#" + "-(" + bunsi_st + bunsi_moji2 + ")/" + a4.ToString + "#"
        End If
        If (a3 = 1) Then
            stkota0 = "#" + bunsi_st + bunsi_moji2 + "/" + a4.ToString + "#"
        End If


        ' moji and moji2 now hold the expanded numerator terms a3×a1 and a3×a2 for the next step.
        Select Case a3 * a1
            Case Is < -1
                moji = CStr(a3 * a1) & x_moji
            Case Is = -1
                moji = "-" & x_moji
            Case Is = 1
                moji = x_moji
            Case Is > 1
                moji = CStr(a3 * a1) & x_moji
        End Select
        Select Case a3 * a2
            Case Is < -1
                moji2 = CStr(a3 * a2) & y_moji
            Case Is = -1
                moji2 = "-" & y_moji
            Case Is = 1
                moji2 = "+" & y_moji
            Case Is > 1
                moji2 = "+" & CStr(a3 * a2) & y_moji
        End Select
        '1回目
        If (stkota0 = mkota0) Then
            ' If the first step already equals the answer, both later steps are cleared. Otherwise
            ' stkota1 shows the expanded numerator over a4, and stkota2 shows the answer unless
            ' stkota1 already matches it.
            stkota1 = "" : stkota2 = ""
        Else
            stkota1 = "#" + moji + moji2 + "/" + a4.ToString + "#"
            If (stkota1 = mkota0) Then stkota2 = "" Else stkota2 = mkota0
        End If
        '2回目
        If (a3 = 1) Then
            ' For a3 = 1 the step list is rebuilt, leaving only the answer after the bracket step.
            ' With 2x-6y and 1/2 the result is stkota0 "#2x-6y/2#", stkota1 "x-3y" and an empty
            ' stkota2.
            stkota0 = "#" + bunsi_st + bunsi_moji2 + "/" + a4.ToString + "#"
            If (stkota0 = mkota0) Then
                stkota1 = "" : stkota2 = ""
            Else
                stkota1 = mkota0 : stkota2 = ""
            End If
        End If

    End Sub


End Class
