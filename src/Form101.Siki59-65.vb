' Generates random exercises that multiply and divide monomials, with one Sub per problem type.
' Each Sub first calls syoki. It then picks a letter pair and draws nonzero coefficients until the
' division comes out exact, formats every term in the form's markup, and chooses an order for the
' terms. The problem goes to monst0, and the same expression with the divisor replaced by its
' reciprocal goes to stkota0. The simplified answer goes to mkota0 and is copied to stkota1, and
' stkota2 is cleared. Every call also sets monst(0) to the instruction "Compute the following."
' and sets miti(1) to 1.
Imports System.Drawing.Printing

Partial Public Class Form101
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Problem shape: kaz1·(first letter)(second letter)^ ÷ kaz2·(first letter) × kaz3·(second
    ''' letter). The first letter cancels, so the answer is kaz0 times the second letter, written
    ''' with the "~" marker instead of "^".
    ''' </summary>
    Sub Siki59()
        ' syoki runs before any field is written here, so the values assigned below are the ones
        ' the Sub leaves in place.
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim kaz0 As Integer
        Dim kaz1, kaz2, kaz3 As Integer

        Dim mstr1 As String = ""
        Dim mstr2 As String = ""
        Dim mstr3 As String = ""

        Dim mstr4 As String
        Dim mstr5 As String

        Dim mstr6 As String = ""
        mstr4 = ""
        mstr5 = ""

        Dim moji2 As String = ""
        Dim moji3 As String = ""

        Dim moji4 As String = ""
        Dim moji5 As String = ""

        Dim moji6 As String = ""
        Dim moji7 As String = ""
        Dim moji8 As String = ""

        ' sw51 is 0..9. Values 0-4 choose x/y and 5-9 choose a/b, so each pair has equal odds and
        ' the two branches cover every possible value.
        Dim sw51 As Integer = rnd.Next(0, 10)

        If sw51 >= 0 AndAlso sw51 <= 4 Then
            mstr3 = "x"
            mstr4 = "y"
            mstr5 = "z"
        ElseIf sw51 >= 5 AndAlso sw51 <= 9 Then
            mstr3 = "a"
            mstr4 = "b"
            mstr5 = "c"
        End If

        ' Each coefficient is 1..9 with a coin-flip sign, so none is ever zero and kaz2 is always
        ' a usable divisor. Because * binds tighter than Mod, the exit test is (kaz1*kaz3) Mod
        ' kaz2 = 0. The Abs bound always holds here, since |kaz1*kaz3| is at most 81. Example:
        ' kaz1=4, kaz3=-6, kaz2=-8 gives -24 Mod -8 = 0, so the draw is accepted.
        Do
            kaz1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz1 = -1 * kaz1
            kaz2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz2 = -1 * kaz2
            kaz3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz3 = -1 * kaz3

        Loop Until kaz1 * kaz3 Mod kaz2 = 0 And Math.Abs(kaz1 * kaz3 / kaz2) < 100

        ' Coefficient rule used by every Select block: a magnitude of 1 is dropped and only the
        ' sign is kept, and a negative term is parenthesized so it can follow ÷ or ×. For example,
        ' -3 gives "(-3xy^)", -1 gives "(-xy^)" and 1 gives "xy^".
        Select Case kaz1
            Case Is < -1
                mstr1 = "(" & kaz1.ToString & mstr3 & mstr4 & "^)"
            Case Is = -1
                mstr1 = "(-" & mstr3 & mstr4 & "^)"
            Case Is = 1
                mstr1 = mstr3 & mstr4 & "^"
            Case Is > 1
                mstr1 = kaz1.ToString & mstr3 & mstr4 & "^"
        End Select

        Select Case kaz2
            Case Is < -1
                mstr2 = "(" & kaz2.ToString & mstr3 & ")"
            Case Is = -1
                mstr2 = "(-" & mstr3 & ")"
            Case Is = 1
                mstr2 = mstr3
            Case Is > 1
                mstr2 = kaz2.ToString & mstr3
        End Select

        Select Case kaz3
            Case Is < -1
                moji3 = "(" & kaz3.ToString & mstr4 & ")"
            Case Is = -1
                moji3 = "(-" & mstr4 & ")"
            Case Is = 1
                moji3 = mstr4
            Case Is > 1
                moji3 = kaz3.ToString & mstr4
        End Select

        ' moji6 is the reciprocal of the divisor in the "#1/...#" fraction form. The sign moves in
        ' front and the coefficient's magnitude goes into the denominator with the letter.
        ' Negative reciprocals are also enclosed by Í and Ì. Example: kaz2=-4 with x gives
        ' "Í-#1/4x#Ì".
        Select Case kaz2
            Case Is < -1
                moji6 = "Í-#1/" & (-1 * kaz2).ToString & mstr3 & "#Ì"
            Case Is = -1
                moji6 = "Í-#1/" & mstr3 & "#Ì"
            Case Is = 1
                moji6 = "#1/" & mstr3 & "#"
            Case Is > 1
                moji6 = "#1/" & kaz2.ToString & mstr3 & "#"
        End Select

        ' Four orderings of the same three factors. Each stkota0 keeps the order of its monst0 but
        ' replaces "÷ divisor" with "× reciprocal", so the two strings line up term for term.
        Select Case rnd.Next(0, 4)
            Case Is = 0
                monst0 = mstr1 & "÷" & mstr2 & "×" & moji3
                stkota0 = mstr1 & "×" & moji6 & "×" & moji3

            Case Is = 1
                monst0 = mstr1 & "×" & moji3 & "÷" & mstr2
                stkota0 = mstr1 & "×" & moji3 & "×" & moji6

            Case Is = 2
                monst0 = moji3 & "÷" & mstr2 & "×" & mstr1
                stkota0 = moji3 & "×" & moji6 & "×" & mstr1

            Case Is = 3
                monst0 = moji3 & "×" & mstr1 & "÷" & mstr2
                stkota0 = moji3 & "×" & mstr1 & "×" & moji6

        End Select

        ' / is floating division and the result is converted back to Integer. The loop's
        ' divisibility test makes the quotient exact, so no rounding occurs; in the example above
        ' kaz0 = -24 / -8 = 3.
        kaz0 = (kaz1 * kaz3) / kaz2

        ' kaz0 is never 0 because all three factors are nonzero, so these four cases cover every
        ' value. A value of -1 becomes a bare "-" and 1 becomes nothing before the letter.
        Select Case kaz0
            Case Is < -1
                mstr6 = kaz0.ToString
            Case Is = -1
                mstr6 = "-"
            Case Is = 1
                mstr6 = ""
            Case Is > 1
                mstr6 = kaz0.ToString
        End Select

        ' Only the second letter remains, because the first letter appears once in the dividend
        ' and once in the divisor.
        mkota0 = mstr6 & mstr4 & "~"
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Same flow as Siki59, but the first term carries "~" and the divisor is kaz2 times both
    ''' letters. The third factor uses the first letter, so the answer is kaz0 followed by both
    ''' letters with "^".
    ''' </summary>
    Sub Siki60()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim kaz0 As Integer
        Dim kaz1, kaz2, kaz3 As Integer

        Dim mstr1 As String = ""
        Dim mstr2 As String = ""
        Dim mstr3 As String = ""

        Dim mstr4 As String
        Dim mstr5 As String

        Dim mstr6 As String = ""
        mstr4 = ""
        mstr5 = ""

        Dim moji2 As String = ""
        Dim moji3 As String = ""

        Dim moji4 As String = ""
        Dim moji5 As String = ""

        Dim moji6 As String = ""
        Dim moji7 As String = ""
        Dim moji8 As String = ""

        Dim sw51 As Integer = rnd.Next(0, 10)

        If sw51 >= 0 AndAlso sw51 <= 4 Then
            mstr3 = "x"
            mstr4 = "y"
            mstr5 = "z"
        ElseIf sw51 >= 5 AndAlso sw51 <= 9 Then
            mstr3 = "a"
            mstr4 = "b"
            mstr5 = "c"
        End If

        ' Same draw and exit test as Siki59: kaz1*kaz3 must be an exact multiple of kaz2.
        Do
            kaz1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz1 = -1 * kaz1
            kaz2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz2 = -1 * kaz2
            kaz3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz3 = -1 * kaz3

        Loop Until kaz1 * kaz3 Mod kaz2 = 0 And Math.Abs(kaz1 * kaz3 / kaz2) < 100

        Select Case kaz1
            Case Is < -1
                mstr1 = "(" & kaz1.ToString & mstr3 & mstr4 & "~)"
            Case Is = -1
                mstr1 = "(-" & mstr3 & mstr4 & "~)"
            Case Is = 1
                mstr1 = mstr3 & mstr4 & "~"
            Case Is > 1
                mstr1 = kaz1.ToString & mstr3 & mstr4 & "~"
        End Select

        Select Case kaz2
            Case Is < -1
                mstr2 = "(" & kaz2.ToString & mstr3 & mstr4 & ")"
            Case Is = -1
                mstr2 = "(-" & mstr3 & mstr4 & ")"
            Case Is = 1
                mstr2 = mstr3 & mstr4
            Case Is > 1
                mstr2 = kaz2.ToString & mstr3 & mstr4
        End Select

        ' The reciprocal is built from both letters because the divisor mstr2 contains both.
        Select Case kaz2
            Case Is < -1
                moji6 = "Í-#1/" & (-1 * kaz2).ToString & mstr3 & mstr4 & "#Ì"
            Case Is = -1
                moji6 = "Í-#1/" & mstr3 & mstr4 & "#Ì"
            Case Is = 1
                moji6 = "#1/" & mstr3 & mstr4 & "#"
            Case Is > 1
                moji6 = "#1/" & kaz2.ToString & mstr3 & mstr4 & "#"
        End Select

        Select Case kaz3
            Case Is < -1
                moji3 = "(" & kaz3.ToString & mstr3 & ")"
            Case Is = -1
                moji3 = "(-" & mstr3 & ")"
            Case Is = 1
                moji3 = mstr3
            Case Is > 1
                moji3 = kaz3.ToString & mstr3
        End Select


        Select Case rnd.Next(0, 4)
            Case Is = 0
                monst0 = mstr1 & "÷" & mstr2 & "×" & moji3
                stkota0 = mstr1 & "×" & moji6 & "×" & moji3

            Case Is = 1
                monst0 = mstr1 & "×" & moji3 & "÷" & mstr2
                stkota0 = mstr1 & "×" & moji3 & "×" & moji6

            Case Is = 2
                monst0 = moji3 & "÷" & mstr2 & "×" & mstr1
                stkota0 = moji3 & "×" & moji6 & "×" & mstr1

            Case Is = 3
                monst0 = moji3 & "×" & mstr1 & "÷" & mstr2
                stkota0 = moji3 & "×" & mstr1 & "×" & moji6

        End Select

        ' Exact integer division, guaranteed by the loop. Example: kaz1=-9, kaz2=3, kaz3=2 gives
        ' -18 Mod 3 = 0, kaz0 = -6 and the answer "-6xy^".
        kaz0 = (kaz1 * kaz3) / kaz2

        Select Case kaz0
            Case Is < -1
                mstr6 = kaz0.ToString
            Case Is = -1
                mstr6 = "-"
            Case Is = 1
                mstr6 = ""
            Case Is > 1
                mstr6 = kaz0.ToString
        End Select

        mkota0 = mstr6 & mstr3 & mstr4 & "^"
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Here the third coefficient is the divisor: kaz1·x^y × kaz2·y ÷ kaz3·xy. So the loop requires
    ''' kaz1*kaz2 to be a multiple of kaz3, and the reciprocal moji8 is built from kaz3.
    ''' </summary>
    Sub Siki61()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim kaz0 As Integer
        Dim kaz1, kaz2, kaz3 As Integer

        Dim mstr1 As String = ""
        Dim mstr2 As String = ""
        Dim mstr3 As String = ""

        Dim mstr4 As String
        Dim mstr5 As String

        Dim mstr6 As String = ""
        mstr4 = ""
        mstr5 = ""

        Dim moji2 As String = ""
        Dim moji3 As String = ""

        Dim moji4 As String = ""
        Dim moji5 As String = ""

        Dim moji6 As String = ""
        Dim moji7 As String = ""
        Dim moji8 As String = ""

        Dim sw51 As Integer = rnd.Next(0, 10)

        If sw51 >= 0 AndAlso sw51 <= 4 Then
            mstr3 = "x"
            mstr4 = "y"
            mstr5 = "z"
        ElseIf sw51 >= 5 AndAlso sw51 <= 9 Then
            mstr3 = "a"
            mstr4 = "b"
            mstr5 = "c"
        End If

        ' The exit test has the roles swapped compared with the other Subs: (kaz1*kaz2) Mod kaz3
        ' must be 0, which keeps kaz0 below an integer-exact division.
        Do
            kaz1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz1 = -1 * kaz1
            kaz2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz2 = -1 * kaz2
            kaz3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz3 = -1 * kaz3

        Loop Until kaz1 * kaz2 Mod kaz3 = 0 And Math.Abs(kaz1 * kaz2 / kaz3) < 100

        Select Case kaz1
            Case Is < -1
                mstr1 = "(" & kaz1.ToString & mstr3 & "^" & mstr4 & ")"
            Case Is = -1
                mstr1 = "(-" & mstr3 & "^" & mstr4 & ")"
            Case Is = 1
                mstr1 = mstr3 & "^" & mstr4
            Case Is > 1
                mstr1 = kaz1.ToString & mstr3 & "^" & mstr4
        End Select

        Select Case kaz2
            Case Is < -1
                mstr2 = "(" & kaz2.ToString & mstr4 & ")"
            Case Is = -1
                mstr2 = "(-" & mstr4 & ")"
            Case Is = 1
                mstr2 = mstr4
            Case Is > 1
                mstr2 = kaz2.ToString & mstr4
        End Select

        Select Case kaz3
            Case Is < -1
                moji3 = "(" & kaz3.ToString & mstr3 & mstr4 & ")"
            Case Is = -1
                moji3 = "(-" & mstr3 & mstr4 & ")"
            Case Is = 1
                moji3 = mstr3 & mstr4
            Case Is > 1
                moji3 = kaz3.ToString & mstr3 & mstr4
        End Select

        ' moji8 follows the same fraction and sign rules as moji6 elsewhere, built from kaz3 and
        ' both letters.
        Select Case kaz3
            Case Is < -1
                moji8 = "Í-#1/" & (-1 * kaz3).ToString & mstr3 & mstr4 & "#Ì"
            Case Is = -1
                moji8 = "Í-#1/" & mstr3 & mstr4 & "#Ì"
            Case Is = 1
                moji8 = "#1/" & mstr3 & mstr4 & "#"
            Case Is > 1
                moji8 = "#1/" & kaz3.ToString & mstr3 & mstr4 & "#"
        End Select

        ' moji3 is the divisor in all four orders, and stkota0 puts moji8 in its place.
        Select Case rnd.Next(0, 4)
            Case Is = 0
                monst0 = mstr1 & "÷" & moji3 & "×" & mstr2
                stkota0 = mstr1 & "×" & moji8 & "×" & mstr2

            Case Is = 1
                monst0 = mstr1 & "×" & mstr2 & "÷" & moji3
                stkota0 = mstr1 & "×" & mstr2 & "×" & moji8

            Case Is = 2
                monst0 = mstr2 & "÷" & moji3 & "×" & mstr1
                stkota0 = mstr2 & "×" & moji8 & "×" & mstr1

            Case Is = 3
                monst0 = mstr2 & "×" & mstr1 & "÷" & moji3
                stkota0 = mstr2 & "×" & mstr1 & "×" & moji8

        End Select

        ' Example: kaz1=6, kaz2=-2, kaz3=-4 gives -12 Mod -4 = 0 and kaz0 = 3, so the answer is
        ' "3xy".
        kaz0 = (kaz1 * kaz2) / kaz3

        Select Case kaz0
            Case Is < -1
                mstr6 = kaz0.ToString
            Case Is = -1
                mstr6 = "-"
            Case Is = 1
                mstr6 = ""
            Case Is > 1
                mstr6 = kaz0.ToString
        End Select

        ' The answer has no marker: the dividend holds the first letter twice and the second
        ' letter twice, and the divisor removes one of each.
        mkota0 = mstr6 & mstr3 & mstr4
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Problem shape: kaz1·xy ÷ kaz2·x × kaz3·y. The draw and checks are the same as in Siki59;
    ''' here the first term has no marker and the answer is kaz0 times the second letter with "^".
    ''' </summary>
    Sub Siki62()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim kaz0 As Integer
        Dim kaz1, kaz2, kaz3 As Integer

        Dim mstr1 As String = ""
        Dim mstr2 As String = ""
        Dim mstr3 As String = ""

        Dim mstr4 As String
        Dim mstr5 As String

        Dim mstr6 As String = ""
        mstr4 = ""
        mstr5 = ""

        Dim moji2 As String = ""
        Dim moji3 As String = ""

        Dim moji4 As String = ""
        Dim moji5 As String = ""

        Dim moji6 As String = ""
        Dim moji7 As String = ""
        Dim moji8 As String = ""

        Dim sw51 As Integer = rnd.Next(0, 10)

        If sw51 >= 0 AndAlso sw51 <= 4 Then
            mstr3 = "x"
            mstr4 = "y"
            mstr5 = "z"
        ElseIf sw51 >= 5 AndAlso sw51 <= 9 Then
            mstr3 = "a"
            mstr4 = "b"
            mstr5 = "c"
        End If

        Do
            kaz1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz1 = -1 * kaz1
            kaz2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz2 = -1 * kaz2
            kaz3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz3 = -1 * kaz3

        Loop Until kaz1 * kaz3 Mod kaz2 = 0 And Math.Abs(kaz1 * kaz3 / kaz2) < 100

        Select Case kaz1
            Case Is < -1
                mstr1 = "(" & kaz1.ToString & mstr3 & mstr4 & ")"
            Case Is = -1
                mstr1 = "(-" & mstr3 & mstr4 & ")"
            Case Is = 1
                mstr1 = mstr3 & mstr4
            Case Is > 1
                mstr1 = kaz1.ToString & mstr3 & mstr4
        End Select

        Select Case kaz2
            Case Is < -1
                mstr2 = "(" & kaz2.ToString & mstr3 & ")"
            Case Is = -1
                mstr2 = "(-" & mstr3 & ")"
            Case Is = 1
                mstr2 = mstr3
            Case Is > 1
                mstr2 = kaz2.ToString & mstr3
        End Select

        Select Case kaz3
            Case Is < -1
                moji3 = "(" & kaz3.ToString & mstr4 & ")"
            Case Is = -1
                moji3 = "(-" & mstr4 & ")"
            Case Is = 1
                moji3 = mstr4
            Case Is > 1
                moji3 = kaz3.ToString & mstr4
        End Select

        Select Case kaz2
            Case Is < -1
                moji6 = "Í-#1/" & (-1 * kaz2).ToString & mstr3 & "#Ì"
            Case Is = -1
                moji6 = "Í-#1/" & mstr3 & "#Ì"
            Case Is = 1
                moji6 = "#1/" & mstr3 & "#"
            Case Is > 1
                moji6 = "#1/" & kaz2.ToString & mstr3 & "#"
        End Select

        Select Case rnd.Next(0, 4)
            Case Is = 0
                monst0 = mstr1 & "÷" & mstr2 & "×" & moji3
                stkota0 = mstr1 & "×" & moji6 & "×" & moji3

            Case Is = 1
                monst0 = mstr1 & "×" & moji3 & "÷" & mstr2
                stkota0 = mstr1 & "×" & moji3 & "×" & moji6

            Case Is = 2
                monst0 = moji3 & "÷" & mstr2 & "×" & mstr1
                stkota0 = moji3 & "×" & moji6 & "×" & mstr1

            Case Is = 3
                monst0 = moji3 & "×" & mstr1 & "÷" & mstr2
                stkota0 = moji3 & "×" & mstr1 & "×" & moji6

        End Select

        ' Example: kaz1=-1, kaz2=-1, kaz3=1 gives kaz0 = 1, so mstr6 is empty and the answer is
        ' just "y^".
        kaz0 = (kaz1 * kaz3) / kaz2

        Select Case kaz0
            Case Is < -1
                mstr6 = kaz0.ToString
            Case Is = -1
                mstr6 = "-"
            Case Is = 1
                mstr6 = ""
            Case Is > 1
                mstr6 = kaz0.ToString
        End Select

        mkota0 = mstr6 & mstr4 & "^"
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' The divisor is the squared term (kaz2·x)^, so its coefficient enters squared. The loop
    ''' requires kaz1*kaz3 to be a multiple of kaz2*kaz2, and the answer coefficient is kaz1*kaz3
    ''' divided by kaz2 twice.
    ''' </summary>
    Sub Siki63()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim kaz0 As Integer
        Dim kaz1, kaz2, kaz3 As Integer

        Dim mstr1 As String = ""
        Dim mstr2 As String = ""
        Dim mstr3 As String = ""

        Dim mstr4 As String
        Dim mstr5 As String

        Dim mstr6 As String = ""
        mstr4 = ""
        mstr5 = ""

        Dim moji2 As String = ""
        Dim moji3 As String = ""

        Dim moji4 As String = ""
        Dim moji5 As String = ""

        Dim moji6 As String = ""
        Dim moji7 As String = ""
        Dim moji8 As String = ""

        Dim sw51 As Integer = rnd.Next(0, 10)

        If sw51 >= 0 AndAlso sw51 <= 4 Then
            mstr3 = "x"
            mstr4 = "y"
            mstr5 = "z"
        ElseIf sw51 >= 5 AndAlso sw51 <= 9 Then
            mstr3 = "a"
            mstr4 = "b"
            mstr5 = "c"
        End If

        ' The exit test divides by kaz2*kaz2, which is always positive and at most 81, so the
        ' quotient's magnitude is at most 81 and the Abs bound always holds.
        Do
            kaz1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz1 = -1 * kaz1
            kaz2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz2 = -1 * kaz2
            kaz3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz3 = -1 * kaz3

        Loop Until kaz1 * kaz3 Mod (kaz2 * kaz2) = 0 And Math.Abs(kaz1 * kaz3 / kaz2 / kaz2) < 100

        Select Case kaz1
            Case Is < -1
                mstr1 = "(" & kaz1.ToString & mstr3 & "^" & mstr4 & ")"
            Case Is = -1
                mstr1 = "(-" & mstr3 & "^" & mstr4 & ")"
            Case Is = 1
                mstr1 = mstr3 & "^" & mstr4
            Case Is > 1
                mstr1 = kaz1.ToString & mstr3 & "^" & mstr4
        End Select

        ' Every coefficient other than 1 is parenthesized, including positive ones, because the
        ' "^" after the closing parenthesis applies to the whole product. With a coefficient of 1
        ' the number disappears and "x^" needs no parentheses.
        Select Case kaz2
            Case Is < -1
                mstr2 = "(" & kaz2.ToString & mstr3 & ")^"
            Case Is = -1
                mstr2 = "(-" & mstr3 & ")^"
            Case Is = 1
                mstr2 = mstr3 & "^"
            Case Is > 1
                mstr2 = "(" & kaz2.ToString & mstr3 & ")^"
        End Select

        ' kaz2*kaz2 is positive, so this reciprocal never gets a minus sign or the Í…Ì pair. When
        ' |kaz2| = 1 the number is left out of the denominator.
        If Math.Abs(kaz2) = 1 Then
            moji6 = "#1/" & mstr3 & "^#"
        Else
            moji6 = "#1/" & (kaz2 * kaz2).ToString & mstr3 & "^#"
        End If

        Select Case kaz3
            Case Is < -1
                moji3 = "(" & kaz3.ToString & mstr4 & ")"
            Case Is = -1
                moji3 = "(-" & mstr4 & ")"
            Case Is = 1
                moji3 = mstr4
            Case Is > 1
                moji3 = kaz3.ToString & mstr4
        End Select

        Select Case rnd.Next(0, 4)
            Case Is = 0
                monst0 = mstr1 & "÷" & mstr2 & "×" & moji3
                stkota0 = mstr1 & "×" & moji6 & "×" & moji3

            Case Is = 1
                monst0 = mstr1 & "×" & moji3 & "÷" & mstr2
                stkota0 = mstr1 & "×" & moji3 & "×" & moji6

            Case Is = 2
                monst0 = moji3 & "÷" & mstr2 & "×" & mstr1
                stkota0 = moji3 & "×" & moji6 & "×" & mstr1

            Case Is = 3
                monst0 = moji3 & "×" & mstr1 & "÷" & mstr2
                stkota0 = moji3 & "×" & mstr1 & "×" & moji6

        End Select

        ' Two successive floating divisions, kept exact by the loop test. Example: kaz1=8,
        ' kaz3=-9, kaz2=-3 gives -72 Mod 9 = 0 and kaz0 = -72/-3/-3 = -8, so the answer is "-8y^".
        kaz0 = (kaz1 * kaz3) / kaz2 / kaz2

        Select Case kaz0
            Case Is < -1
                mstr6 = kaz0.ToString
            Case Is = -1
                mstr6 = "-"
            Case Is = 1
                mstr6 = ""
            Case Is > 1
                mstr6 = kaz0.ToString
        End Select

        mkota0 = mstr6 & mstr4 & "^"
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' The divisor is (kaz2·xy)^ and the letters cancel completely, so the answer is a plain
    ''' integer with no letter.
    ''' </summary>
    Sub Siki64()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim kaz0 As Integer
        Dim kaz1, kaz2, kaz3 As Integer

        Dim mstr1 As String = ""
        Dim mstr2 As String = ""
        Dim mstr3 As String = ""

        Dim mstr4 As String
        Dim mstr5 As String

        Dim mstr6 As String = ""
        mstr4 = ""
        mstr5 = ""

        Dim moji2 As String = ""
        Dim moji3 As String = ""

        Dim moji4 As String = ""
        Dim moji5 As String = ""

        Dim moji6 As String = ""
        Dim moji7 As String = ""
        Dim moji8 As String = ""

        Dim sw51 As Integer = rnd.Next(0, 10)

        If sw51 >= 0 AndAlso sw51 <= 4 Then
            mstr3 = "x"
            mstr4 = "y"
            mstr5 = "z"
        ElseIf sw51 >= 5 AndAlso sw51 <= 9 Then
            mstr3 = "a"
            mstr4 = "b"
            mstr5 = "c"
        End If

        Do
            kaz1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz1 = -1 * kaz1
            kaz2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz2 = -1 * kaz2
            kaz3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz3 = -1 * kaz3

        Loop Until kaz1 * kaz3 Mod (kaz2 * kaz2) = 0 And Math.Abs(kaz1 * kaz3 / kaz2 / kaz2) < 100

        Select Case kaz1
            Case Is < -1
                mstr1 = "(" & kaz1.ToString & mstr3 & "^" & mstr4 & ")"
            Case Is = -1
                mstr1 = "(-" & mstr3 & "^" & mstr4 & ")"
            Case Is = 1
                mstr1 = mstr3 & "^" & mstr4
            Case Is > 1
                mstr1 = kaz1.ToString & mstr3 & "^" & mstr4
        End Select

        ' Even a coefficient of 1 keeps the parentheses here, because the power must cover both
        ' letters.
        Select Case kaz2
            Case Is < -1
                mstr2 = "(" & kaz2.ToString & mstr3 & mstr4 & ")^"
            Case Is = -1
                mstr2 = "(-" & mstr3 & mstr4 & ")^"
            Case Is = 1
                mstr2 = "(" & mstr3 & mstr4 & ")^"
            Case Is > 1
                mstr2 = "(" & kaz2.ToString & mstr3 & mstr4 & ")^"
        End Select

        ' As in Siki63, the squared coefficient is positive, so no sign handling is needed;
        ' magnitude 1 leaves only the letters in the denominator.
        If Math.Abs(kaz2) = 1 Then
            moji6 = "#1/" & mstr3 & "^" & mstr4 & "^#"
        Else
            moji6 = "#1/" & (kaz2 * kaz2).ToString & mstr3 & "^" & mstr4 & "^#"
        End If

        Select Case kaz3
            Case Is < -1
                moji3 = "(" & kaz3.ToString & mstr4 & ")"
            Case Is = -1
                moji3 = "(-" & mstr4 & ")"
            Case Is = 1
                moji3 = mstr4
            Case Is > 1
                moji3 = kaz3.ToString & mstr4
        End Select

        Select Case rnd.Next(0, 4)
            Case Is = 0
                monst0 = mstr1 & "÷" & mstr2 & "×" & moji3
                stkota0 = mstr1 & "×" & moji6 & "×" & moji3

            Case Is = 1
                monst0 = mstr1 & "×" & moji3 & "÷" & mstr2
                stkota0 = mstr1 & "×" & moji3 & "×" & moji6

            Case Is = 2
                monst0 = moji3 & "÷" & mstr2 & "×" & mstr1
                stkota0 = moji3 & "×" & moji6 & "×" & mstr1

            Case Is = 3
                monst0 = moji3 & "×" & mstr1 & "÷" & mstr2
                stkota0 = moji3 & "×" & mstr1 & "×" & moji6

        End Select

        ' Example: kaz1=4, kaz2=2, kaz3=1 gives 4 Mod 4 = 0 and kaz0 = 4/2/2 = 1.
        kaz0 = (kaz1 * kaz3) / kaz2 / kaz2

        ' With no letter to attach to, ±1 must be written out as "-1" and "1". The other Subs
        ' shrink these to "-" and "".
        Select Case kaz0
            Case Is < -1
                mstr6 = kaz0.ToString
            Case Is = -1
                mstr6 = "-1"
            Case Is = 1
                mstr6 = "1"
            Case Is > 1
                mstr6 = kaz0.ToString
        End Select

        mkota0 = mstr6
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Uses fraction coefficients: kaz0/kaz1 on the letter pair, kaz2/kaz3 on the second letter and
    ''' kaz4/kaz5 on the squared divisor. Only the numerators kaz0, kaz2 and kaz4 can be negative.
    ''' The answer is the product with the divisor inverted, reduced to lowest terms, times the
    ''' first letter.
    ''' </summary>
    Sub Siki65()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim kaz0, kaz1, kaz2 As Integer
        Dim kaz3, kaz4, kaz5 As Integer
        Dim kaz6, kaz7, kaz8 As Integer
        Dim kaz9, kaz10, kaz11, kaz12 As Integer
        Dim kaz13, kaz14 As Integer

        Dim mstr1 As String = ""
        Dim mstr2 As String = ""
        Dim mstr3 As String = ""

        Dim mstr4 As String
        Dim mstr5 As String

        Dim mstr6 As String = ""
        mstr4 = ""
        mstr5 = ""

        Dim moji2 As String = ""
        Dim moji3 As String = ""

        Dim moji4 As String = ""
        Dim moji5 As String = ""

        Dim moji6 As String = ""
        Dim moji7 As String = ""
        Dim moji8 As String = ""

        Dim sw51 As Integer = rnd.Next(0, 10)

        If sw51 >= 0 AndAlso sw51 <= 4 Then
            mstr3 = "x"
            mstr4 = "y"
            mstr5 = "z"
        ElseIf sw51 >= 5 AndAlso sw51 <= 9 Then
            mstr3 = "a"
            mstr4 = "b"
            mstr5 = "c"
        End If

        ' Each pass forms the result's unreduced numerator kaz0*kaz2*kaz5 and denominator
        ' kaz1*kaz3*kaz4, reduces them, and retries until both are below 100 in magnitude. Lowest
        ' terms are unique up to sign, so this bound also holds for the answer computed at the
        ' end.
        Do
            kaz0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz0 = -1 * kaz0
            kaz1 = rnd.Next(1, 10)
            kaz2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz2 = -1 * kaz2
            kaz3 = rnd.Next(1, 10)
            kaz4 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kaz4 = -1 * kaz4
            kaz5 = rnd.Next(1, 10)

            kaz9 = kaz0 * kaz2 * kaz5
            kaz10 = kaz1 * kaz3 * kaz4

            kaz12 = 1
            ' The scan keeps the last k that divides both values, which is their greatest common
            ' divisor. Magnitudes are at most 9*9*9 = 729, so scanning up to 1000 is enough. Mod
            ' returns 0 for exact division even when an operand is negative.
            For k11 = 1 To 1000
                If kaz9 Mod k11 = 0 And kaz10 Mod k11 = 0 Then
                    kaz12 = k11
                End If
            Next
            ' kaz12 divides both values, so the floating division converts back to Integer with no
            ' rounding.
            kaz9 = kaz9 / kaz12
            kaz10 = kaz10 / kaz12

        Loop Until Math.Abs(kaz9) < 100 And Math.Abs(kaz10) < 100

        ' Each input fraction is now reduced on its own. The scan only has to reach 10 because
        ' both parts are 1..9 in magnitude; for example, -6/4 gives kaz12 = 2 and becomes -3/2.
        kaz9 = kaz0
        kaz10 = kaz1
        kaz12 = 1

        For i9 = 1 To 10
            If kaz9 Mod i9 = 0 And kaz10 Mod i9 = 0 Then
                kaz12 = i9
            End If
        Next

        kaz0 = kaz9 / kaz12
        kaz1 = kaz10 / kaz12

        ' The denominator kaz1 stays positive through reduction. If it is 1, the coefficient
        ' prints like an integer; otherwise it prints as "#num/den#" followed by the letters, and
        ' a negative one is wrapped as Í-…Ì. A negative integer is not parenthesized here because
        ' mstr1 leads in both problem orders.
        If kaz1 = 1 Then
            Select Case kaz0
                Case Is < -1
                    mstr1 = kaz0.ToString & mstr3 & mstr4
                Case Is = -1
                    mstr1 = "-" & mstr3 & mstr4
                Case Is = 1
                    mstr1 = mstr3 & mstr4
                Case Is > 1
                    mstr1 = kaz0.ToString & mstr3 & mstr4
            End Select

        Else
            If kaz0 < 0 Then
                mstr1 = "Í-#" & Math.Abs(kaz0).ToString & "/" & kaz1.ToString & "#" & mstr3 & mstr4 & "Ì"
            Else
                mstr1 = "#" & Math.Abs(kaz0).ToString & "/" & kaz1.ToString & "#" & mstr3 & mstr4
            End If
        End If

        kaz9 = kaz2
        kaz10 = kaz3
        kaz12 = 1

        For i9 = 1 To 10
            If kaz9 Mod i9 = 0 And kaz10 Mod i9 = 0 Then
                kaz12 = i9
            End If
        Next

        kaz2 = kaz9 / kaz12
        kaz3 = kaz10 / kaz12


        ' The middle term follows the same rules, except that a negative integer gets parentheses
        ' because it can come after × or ÷.
        If kaz3 = 1 Then
            Select Case kaz2
                Case Is < -1
                    mstr2 = "(" & kaz2.ToString & mstr4 & ")"
                Case Is = -1
                    mstr2 = "(-" & mstr4 & ")"
                Case Is = 1
                    mstr2 = mstr4
                Case Is > 1
                    mstr2 = kaz2.ToString & mstr4
            End Select
        Else
            If kaz2 < 0 Then
                mstr2 = "Í-#" & Math.Abs(kaz2).ToString & "/" & kaz3.ToString & "#" & mstr4 & "Ì"
            Else
                mstr2 = "#" & Math.Abs(kaz2).ToString & "/" & kaz3.ToString & "#" & mstr4
            End If
        End If

        kaz9 = kaz4
        kaz10 = kaz5
        kaz12 = 1

        For i9 = 1 To 10
            If kaz9 Mod i9 = 0 And kaz10 Mod i9 = 0 Then
                kaz12 = i9
            End If
        Next

        kaz4 = kaz9 / kaz12
        kaz5 = kaz10 / kaz12

        ' The divisor term is formatted the same way, with the "^" marker placed after the second
        ' letter.
        If kaz5 = 1 Then
            Select Case kaz4
                Case Is < -1
                    moji3 = "(" & kaz4.ToString & mstr4 & "^)"
                Case Is = -1
                    moji3 = "(-" & mstr4 & "^)"
                Case Is = 1
                    moji3 = mstr4 & "^"
                Case Is > 1
                    moji3 = kaz4.ToString & mstr4 & "^"
            End Select
        Else
            If kaz4 < 0 Then
                moji3 = "Í-#" & Math.Abs(kaz4).ToString & "/" & kaz5.ToString & "#" & mstr4 & "^Ì"
            Else
                moji3 = "#" & Math.Abs(kaz4).ToString & "/" & kaz5.ToString & "#" & mstr4 & "^"
            End If
        End If

        ' moji8 inverts the divisor: kaz5 becomes the numerator, and |kaz4| goes into the
        ' denominator with the letter and "^", with the sign moved in front. A magnitude-1 kaz4 is
        ' dropped from the denominator. Example: -9/2 gives "Í-#2/9y^#Ì".
        If kaz5 = 1 Then

            Select Case kaz4
                Case Is < -1
                    moji8 = "Í-#1/" & (-1 * kaz4).ToString & mstr4 & "^#Ì"
                Case Is = -1
                    moji8 = "Í-#1/" & mstr4 & "^#Ì"
                Case Is = 1
                    moji8 = "#1/" & mstr4 & "^#"
                Case Is > 1
                    moji8 = "#1/" & kaz4.ToString & mstr4 & "^#"
            End Select
        Else

            If kaz4 < 0 Then
                moji8 = "Í-#" & kaz5.ToString & "/" & Math.Abs(kaz4).ToString & mstr4 & "^#Ì"
                If Math.Abs(kaz4) = 1 Then
                    moji8 = "Í-#" & kaz5.ToString & "/" & mstr4 & "^#Ì"
                End If
            Else
                moji8 = "#" & kaz5.ToString & "/" & Math.Abs(kaz4).ToString & mstr4 & "^#"
                If Math.Abs(kaz4) = 1 Then
                    moji8 = "#" & kaz5.ToString & "/" & mstr4 & "^#"
                End If
            End If
        End If

        ' Only two orders are used, and both start with mstr1.
        Select Case rnd.Next(0, 2)
            Case Is = 0
                monst0 = mstr1 & "×" & mstr2 & "÷" & moji3
                stkota0 = mstr1 & "×" & mstr2 & "×" & moji8
            Case Is = 1
                monst0 = mstr1 & "÷" & moji3 & "×" & mstr2
                stkota0 = mstr1 & "×" & moji8 & "×" & mstr2
        End Select

        ' The product is recomputed from the reduced fractions. kaz1 and kaz3 are positive, so
        ' only kaz4 can make the denominator negative; the flip moves that sign into the
        ' numerator, leaving kaz8 positive.
        kaz9 = kaz0 * kaz2 * kaz5
        kaz10 = kaz1 * kaz3 * kaz4

        If kaz10 < 0 Then
            kaz9 = -1 * kaz9
            kaz10 = -1 * kaz10
        End If

        kaz12 = 1

        ' The same greatest-common-divisor scan as in the retry loop, now applied to the final
        ' numerator and denominator.
        For k11 = 1 To 1000
            If kaz9 Mod k11 = 0 And kaz10 Mod k11 = 0 Then
                kaz12 = k11
            End If
        Next
        kaz6 = kaz9 / kaz12
        kaz8 = kaz10 / kaz12

        ' Example: the inputs -6/4, 3/2 and -9/2 reduce to -3/2, 3/2 and -9/2. That gives kaz9 =
        ' -18 and kaz10 = -36, which flip to 18/36 and reduce by 18 to 1/2, so mstr6 = "#1/2#". A
        ' negative fraction is written "-#n/d#" without the Í…Ì pair.
        If kaz8 = 1 Then
            Select Case kaz6
                Case Is < -1
                    mstr6 = kaz6.ToString
                Case Is = -1
                    mstr6 = "-"
                Case Is = 1
                    mstr6 = ""
                Case Is > 1
                    mstr6 = kaz6.ToString
            End Select
        Else
            If kaz6 < 0 Then
                mstr6 = "-#" & Math.Abs(kaz6).ToString & "/" & kaz8.ToString & "#"
            Else
                mstr6 = "#" & Math.Abs(kaz6).ToString & "/" & kaz8.ToString & "#"
            End If
        End If

        ' The letters cancel down to the first one: (letter pair) × (second letter) ÷ (second
        ' letter with "^") leaves only the first letter.
        mkota0 = mstr6 & mstr3
        stkota1 = mkota0
        stkota2 = ""
    End Sub

End Class
